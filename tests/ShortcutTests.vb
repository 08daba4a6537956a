''' <summary>
''' Shortcuts and the first-run wizard, driven through the forms' own controls on the server's
''' thread. The ShellLink stand-in writes each shortcut's properties as text.
''' </summary>
Public Class ShortcutTests
    Implements IDisposable

    Private ReadOnly server As New ServerThread()
    ''' <summary>
    ''' The shared default settings object: values written by one test stay for the next, so each
    ''' test here sets what it depends on, and parallel test runs are turned off for the whole
    ''' assembly.
    ''' </summary>
    Private ReadOnly settings As Maestro_Media_Server.My.MySettings = Maestro_Media_Server.My.MySettings.Default
    Private ReadOnly main As MMS
    ' Mono has no Startup folder: the program's "\Media Maestro LSX.lnk" lands at the root.
    Private ReadOnly desktopLink As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "MediaMaestro.lnk")
    ''' <summary>
    ''' The second part starts with a slash, which Path.Combine treats as rooted, so the Startup
    ''' folder is dropped from the result.
    ''' </summary>
    Private ReadOnly startupLink As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Startup), "/Media Maestro LSX.lnk")

    ''' <summary>
    ''' This runs before every test, since xUnit builds a new instance for each one. The loopback
    ''' address is what the shortcut assertions expect, and the desktop folder is created so the
    ''' link has a folder to be written to.
    ''' </summary>
    Public Sub New()
        main = server.main
        settings.ipaddress = "127.0.0.1"
        Directory.CreateDirectory(Path.GetDirectoryName(desktopLink))
        ' The form's ws is set on the server's thread, where the rest of the form's code in these
        ' tests also runs.
        server.OnUi(Sub() main.ws = server.ws)
    End Sub

    ''' <summary>
    ''' File.Delete does not throw for a missing file, so this also works after tests that never
    ''' wrote a link.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        server.Stop()
        File.Delete(startupLink)
        File.Delete(desktopLink)
    End Sub

    ''' <summary>
    ''' Three passes over the same desktop link: plain browser, then full screen, then the address
    ''' picker, which keeps the full-screen argument chosen in the second pass.
    ''' </summary>
    <Fact>
    Public Sub DesktopShortcutsOpenTheAddressInABrowserOrFullScreen()
        server.OnUi(Sub()
                        ServerThread.Press(main.scutbut)
                        ServerThread.Press("shortcutsave1", "pl1")
                        ServerThread.Press("shortcutsave1", "okbut")
                    End Sub)
        ' Assert.Contains over ReadAllLines needs one whole line to match, so the address, port
        ' and trailing slash must all be exact.
        Assert.Contains("Arguments=http://127.0.0.1:" & server.port & "/", File.ReadAllLines(desktopLink))
        Dim warned As Boolean = False
        server.OnUi(Sub()
                        ServerThread.Press(main.scutbut)
                        ServerThread.Press("shortcutsave1", "pl2")
                        ServerThread.Press("shortcutsave1", "okbut")
                        warned = ServerThread.Opened("fullscreenwarn") IsNot Nothing
                    End Sub)
        Assert.Contains("Arguments=-k http://127.0.0.1:" & server.port & "/", File.ReadAllLines(desktopLink))
        Assert.True(warned)
        ' Choosing pl2 also stores the choice in settings, and the next pass relies on it.
        Assert.Equal("fullscreen", settings.browsertype)
        ' With one address added and selected, OK writes the link; browsertype is still
        ' "fullscreen", so -k is kept.
        server.OnUi(Sub()
                        Dim pick As shortcutsave2 = Maestro_Media_Server.My.MyProject.Forms.shortcutsave2
                        pick.Show()
                        pick.ipadds.Items.Add("127.0.0.1")
                        pick.ipadds.SelectedIndex = 0
                        ServerThread.Press(pick.okbut)
                    End Sub)
        Assert.Contains("Arguments=-k http://127.0.0.1:" & server.port & "/", File.ReadAllLines(desktopLink))
    End Sub

    ''' <summary>
    ''' The link is deleted first so the first press finds no link and asks with serverstartask; the
    ''' second press, with the link present, asks with serverstartask2 instead.
    ''' </summary>
    <Fact>
    Public Sub TheStartupShortcutIsAskedForAndRemoved()
        File.Delete(startupLink)
        Dim second As Boolean = False
        server.OnUi(Sub()
                        ServerThread.Press(main.startupbut)
                        ServerThread.Press("serverstartask", "okbut")
                    End Sub)
        ' The expected path joins StartupPath with a backslash on every platform.
        Assert.Contains("Path=" & Application.StartupPath & "\Maestro Media Server.exe", File.ReadAllLines(startupLink))
        server.OnUi(Sub()
                        ServerThread.Press(main.startupbut)
                        second = ServerThread.Opened("serverstartask2") IsNot Nothing
                        ServerThread.Press("serverstartask2", "okbut")
                    End Sub)
        Assert.True(second)
        Assert.False(File.Exists(startupLink))
        ' An empty file is enough for the link to exist; cancelling serverstartask then removes it
        ' rather than leaving it.
        File.WriteAllText(startupLink, "")
        server.OnUi(Sub()
                        Maestro_Media_Server.My.MyProject.Forms.serverstartask.Show()
                        ServerThread.Press("serverstartask", "cancelbut")
                    End Sub)
        Assert.False(File.Exists(startupLink))
    End Sub

    <Fact>
    Public Sub AfterAnAddressChangeTheShortcutIsRewritten()
        File.WriteAllText(desktopLink, "Arguments=http://192.0.2.77:" & server.port & "/")
        settings.browsertype = "browser"
        server.OnUi(Sub()
                        Maestro_Media_Server.My.MyProject.Forms.shortcutupdate.Show()
                        ServerThread.Press("shortcutupdate", "okbut")
                        ServerThread.Press("shortcutupdate2", "okbut")
                    End Sub)
        Assert.Contains("Arguments=http://127.0.0.1:" & server.port & "/", File.ReadAllLines(desktopLink))
        Assert.False(main.checkingip)
    End Sub

    ''' <summary>
    ''' A whole first run, from a name and a port through a choice on wizard3 and a browser shortcut
    ''' to the last two steps; the settings, the server on its new port and both links are then
    ''' checked.
    ''' </summary>
    <Fact>
    Public Sub TheFirstRunWalksThroughTheWizardAndSavesTheChoices()
        Load("itunes")
        ' The port typed into wizard2, which ends up in settings.ipaddy.
        Dim port As Integer = ServerThread.FreePort()
        ' The update notice asks this machine, where nothing answers.
        settings.updateaddress = "http://127.0.0.1:" & ServerThread.FreePort() & "/mms.txt"
        server.OnUi(Sub()
                        ServerThread.AlreadyLoaded(main)
                        ' The private field upd is replaced through reflection with a new UPDATER
                        ' built with True before the wizard runs.
                        GetType(MMS).GetField("upd", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(main, New UPDATER(True))
                        Maestro_Media_Server.My.MyProject.Forms.wizard1.Show()
                        ServerThread.Opened("wizard1").Controls.Find("entertext", True)(0).Text = "Den"
                        ServerThread.Press("wizard1", "okbut")
                        ServerThread.Opened("wizard2").Controls.Find("entertext", True)(0).Text = CStr(port)
                        ServerThread.Press("wizard2", "okbut")
                        ServerThread.Press("wizard3", "pl1")
                        ServerThread.Press("wizard3", "okbut")
                        ServerThread.Press("wizard4", "pl1")
                        ServerThread.Press("wizard4", "okbut")
                        ServerThread.Press("wizard6", "okbut")
                        ServerThread.Press("wizard7", "okbut")
                    End Sub)
        ' The server now answers ping on the port typed into wizard2, not on server.port.
        Assert.True(main.Visible)
        Assert.Equal("Den", settings.servername)
        Assert.Equal(CStr(port), settings.ipaddy)
        Assert.Equal("browser", settings.browsertype)
        Assert.Equal("here", ServerThread.Ask("http://127.0.0.1:" & port & "/ping"))
        Assert.Contains("Arguments=http://127.0.0.1:" & port & "/", File.ReadAllLines(desktopLink))
        Assert.True(File.Exists(startupLink))
        ' rtimer's interval is 50000 ms, that is 50 seconds.
        Assert.True(main.rtimer2.Enabled)
        Assert.Equal(50000, main.rtimer.Interval)
        ' The library is loaded when the delay is over.
        Ask("setplayer", "itunes")
        ' The private handler _libraryLoadFirstTime is invoked directly with no sender, so the
        ' test need not wait out the timer.
        server.OnUi(Sub() GetType(MMS).GetMethod("_libraryLoadFirstTime", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, {Nothing, EventArgs.Empty}))
        Assert.Contains("&listing2=abba", Ask("viewlibrary", "artists", "all"))
        ' Nothing answers at updateaddress, so no notice text is left on the tray icon.
        Assert.Equal("", main.trayicon.BalloonTipText)
    End Sub

    <Fact>
    Public Sub EachWayOutOfTheShortcutStepGoesOn()
        Dim seen As New List(Of String)
        server.OnUi(Sub()
                        ' Full screen on a host with one address: the wizard's own warning, then on.
                        Maestro_Media_Server.My.MyProject.Forms.wizard4.Show()
                        ServerThread.Press("wizard4", "pl2")
                        ServerThread.Press("wizard4", "okbut")
                        seen.Add(ServerThread.Opened("wizard4_2").Name)
                        ServerThread.Press("wizard4_2", "okbut")
                        seen.Add(ServerThread.Opened("wizard6").Name)
                        ServerThread.Press("wizard6", "cancelbut")
                        ' Skip.
                        Maestro_Media_Server.My.MyProject.Forms.wizard4.Show()
                        ' Cancel on wizard4 still leads to wizard6, and cancel on wizard6 leads to
                        ' wizard7.
                        ServerThread.Press("wizard4", "cancelbut")
                        seen.Add(ServerThread.Opened("wizard6").Name)
                        ServerThread.Press("wizard6", "cancelbut")
                        seen.Add(ServerThread.Opened("wizard7").Name)
                        ' With no address chosen OK waits for one.
                        Dim none As wizard5 = Maestro_Media_Server.My.MyProject.Forms.wizard5
                        none.Show()
                        ServerThread.Press(none.okbut)
                        ' OK with nothing selected leaves the form open, so it is closed by hand
                        ' before the loop.
                        Assert.True(none.Visible)
                        none.Close()
                        ' A chosen address (a host with several).
                        For Each kind As String In {"browser", "fullscreen"}
                            settings.browsertype = kind
                            ' After Close the default instance is disposed, and My.Forms then
                            ' hands out a new form.
                            Dim pick As wizard5 = Maestro_Media_Server.My.MyProject.Forms.wizard5
                            pick.Show()
                            pick.ipadds.Items.Add("127.0.0.1")
                            pick.ipadds.SelectedIndex = 0
                            ServerThread.Press(pick.okbut)
                            ' If returns the first form that is open: wizard4_2 when the
                            ' full-screen warning appears, otherwise wizard6.
                            seen.Add(If(ServerThread.Opened("wizard4_2"), ServerThread.Opened("wizard6")).Name)
                            If kind = "fullscreen" Then ServerThread.Press("wizard4_2", "okbut")
                            ServerThread.Press("wizard6", "cancelbut")
                        Next
                    End Sub)
        ' Trace: full screen gives wizard4_2 then wizard6; skip gives wizard6 then wizard7; in the
        ' loop "browser" gives wizard6 and "fullscreen" gives wizard4_2.
        Assert.Equal({"wizard4_2", "wizard6", "wizard6", "wizard7", "wizard6", "wizard4_2"}, seen.ToArray())
    End Sub
End Class
