' Lists the host's non-loopback IPv4 addresses when the form loads. When OK is pressed with one
' selected, it passes that address text to MMS.wizardSave_Shortcut2 and closes.
Imports DeployLX.Licensing.v3
Public Class wizard5

   
    Private Sub wizard5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim hostname As String = System.Net.Dns.GetHostName()
        Dim addr As System.Net.IPAddress() = System.Net.Dns.GetHostAddresses(hostname)
        Dim i As Integer = 0
        For i = 0 To addr.Length - 1
            If System.Net.IPAddress.IsLoopback(addr(i)) = False AndAlso addr(i).ToString().Contains(":") = False Then
                ipadds.Items.Add(addr(i).ToString())
            End If
        Next
    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click
        ' With nothing selected, OK does nothing and the form stays open.
        If ipadds.SelectedItem Is Nothing Then
            Return
        End If
        MMS.wizardSave_Shortcut2(ipadds.SelectedItem.ToString)
        Me.Close()
    End Sub

    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

End Class
