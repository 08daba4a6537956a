Public Class wizard2


    Private Sub wizard2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        entertext.Text = My.Settings.ipaddy

    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click

        Dim port As String = entertext.Text
        ' The box caps input at 5 characters and does not check for digits; only an empty box
        ' falls back to 8080.
        If port = "" Then
            port = "8080"
        End If

        MMS.wizardSave_Port(port)

        Me.Close()


    End Sub

    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.Close()


    End Sub
End Class
