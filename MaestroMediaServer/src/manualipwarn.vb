''' <summary>
''' Closes on OK; manualip shows it when a typed address fails validation.
''' </summary>
Public Class manualipwarn

    Private Sub manualipwarn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click
        Me.Close()

    End Sub

End Class
