Imports System.Windows.Forms
''' <summary>
''' Shows the server's address from MMS.getIP as an http URL in a text box, closed with the OK
''' button.
''' </summary>
Public Class shortcutupdate2

    Private Sub shortcutupdate2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only the scheme and the address are shown, with no port or path added.
        entertext.Text = "http://" + MMS.getIP.ToString
    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click
        ' Closing this screen also resets checkingip.
        MMS.checkingip = False
        Me.Close()

    End Sub

End Class
