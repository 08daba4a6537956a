' A dialog that offers an update. OK hands a fixed web address to the shell so the default handler
' opens it, then closes the form. Cancel only closes the form. The load and text-click handlers
' are empty.
Imports System.Windows.Forms
Public Class updateshow


    Private Sub updateshow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click


        ' If starting the shell handler fails, the error is swallowed, so the form still closes
        ' below.
        Try
            System.Diagnostics.Process.Start("http://www.vendor-downloads.example/Downloads/MaestroSetup.exe")
        Catch

        End Try

        Me.Close()

    End Sub

    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelbut.Click

        Me.Close()

    End Sub


    Private Sub updatetext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles updatetext.Click

    End Sub
End Class
