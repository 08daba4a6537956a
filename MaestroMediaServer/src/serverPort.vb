''' <summary>
''' Edits the server port: the text box starts from My.Settings.ipaddy, OK passes its text to
''' MMS.updateSPort, and Cancel closes without saving.
''' </summary>
Public Class serverPort

    Private Sub serverPort_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.entertext.Text = My.Settings.ipaddy
    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click
        Dim temp As String = entertext.Text

        ' A blank box saves "8080"; any other text is passed on as typed.
        If temp = "" Then temp = "8080"

        MMS.updateSPort(temp)

        Me.Close()
    End Sub

    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelbut.Click
        Me.Close()
    End Sub

End Class
