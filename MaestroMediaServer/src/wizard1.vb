''' <summary>
''' A form that edits the server name. On load, the box is filled from the saved servername setting.
''' OK passes the box text to MMS.wizardSave_Name and closes the form. Only an empty box falls back
''' to "Media Maestro Server", so text of spaces is passed as is.
''' </summary>
Public Class wizard1


    Private Sub wizard1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        entertext.Text = My.Settings.servername


    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click

        Dim newName As String = entertext.Text
        If newName = "" Then
            newName = "Media Maestro Server"
        End If

        MMS.wizardSave_Name(newName)

        Me.Close()


    End Sub

    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.Close()


    End Sub

    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click

    End Sub
End Class
