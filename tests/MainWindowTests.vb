''' <summary>
''' The main window's jobs behind the licence check, driven through its own controls and dialogs
''' on the server's thread, with the web server ws_start started.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    Private ReadOnly server As New ServerThread()
    Private ReadOnly settings As Maestro_Media_Server.My.MySettings = Maestro_Media_Server.My.MySettings.Default
    Private ReadOnly main As MMS

    Public Sub New()
        main = server.main
        server.OnUi(Sub() main.ws = server.ws)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.OnUi(Sub() HSPI.setPlayer("itunes"))
        server.Stop()
    End Sub

    Private Function Ping(ByVal port As Integer) As String
        Return ServerThread.Ask("http://127.0.0.1:" & port & "/ping")
    End Function

    <Fact>
    Public Sub NamePortAndPlayerAreChangedSavedAndTheServerMoves()
        Dim old As Integer = server.port
        Dim port As Integer = ServerThread.FreePort()
        server.OnUi(Sub()
                        ServerThread.Press(main.changebut1)
                        Dim nameBox As serverName = ServerThread.Opened("serverName")
                        nameBox.entertext.Text = "Loft"
                        ServerThread.Press(nameBox.okbut)
                        ServerThread.Press(main.changebut2)
                        Dim portBox As serverPort = ServerThread.Opened("serverPort")
                        portBox.entertext.Text = CStr(port)
                        ServerThread.Press(portBox.okbut)
                        ServerThread.Press(main.changebut3)
                        Dim playerBox As serverPlayer = ServerThread.Opened("serverPlayer")
                        ServerThread.Press(playerBox.pl2)
                        ServerThread.Press(playerBox.okbut)
                    End Sub)
        Assert.Equal("Loft", main.sName.Text)
        Assert.Equal("Windows Media Player", main.sPlayer.Text)
        Assert.Equal("http://127.0.0.1:" & port, main.serverurltext.Text)
        Assert.True(main.okbut.Enabled)
        Assert.Equal("here", Ping(old))
        server.OnUi(Sub() ServerThread.Press(main.okbut))
        Assert.False(main.okbut.Enabled)
        Assert.Equal("Loft", settings.servername)
        Assert.Equal(CStr(port), settings.ipaddy)
        Assert.Equal("wmplayer", HSPI.getPlayer())
        Assert.Equal("here", Ping(port))
        Assert.Null(Ping(old))
        server.OnUi(Sub()
                        ServerThread.Press(main.changebut1)
                        Dim nameBox As serverName = ServerThread.Opened("serverName")
                        nameBox.entertext.Text = "Attic"
                        ServerThread.Press(nameBox.okbut)
                        ServerThread.Press(main.cancelbut)
                    End Sub)
        Assert.Equal("Loft", main.sName.Text)
        Assert.Equal("Loft", settings.servername)
    End Sub

    <Fact>
    Public Sub AnAddressIsSavedOnlyWhenItIsThisHosts()
        settings.ipaddress = "0.0.0.0"
        Dim warned As Boolean = False
        server.OnUi(Sub()
                        ServerThread.Press(main.manualipbut)
                        Dim box As manualip = ServerThread.Opened("manualip")
                        ServerThread.Press(box.pl2)
                        box.mip.Text = "192.0.2.77"
                        ServerThread.Press(box.okbut)
                        warned = ServerThread.Opened("manualipwarn") IsNot Nothing
                        ServerThread.Press("manualipwarn", "okbut")
                        box.mip.Text = "127.0.0.1"
                        ServerThread.Press(box.okbut)
                    End Sub)
        Assert.True(warned)
        Assert.Equal("127.0.0.1", settings.ipaddress)
        Assert.Equal("here", Ping(server.port))
    End Sub

    <Fact>
    Public Sub AnAddressThatIsGoneIsReplacedAndTheShortcutOffered()
        settings.ipaddress = "192.0.2.77"
        Dim offered As Boolean = False
        server.OnUi(Sub()
                        ' An announcement goes out in between, as it does every five seconds.
                        broadcast.brdcast(Nothing, EventArgs.Empty)
                        GetType(MMS).GetMethod("checkIPAddress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, {Nothing, EventArgs.Empty})
                        offered = ServerThread.Opened("shortcutupdate") IsNot Nothing
                    End Sub)
        Assert.Equal("127.0.0.1", settings.ipaddress)
        Assert.True(offered)
        Assert.Equal("http://127.0.0.1:" & server.port, main.serverurltext.Text)
        Assert.Equal("here", Ping(server.port))
    End Sub

    <Fact>
    Public Sub TheTrayMenuShowsTheWindowAndClosesTheServer()
        server.OnUi(Sub()
                        ServerThread.AlreadyLoaded(main)
                        ServerThread.Press(main.ToolStripMenuItem1)
                    End Sub)
        Assert.True(main.Visible)
        server.OnUi(Sub()
                        ServerThread.Press(main.ToolStripMenuItem2)
                    End Sub)
        Assert.True(main.doneclosing)
        Assert.False(main.trayicon.Visible)
        Assert.Null(Ping(server.port))
    End Sub

    <Fact>
    Public Sub TheLoadingNoticeSwapsTheTrayIcon()
        Dim shown As System.Drawing.Icon = Nothing
        server.OnUi(Sub()
                        main.showLoadingWarning()
                        shown = main.trayicon.Icon
                    End Sub)
        Assert.Equal("Maestro is loading your library, some clients may not respond", main.trayicon.BalloonTipText)
        Assert.Equal(ToolTipIcon.Warning, main.trayicon.BalloonTipIcon)
        server.OnUi(Sub() main.stopLoadingWarning())
        Assert.Equal("", main.trayicon.BalloonTipText)
        Assert.NotSame(shown, main.trayicon.Icon)
    End Sub

    <Fact>
    Public Sub TheUpdateNoticeOpensWhenTheServedVersionDiffers()
        Dim files As New HttpListener()
        Dim port As Integer = ServerThread.FreePort()
        Dim version As String = "9.9.9.9"
        files.Prefixes.Add("http://127.0.0.1:" & port & "/")
        files.Start()
        Dim serving As New Thread(Sub()
                                      While files.IsListening
                                          Try
                                              Dim c As HttpListenerContext = files.GetContext()
                                              Dim b() As Byte = System.Text.Encoding.ASCII.GetBytes(version & vbCrLf)
                                              c.Response.OutputStream.Write(b, 0, b.Length)
                                              c.Response.Close()
                                          Catch
                                          End Try
                                      End While
                                  End Sub)
        serving.IsBackground = True
        serving.Start()
        Try
            settings.updateaddress = "http://127.0.0.1:" & port & "/mms.txt"
            Assert.True(settings.showupdate)
            Dim shown As Boolean = False
            version = GetType(MMS).Assembly.GetName().Version.ToString()
            server.OnUi(Sub()
                            Dim same As New UPDATER(False)
                            shown = ServerThread.Opened("updateshow") IsNot Nothing
                        End Sub)
            Assert.False(shown)
            version = "9.9.9.9"
            server.OnUi(Sub()
                            Dim newer As New UPDATER(False)
                            shown = ServerThread.Opened("updateshow") IsNot Nothing
                        End Sub)
            Assert.True(shown)
        Finally
            files.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ASavedValueIsThereAtTheNextStart()
        server.OnUi(Sub()
                        main.sName.Text = "Porch"
                        ServerThread.Press(main.okbut)
                    End Sub)
        Dim color As String = settings.minicolor
        ' The program saves its settings as it shuts down; what it saved is read back, read
        ' settings as well as changed ones.
        GetType(Maestro_Media_Server.My.MySettings).GetMethod("AutoSaveSettings", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, {Nothing, EventArgs.Empty})
        Dim saved As New Maestro_Media_Server.My.MySettings()
        Assert.Equal("Porch", saved.servername)
        Assert.Equal(CStr(server.port), saved.ipaddy)
        Assert.Equal(color, saved.minicolor)
        settings.servername = "changed in memory"
        ' The first run's server gives its port up, as at the end of a run.
        server.Stop()
        Dim again As MMS = Nothing
        server.OnUi(Sub()
                        again = New MMS()
                        Record.Exception(Sub() again.Show())
                    End Sub)
        Assert.Equal("Porch", again.sName.Text)
        Assert.Equal(CStr(server.port), again.sPort.Text)
    End Sub
End Class
