''' <summary>
''' Lets the user save either the automatically detected server address or a typed one, using two
''' picture boxes as radio buttons. Clicking pl1 or pl2 swaps their images and sets manselect. On
''' OK, a typed address must pass MMS.isValidIP before MMS.updateSip stores it. Otherwise MMS.getIP
''' supplies the address.
''' </summary>
Public Class manualip

    Dim autoip As String = ""
    ''' <summary>
    ''' False means the automatic option, which matches pl1 being drawn as selected when the form
    ''' loads.
    ''' </summary>
    Dim manselect As Boolean = False

    Private Sub manualip_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        pl1.Image = Drawing.Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_selected.png")

    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click
        Dim newip As String = ""

        If manselect = True Then
            newip = mip.Text

            If MMS.isValidIP(newip) = True Then
                MMS.updateSip(newip)
                Me.Close()
            Else
                ' The form stays open after this warning, so the user can correct the typed
                ' address and press OK again.
                manualipwarn.Show()
            End If
        Else
            newip = MMS.getIP.ToString
            MMS.updateSip(newip)
            Me.Close()
        End If

    End Sub

    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelbut.Click
        Me.Close()
    End Sub

    Private Sub pl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pl1.Click
        pl1.Image = Drawing.Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_selected.png")
        pl2.Image = Drawing.Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_unselected.png")
        manselect = False
    End Sub

    Private Sub pl2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pl2.Click
        pl1.Image = Drawing.Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_unselected.png")
        pl2.Image = Drawing.Image.FromFile(HSPI.hs.getAppPath & "/server_graphics/radio_selected.png")
        manselect = True
    End Sub

End Class
