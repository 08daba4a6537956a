''' <summary>
''' Lets the user pick the media player from two picture boxes that act as a radio pair. On load it
''' reads the current player from HSPI.getPlayer, marks the matching image and records the choice in
''' plyr. Clicking either image swaps the selected and unselected graphics and updates plyr. Only
''' the OK button commits plyr, through MMS.updateSPlayer, while Cancel closes without saving.
''' </summary>
Public Class serverPlayer
    ''' <summary>
    ''' Pending choice: "itunes", "wmplayer", or empty when neither box is marked; nothing is saved
    ''' until OK.
    ''' </summary>
    Dim plyr As String = ""

    Private Sub serverPlayer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim temp As String = HSPI.getPlayer()

        If temp = "itunes" Then
            Me.pl1.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_selected.png")
            Me.pl2.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_unselected.png")
            plyr = "itunes"
        ElseIf temp = "wmplayer" Then
            Me.pl1.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_unselected.png")
            Me.pl2.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_selected.png")
            plyr = "wmplayer"
        Else
            Me.pl1.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_unselected.png")
            Me.pl2.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_unselected.png")
            plyr = ""
        End If
    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click
        Dim sp As String = plyr
        ' With nothing marked, OK saves "itunes", the same value that clicking pl1 sets.
        If sp = "" Then
            sp = "itunes"
        End If

        MMS.updateSPlayer(sp)

        Me.Close()
    End Sub

    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelbut.Click
        Me.Close()
    End Sub

    Private Sub pl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pl1.Click
        Me.pl1.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_selected.png")
        Me.pl2.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_unselected.png")
        plyr = "itunes"
    End Sub

    Private Sub pl2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pl2.Click
        Me.pl1.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_unselected.png")
        Me.pl2.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_selected.png")
        plyr = "wmplayer"
    End Sub
End Class
