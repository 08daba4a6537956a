''' <summary>
''' Servers finding each other on loopback: the announcement and its listener, the servers
''' dialogs and the name lookup, driven through the forms' own controls on the server's thread.
''' </summary>
Public Class DiscoveryTests
    Implements IDisposable

    ''' <summary>
    ''' This server thread is stopped in Dispose, after broadcasting has been stopped on it through
    ''' OnUi.
    ''' </summary>
    Private ReadOnly server As New ServerThread()
    ''' <summary>
    ''' These are the shared default settings. The constructor resets servername, servers and hservs
    ''' because tests change all three.
    ''' </summary>
    Private ReadOnly settings As Maestro_Media_Server.My.MySettings = Maestro_Media_Server.My.MySettings.Default

    Public Sub New()
        ' Den is the name this server announces and reports, so the expected entries end in :Den.
        settings.servername = "Den"
        settings.servers = New ArrayList
        settings.hservs = New Hashtable
        ' The listener's heard list is shared state. Clearing it here and again in Dispose keeps
        ' one test's servers out of the next test.
        broadcastlistener.servers.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.OnUi(Sub() broadcast.stopcast())
        broadcastlistener.servers.Clear()
        server.Stop()
    End Sub

    ''' <summary>Waits until the test holds on the server's thread.</summary>
    Private Sub WaitFor(ByVal test As Func(Of Boolean), ByVal seconds As Integer)
        ' The check polls every 100 ms until the deadline, running through OnUi each time. If it
        ' has still not passed once the deadline is over, ok stays False and Assert.True fails the
        ' test.
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Dim ok As Boolean = False
        Do
            server.OnUi(Sub() ok = test())
            If ok OrElse DateTime.Now > until Then Exit Do
            Thread.Sleep(100)
        Loop
        Assert.True(ok)
    End Sub

    <Fact>
    Public Sub AnAnnouncementIsHeardOnlyWhileItIsOn()
        Dim heard As String = "127.0.0.1:" & server.port & ":Den"
        broadcastlistener.startlisten()
        Try
            server.OnUi(Sub() broadcast.turnon())
            WaitFor(Function() broadcastlistener.servers.Contains(heard), 8)
            ' getServers numbers each server with a serverN_ prefix and marks a heard server as
            ' visible=true.
            Assert.Contains("_ip=127.0.0.1&server1_port=" & server.port & "&server1_name=Den&server1_visible=true", CStr(HSPI.getServers()))
            server.OnUi(Sub() broadcast.turnoff())
            ' turnoff also clears the bcast setting.
            Assert.False(settings.bcast)
            broadcastlistener.servers.Clear()
            ' The list was emptied just before this. The six-second pause gives any later
            ' announcement time to arrive, so a list that stays empty shows the announcements
            ' stopped.
            Thread.Sleep(6000)
            Assert.Empty(broadcastlistener.servers)
        Finally
            broadcastlistener.stoplisten()
        End Try
    End Sub

    <Fact>
    Public Sub AddServerLooksTheNameUpAndStoresIt()
        Dim f As addserver = Nothing
        server.OnUi(Sub()
                        f = New addserver()
                        f.Show()
                        ' Ports run to five digits.
                        Assert.Equal(5, f.port.MaxLength)
                        f.ip.Text = "127.0.0.1"
                        f.port.Text = CStr(server.port)
                        ' testbut looks the name up at the typed ip and port. The answer arrives
                        ' later, so WaitFor polls the servername box for it.
                        ServerThread.Press(f.testbut)
                    End Sub)
        WaitFor(Function() f.servername.Text = "Den", 8)
        server.OnUi(Sub()
                        ' No server listens on a port from FreePort, so this lookup ends in No
                        ' Server Found and is given a longer wait.
                        f.port.Text = CStr(ServerThread.FreePort())
                        ServerThread.Press(f.testbut)
                    End Sub)
        WaitFor(Function() f.servername.Text = "No Server Found", 12)
        server.OnUi(Sub()
                        f.port.Text = CStr(server.port)
                        ' The saved entry takes the name the lookup found, Den.
                        ServerThread.Press(f.okbut)
                    End Sub)
        WaitFor(Function() settings.servers.Contains("127.0.0.1:" & server.port & ":Den"), 8)
        server.OnUi(Sub() Maestro_Media_Server.My.MyProject.Forms.servers.Close())
    End Sub

    <Fact>
    Public Sub SavedServersAreEditedRemovedAndHeardOnesHidden()
        ' The saved server and the heard server appear in the list as "ip:port - name", which is
        ' the form the IndexOf calls search for.
        settings.servers.Add("127.0.0.2:9000:Loft")
        broadcastlistener.servers.Add("127.0.0.3:9001:Attic")
        Dim list As servers = Nothing
        server.OnUi(Sub()
                        list = Maestro_Media_Server.My.MyProject.Forms.servers
                        list.Show()
                        list.serverlist.SelectedIndex = list.serverlist.Items.IndexOf("127.0.0.2:9000 - Loft")
                        ServerThread.Press(list.editbut)
                        Dim edit As editserver = Maestro_Media_Server.My.MyProject.Forms.editserver
                        edit.ip.Text = "127.0.0.1"
                        edit.port.Text = CStr(server.port)
                        ' Editing Loft to this server's address replaces the entry after the
                        ' lookup, so one entry named Den remains.
                        ServerThread.Press(edit.okbut)
                    End Sub)
        WaitFor(Function() settings.servers.Contains("127.0.0.1:" & server.port & ":Den"), 8)
        Assert.Equal(1, settings.servers.Count)
        server.OnUi(Sub()
                        list = Maestro_Media_Server.My.MyProject.Forms.servers
                        list.serverlist.SelectedIndex = list.serverlist.Items.IndexOf("127.0.0.1:" & server.port & " - Den")
                        ' Removing the saved entry deletes it from settings. Removing the heard
                        ' entry instead records it in hservs with the value 1, as checked below.
                        ServerThread.Press(list.removebut)
                        list.serverlist.SelectedIndex = list.serverlist.Items.IndexOf("127.0.0.3:9001 - Attic")
                        ServerThread.Press(list.removebut)
                        ServerThread.Press(list.okbut)
                    End Sub)
        Assert.Equal(0, settings.servers.Count)
        Assert.Equal(1, settings.hservs("127.0.0.3:9001"))
        ' Heard again, a removed server stays hidden.
        broadcastlistener.servers.Clear()
        ' processMessage takes the announcement without any socket, and getServers then reports
        ' Attic with visible=false.
        broadcastlistener.processMessage("MMSSERVER:127.0.0.3:9001:Attic:MMSSERVER")
        Assert.Contains("&server1_ip=127.0.0.3&server1_port=9001&server1_name=Attic&server1_visible=false", CStr(HSPI.getServers()))
        ' A heard server has no saved entry: after its edit the list comes back.
        server.OnUi(Sub()
                        list = Maestro_Media_Server.My.MyProject.Forms.servers
                        list.Show()
                        list.serverlist.SelectedIndex = list.serverlist.Items.IndexOf("127.0.0.3:9001 - Attic")
                        ServerThread.Press(list.editbut)
                        ServerThread.Press(Maestro_Media_Server.My.MyProject.Forms.editserver.okbut)
                    End Sub)
        WaitFor(Function()
                    list = Maestro_Media_Server.My.MyProject.Forms.servers
                    ' The wait ends when the servers form shows one item again and its lcirc
                    ' control is no longer visible.
                    Return list.serverlist.Items.Count = 1 AndAlso Not list.Controls.Find("lcirc", True)(0).Visible
                End Function, 12)
        ' Ticking the box of the item already selected is kept when the dialog closes.
        server.OnUi(Sub()
                        list.serverlist.SelectedIndex = 0
                        ' Item 0 is checked while it is selected, and after okbut hservs holds 0
                        ' for Attic.
                        list.serverlist.SetItemChecked(0, True)
                        ServerThread.Press(list.okbut)
                    End Sub)
        Assert.Equal(0, settings.hservs("127.0.0.3:9001"))
    End Sub

    <Fact>
    Public Sub AShortMessageIsNoAnnouncement()
        broadcastlistener.startlisten()
        Try
            Using c As New Sockets.UdpClient()
                ' The four-part message goes first. The whole announcement is 39 ASCII bytes, and
                ' the listener keeps only ip:port:name from between the MMSSERVER markers.
                c.Send(System.Text.Encoding.ASCII.GetBytes("a:b:c:d"), 7, "127.0.0.1", 69)
                c.Send(System.Text.Encoding.ASCII.GetBytes("MMSSERVER:127.0.0.7:9004:Shed:MMSSERVER"), 39, "127.0.0.1", 69)
            End Using
            WaitFor(Function() broadcastlistener.servers.Count > 0, 8)
            ' Only the second message is listed, so the short one added nothing.
            Assert.Equal({"127.0.0.7:9004:Shed"}, broadcastlistener.servers.ToArray())
        Finally
            broadcastlistener.stoplisten()
        End Try
    End Sub

    <Fact>
    Public Sub OnlyWholeAnnouncementsAreKept()
        broadcastlistener.processMessage("MMSSERVER:127.0.0.4:9002:Hall:MMSSERVER")
        broadcastlistener.processMessage("MMSSERVER:127.0.0.4:9002:HALL:MMSSERVER")
        broadcastlistener.processMessage("MMSSERVER:127.0.0.5")
        Assert.Equal({"127.0.0.4:9002:Hall"}, broadcastlistener.servers.ToArray())
        ' parseServer returns an empty string for text that has no colons.
        Assert.Equal("", broadcastlistener.parseServer("no colons here"))
        settings.servers.Add("127.0.0.4:9002:Saved")
        settings.servers.Add("127.0.0.6:9003:Porch")
        Dim list As String = CStr(HSPI.getServers())
        ' Heard servers come first, a saved one with the same address is not repeated, and this
        ' server closes the list.
        Assert.StartsWith("&server1_ip=127.0.0.4&server1_port=9002&server1_name=Hall&server1_visible=true&server2_ip=127.0.0.6", list)
        Assert.Contains("&server3_ip=127.0.0.1&server3_port=" & settings.ipaddy, list)
        Assert.DoesNotContain("Saved", list)
    End Sub
End Class
