''' <summary>
''' Edits the server name. It loads the saved setting into the text box, and on OK passes the text
''' to MMS.updateSName before closing. Cancel closes the form without saving.
''' </summary>
Public Class serverName

    Private Sub serverName_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        entertext.Text = My.Settings.servername

    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click
        Dim newname As String = entertext.Text
        ' An empty box falls back to the default name, so updateSName never receives an empty
        ' string.
        If newname = "" Then newname = "Media Maestro Server"
        MMS.updateSName(newname)
        Me.Close()
    End Sub

    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelbut.Click
        Me.Close()
    End Sub

    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click

    End Sub
End Class
