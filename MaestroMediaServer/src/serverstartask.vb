''' <summary>
''' Dialog that asks whether the server should start automatically: OK adds the startup shortcut
''' through MMS, Cancel removes it, and either button then closes the form.
''' </summary>
Public Class serverstartask


    Private Sub serverstartask_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click


        MMS.createStartupShortcut()
        Me.Close()
    End Sub

    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelbut.Click
        MMS.deleteStartupShortcut()
        Me.Close()
    End Sub
End Class
