''' <summary>
''' Closes the dialog when its OK button is clicked.
''' </summary>
Public Class fullscreenwarn

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click
        Me.Close()
    End Sub
End Class
