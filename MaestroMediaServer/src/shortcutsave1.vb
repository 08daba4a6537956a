''' <summary>
''' Dialog for choosing how the saved shortcut opens, browser window or full screen, with two
''' picture boxes drawn as radio buttons. Load copies the stored choice into btype, each picture
''' click swaps the two images and sets btype, and OK hands btype to MMS to save.
''' </summary>
Public Class shortcutsave1
    ''' <summary>
    ''' Current choice, "browser" or "fullscreen"; empty until Load copies the stored setting, and
    ''' may stay empty if none was stored.
    ''' </summary>
    Dim btype As String = ""
    Private Sub shortcutsave1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btype = My.Settings.browsertype
        ' "browser", or no stored value (which OK saves as browser), selects Browser Window; any
        ' other stored value shows Full Screen.
        If btype = "browser" Or btype = "" Then
            ' The radio images are read from server_graphics under the HSPI.hs application path
            ' again on every load and click.
            pl1.Image = Bitmap.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_selected.png")
            pl2.Image = Bitmap.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_unselected.png")
        Else
            pl1.Image = Bitmap.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_unselected.png")
            pl2.Image = Bitmap.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_selected.png")
        End If
    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click


        Dim bt As String = btype
        If bt = "" Then bt = "browser"

        MMS.updateShortcutTypeAndSave(bt)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel closes without saving, so any clicked change is dropped and the stored setting stays.
    ''' </summary>
    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelbut.Click
        Me.Close()
    End Sub

    Private Sub pl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pl1.Click
        pl1.Image = Bitmap.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_selected.png")
        pl2.Image = Bitmap.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_unselected.png")
        btype = "browser"
    End Sub

    Private Sub pl2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pl2.Click
        pl1.Image = Bitmap.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_unselected.png")
        pl2.Image = Bitmap.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_selected.png")
        btype = "fullscreen"
    End Sub
End Class
