''' <summary>
''' Lets the user choose between two players, "itunes" and "wmplayer", shown as the radio-style
''' images pl1 and pl2. Load reads the current player from HSPI.getPlayer and sets both images and
''' plyr to match, or shows neither selected and clears plyr for any other value. Clicking either
''' image swaps the images and records that choice in plyr. OK saves plyr through
''' MMS.wizardSave_Player and closes the form.
''' </summary>
Public Class wizard3
    ''' <summary>
    ''' Holds the selected player between the load, click and OK handlers; empty means nothing is
    ''' selected yet.
    ''' </summary>
    Dim plyr As String = ""
    Private Sub wizard3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim player As String
        player = HSPI.getPlayer

        If player = "itunes" Then
            Me.pl1.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_selected.png")
            Me.pl2.Image = Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_unselected.png")
            plyr = "itunes"
        ElseIf player = "wmplayer" Then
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
        Dim player As String = plyr

        ' When the stored player was unrecognised and neither image was clicked, plyr is still
        ' empty, so "itunes" is saved.
        If player = "" Then player = "itunes"

        MMS.wizardSave_Player(player)
        Me.Close()
    End Sub

    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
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
