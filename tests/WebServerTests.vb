''' <summary>
''' The web server's jobs, against ws_start on 127.0.0.1 and a free port, behind the licence check.
''' </summary>
Public Class WebServerTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own server, which Dispose
    ''' stops.
    ''' </summary>
    Private ReadOnly server As New ServerThread()

    ''' <summary>
    ''' path must begin with a slash; it is appended to the loopback address and this server's port.
    ''' </summary>
    Private Function Url(ByVal path As String) As String
        Return "http://127.0.0.1:" & server.port & path
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Stop()
    End Sub

    <Fact>
    Public Sub PingAnswersHere()
        Assert.Equal("here", ServerThread.Ask(Url("/ping")))
    End Sub

    <Fact>
    Public Sub TheDeviceIsChosenByCookie()
        Dim jar As New CookieContainer()
        ' The program's folder holds a dot (bin/Debug/net4.8), as a user's may.
        Assert.Contains(".", Application.StartupPath)
        Assert.Contains("Choose Your Device", ServerThread.Ask(Url("/"), cookies:=jar))
        ' Choosing a device sets the MMS_SELECTION_DEVICE cookie in the jar, and the root then
        ' serves the chosen page without asking again.
        Assert.Contains("flash 7", ServerThread.Ask(Url("/config?show=mini&flash=7"), cookies:=jar))
        Assert.Equal("mini", jar.GetCookies(New Uri(Url("/")))("MMS_SELECTION_DEVICE").Value)
        Assert.Contains("flash 7", ServerThread.Ask(Url("/"), cookies:=jar))
        ' With no cookies, the PSP user agent alone picks the flash 6 page.
        Assert.Contains("flash 6", ServerThread.Ask(Url("/"), agent:="Mozilla/4.0 (PSP (PlayStation Portable); 2.00)"))
    End Sub

    <Fact>
    Public Sub PagesAreFilledAndFilesComeOnlyFromHtml()
        Dim page As String = ServerThread.Ask(Url("/homeface/mini/index_flash8.html"))
        ' Served pages have the port and the mini colour from settings filled in.
        Assert.Contains("port " & server.port, page)
        Assert.Contains("#" & Maestro_Media_Server.My.MySettings.Default.minicolor, page)
        File.WriteAllText(Path.Combine(Application.StartupPath, "html", "list.xml"), "<list />")
        Assert.Equal("<list />", ServerThread.Ask(Url("/list.xml")))
        Dim status As Integer
        ' A missing file answers with status 404 and that text as its body.
        Assert.Equal("404 Not Found", ServerThread.Ask(Url("/missing.xml"), status:=status))
        Assert.Equal(404, status)
        File.WriteAllText(Path.Combine(Application.StartupPath, "outside.xml"), "<outside />")
        ' The slash after ".." is sent escaped as %2F; neither a file beside html nor the test
        ' assembly's config comes back.
        Assert.DoesNotContain("outside", ServerThread.Ask(Url("/..%2Foutside.xml")))
        Assert.DoesNotContain("configuration", ServerThread.Ask(Url("/..%2FTests.dll.config")))
    End Sub

    <Fact>
    Public Sub SystemPollListsSkinsAndSetsModuleProperties()
        Dim reply As String = ServerThread.Ask(Url("/systempoll?command=getquicklaunchlists"))
        ' The skin pack names are joined with "|||" and then encoded as one value.
        Assert.Contains("&skinpacks=" & misc.encode("classic|||night"), reply)
        HSPI.start()
        ' %5E decodes to "^", so "4%5E%5E%5E%5E%5E30" is stored as "4^^^^^30".
        Assert.Equal("&status=success", ServerThread.Ask(Url("/systempoll?command=setmoduleproperty&property=library_rebuild_time&value=4%5E%5E%5E%5E%5E30")))
        Assert.Equal("4^^^^^30", HSPI.getModuleProperty("library_rebuild_time"))
    End Sub

    <Fact>
    Public Sub PollAnswersByGetAndPost()
        Maestro_Media_Server.My.MySettings.Default.servername = "Den"
        Assert.Equal("Den", ServerThread.Ask(Url("/poll?command=getservername")))
        ' The same command sent as a POST body gets the same answer as in the query.
        Assert.Equal("Den", ServerThread.Ask(Url("/poll"), "command=getservername"))
        Maestro_Media_Server.My.MySettings.Default.servername = ""
        ' An empty server name falls back to "Maestro Media Server".
        Assert.Equal("Maestro Media Server", ServerThread.Ask(Url("/poll?command=getservername")))
        Assert.Equal("&sendstatus=success", ServerThread.Ask(Url("/poll"), "command=setservervalue&name=minicolor&value=ff8800"))
        Assert.Contains("#ff8800", ServerThread.Ask(Url("/homeface/mini/index_flash7.html")))
        ' The server's own settings are not the clients' to change.
        ServerThread.Ask(Url("/poll"), "command=setservervalue&name=ipaddy&value=1")
        ' ipaddy still holds the server's port after the client has tried to set it.
        Assert.Equal(CStr(server.port), Maestro_Media_Server.My.MySettings.Default.ipaddy)
        Assert.StartsWith("&version=", ServerThread.Ask(Url("/poll?command=getversion")))
        Assert.Equal("&sendstatus=failure", ServerThread.Ask(Url("/poll?command=nosuchcommand")))
    End Sub

    <Fact>
    Public Sub TheServerListIsKeptThroughPoll()
        Maestro_Media_Server.My.MySettings.Default.servers = New ArrayList
        Maestro_Media_Server.My.MySettings.Default.hservs = New Hashtable
        ' Servers are matched by ip and port: edit finds the entry by oldip and oldport, and the
        ' list then shows it as server1 with its new values.
        Assert.Equal("&sendstatus=success", ServerThread.Ask(Url("/poll?command=addserver&name=Den&ip=127.0.0.2&port=9000&visible=true")))
        Assert.Equal("&sendstatus=success", ServerThread.Ask(Url("/poll?command=editserver&oldip=127.0.0.2&oldport=9000&name=Loft&ip=127.0.0.2&port=9001&visible=false")))
        Dim list As String = ServerThread.Ask(Url("/poll?command=getservers"))
        Assert.Contains("_port=9001&server1_name=Loft&server1_visible=false", list)
        Assert.Equal("&sendstatus=success", ServerThread.Ask(Url("/poll?command=removeserver&ip=127.0.0.2&port=9001")))
        Assert.DoesNotContain("Loft", ServerThread.Ask(Url("/poll?command=getservers")))
        ' Adding and removing need both an ip and a port.
        Assert.Equal("&sendstatus=failure", ServerThread.Ask(Url("/poll?command=addserver&name=Nowhere&port=8646")))
        ServerThread.Ask(Url("/poll?command=addserver&name=Den&ip=127.0.0.6&port=9100"))
        Assert.Equal("&sendstatus=failure", ServerThread.Ask(Url("/poll?command=removeserver&ip=127.0.0.6")))
        list = ServerThread.Ask(Url("/poll?command=getservers"))
        Assert.DoesNotContain("Nowhere", list)
        Assert.Contains("127.0.0.6", list)
    End Sub

    <Fact>
    Public Sub WithoutALicenceTheHandlersDoNotAnswer()
        ' novalidation is set on the server's thread; with it set, even ping gets a 404.
        server.OnUi(Sub() server.main.novalidation = True)
        Dim status As Integer
        Dim reply As String = ServerThread.Ask(Url("/ping"), status:=status)
        Assert.NotEqual("here", reply)
        Assert.Equal(404, status)
    End Sub
End Class
