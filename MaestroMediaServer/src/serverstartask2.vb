''' <summary>
''' Dialog for turning off automatic start: OK deletes the startup shortcut through MMS, while
''' Cancel only closes and leaves any shortcut in place.
''' </summary>
Public Class serverstartask2


    Private Sub serverstartask2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click


        MMS.deleteStartupShortcut()
        Me.Close()
    End Sub

    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelbut.Click
        Me.Close()
    End Sub
End Class
