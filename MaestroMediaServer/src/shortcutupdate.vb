' Shows the address from MMS.getIP. OK saves the shortcut with a fresh getIP value rather than the
' text box's contents, then opens the second update screen and closes.
Imports System.Windows.Forms

Public Class shortcutupdate

    Private Sub shortcutupdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        entertext.Text = MMS.getIP.ToString
    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click

        MMS.updateIPAndSaveShortcut(MMS.getIP.ToString)
        MMS.showSecondShortcutUpdateScreen()
        Me.Close()


    End Sub


    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelbut.Click
        ' Only Cancel clears checkingip; the OK path leaves it as it was.
        MMS.checkingip = False
        Me.Close()
    End Sub
End Class
