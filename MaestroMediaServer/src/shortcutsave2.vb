' Lists the host's IPv4 addresses so the user can pick one for the saved shortcut. The list is
' filled once on load. OK hands the selected text to MMS.updateIPAndSaveShortcut and closes, and
' Cancel closes without saving.
Imports System.Windows.Forms
Imports System.Net
Public Class shortcutsave2

    Private Sub shortcutsave2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim counter As Integer = 0
        Dim availIPAdds() As System.Net.IPAddress
        availIPAdds = System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName)
        For counter = 0 To availIPAdds.Length - 1
            If Not System.Net.IPAddress.IsLoopback(availIPAdds(counter)) Then
                ' Addresses whose text contains a colon are IPv6, so skipping them leaves only
                ' dotted IPv4 entries in the list.
                If ((availIPAdds(counter).ToString.Contains(":")) = False) Then
                    ipadds.Items.Add(availIPAdds(counter).ToString)
                End If
            End If
        Next
    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click

        ' With nothing selected, OK just returns and the dialog stays open.
        If ipadds.SelectedItem Is Nothing Then
            Return
        End If
        MMS.updateIPAndSaveShortcut(ipadds.SelectedItem.ToString)
        Me.Close()


    End Sub


    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelbut.Click
        Me.Close()
    End Sub




End Class
