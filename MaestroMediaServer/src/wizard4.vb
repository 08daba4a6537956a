''' <summary>
''' Lets the user pick a display mode, browser window or full screen, using two picture boxes drawn
''' as radio buttons. Load copies the saved setting into btype and sets the images, and each picture
''' click swaps the images and stores its mode in btype. OK passes btype, with empty turned into
''' "browser", to MMS.wizardSave_Shortcut1, while Cancel calls MMS.wizardShowServerStart without
''' saving; both then close the form.
''' </summary>
Public Class wizard4
    Dim btype As String = ""

    Private Sub wizard4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btype = My.Settings.browsertype
        ' "browser", or no setting (which OK saves as browser), shows Browser Window as selected;
        ' any other setting shows Full Screen.
        If btype = "browser" Or btype = "" Then
            pl1.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_selected.png")
            pl2.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_unselected.png")
        Else
            pl1.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_unselected.png")
            pl2.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_selected.png")
        End If
    End Sub
    Private Sub okbut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles okbut.Click
        Dim tmpString As String
        tmpString = btype
        ' An empty setting with no click since Load is saved as the Browser Window mode that Load
        ' already shows as selected.
        If tmpString = "" Then tmpString = "browser"
        MMS.wizardSave_Shortcut1(tmpString)
        Me.Close()
    End Sub

    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelbut.Click
        MMS.wizardShowServerStart()
        Me.Close()
    End Sub

    Private Sub pl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pl1.Click
        pl1.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_selected.png")
        pl2.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_unselected.png")
        btype = "browser"
    End Sub

    Private Sub pl2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pl2.Click
        pl1.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_unselected.png")
        pl2.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_selected.png")
        ' A loaded value other than these two is shown as Full Screen but reaches OK unchanged
        ' unless a picture is clicked.
        btype = "fullscreen"
    End Sub
End Class
