''' <summary>
''' Dialog that collects an IP address and port for a media server and either tests them in place or
''' passes them to the servers form. A test calls servercheck.getServerName with this form as the
''' target, and setName receives the answer, clears the testing flag and hides the busy indicator.
''' OK instead shows servers, puts it into waiting through waitOnName, starts a background lookup
''' aimed at servers, and closes this form.
''' </summary>
Public Class addserver
    ''' <summary>
    ''' Blocks overlapping tests: getServerName sets it and only setName clears it.
    ''' </summary>
    Private testing As Boolean = False
    Private sc As servercheck

    Private Sub addserver_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lcirc.Active = True
        lcirc.Hide()
    End Sub

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click
        On Error Resume Next
        'before we even try to get the server name, let's make sure both IP address and Port are filled out.
        If Not ip.Text = "" And Not port.Text = "" Then
            closeAndGetServerName()
        Else
            servers.Show()
            Me.Close()
        End If

    End Sub

    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelbut.Click
        On Error Resume Next
        servers.Show()
        Me.Close()
    End Sub

    Private Sub ip_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ip.TextChanged
        ' Any edit makes a name found for the old address stale, so it is cleared.
        servername.Text = ""
    End Sub

    Private Sub port_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles port.TextChanged
        servername.Text = ""
    End Sub

    Private Sub testbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles testbut.Click
        On Error Resume Next
        servername.Text = ""
        lcirc.BringToFront()
        lcirc.Show()
        getServerName()
    End Sub

    Private Sub closeAndGetServerName()
        servers.Show()
        servers.BringToFront()
        servers.waitOnName()
        sc = New servercheck
        sc.getServerNameInBackground(ip.Text, port.Text, servers)
        Me.Close()
    End Sub

    Private Sub getServerName()
        If Not testing Then
            testing = True
            Try
                If Not ip.Text = "" And Not port.Text = "" Then
                    sc = New servercheck
                    sc.getServerName(ip.Text, port.Text, Me)
                Else
                    ' Empty fields are reported through the same path as a failed lookup, which
                    ' also resets the testing flag.
                    setName("No Server Found")
                End If
            Catch ex As Exception
                Err.Clear()
                setName("No Server Found")
            End Try
        End If
    End Sub

    Public Sub setName(ByVal nm As String)
        ' servercheck answers from its worker and timer threads.
        If InvokeRequired Then
            Invoke(New Action(Of String)(AddressOf setName), nm)
            Return
        End If
        Try
            sc = Nothing
            servername.Text = nm
            lcirc.Hide()
            lcirc.SendToBack()
            testing = False
        Catch
            ' The flag is cleared even if updating the controls fails, so Test can run again.
            testing = False
        End Try
    End Sub
End Class
