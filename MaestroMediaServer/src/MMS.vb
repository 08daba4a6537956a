' Runs a media server's control window from the system tray. On load it restores settings, starts
' the web server and network broadcasting, and validates a license. It then either begins the
' first-run wizard chain or starts the updater and a recurring host-address check. Name, port and
' player edits are staged in the labels and in the shared temppl field until OK writes them to
' settings and restarts the web server; Cancel rereads settings instead. The host address lives in
' My.Settings.ipaddress, and getIP reconciles it with the machine's current addresses and writes
' it back. The desktop shortcut and the displayed URL are built from that address plus the port
' held in ipaddy, and closing runs in two passes selected by doneclosing.
Imports System.IO
Imports System.Threading


Imports System.Reflection
Imports System.Drawing
Imports System.Web
Imports System.Web.HttpUtility
Imports Microsoft.Win32
Imports DeployLX.Licensing.v3


<System.ComponentModel.LicenseProvider(GetType(SecureLicenseManager))> _
Partial Public Class MMS
    ''' <summary>
    ''' Created and started in mms_Load, restarted by saveChanges and checkIPAddress, and ended on
    ''' the first closing pass, so all of those rely on load having assigned it.
    ''' </summary>
    Friend ws As maestro_webserver
    ''' <summary>
    ''' Stays True unless license validation in mms_Load returns a non-Nothing license.
    ''' </summary>
    Public novalidation As Boolean = True
    ''' <summary>
    ''' Built in mms_Load with True on first run and False otherwise; wizardEnd calls upd.start, so
    ''' the first-run path depends on that construction having succeeded.
    ''' </summary>
    Dim upd As UPDATER
    ''' <summary>
    ''' Declared without a type, so it is an Object; FormClosing compares it to True to choose
    ''' between the cancelling first pass and the final pass.
    ''' </summary>
    Public doneclosing = False
    ''' <summary>
    ''' Re-entry guard for checkIPAddress, so a tick arriving while a check is still running does
    ''' nothing but refresh the URL.
    ''' </summary>
    Public checkingip As Boolean = False
    ''' <summary>
    ''' rtimer drives the single delayed library load after the wizard; rtimer2 drives the recurring
    ''' host-address check.
    ''' </summary>
    Public rtimer, rtimer2 As System.Windows.Forms.Timer
    ''' <summary>
    ''' Address held in settings before getIP first runs; mms_Load compares it with getIP to decide
    ''' whether to offer a shortcut update.
    ''' </summary>
    Public iponstart As String = ""

    ''' <summary>
    ''' Shared flag that is False only while saveChanges or cancelChanges is running, and True from
    ''' the point load hides the form.
    ''' </summary>
    Public Shared wstarted As Boolean = False
    ''' <summary>
    ''' Pending player choice waiting for OK; an empty string means no player change is staged.
    ''' </summary>
    Public Shared temppl As String = ""

#Region "Load/Close Form"

    Private Sub mms_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim hWnd As IntPtr : Dim sm As IntPtr
            Dim NumItems As Integer : Dim res As Integer
            ' res ends as 1024 Or 2 = 1026 and is passed as flags with index NumItems - 1, so the
            ' call targets the last entry of the window's system menu; with 7 entries, index 6.
            hWnd = Me.Handle() : res = 1024 : res = res Or 2
            sm = Base.GetSystemMenu(hWnd, 0) : NumItems = Base.GetMenuItemCount(sm)
            Base.RemoveMenu(sm, NumItems - 1, res) : Base.DrawMenuBar(hWnd)
        Catch
        End Try
        Try : My.Settings.Reload() : Catch : End Try
        Try
            If My.Settings.ipaddress = "127.0.0.1" Then
                My.Settings.ipaddy = My.Settings.GetPreviousVersion("ipaddy")
                My.Settings.player = My.Settings.GetPreviousVersion("player")
                My.Settings.servername = My.Settings.GetPreviousVersion("servername")
                My.Settings.browsertype = My.Settings.GetPreviousVersion("browsertype")
                My.Settings.ipaddress = My.Settings.GetPreviousVersion("ipaddress")
                My.Settings.firstrun = My.Settings.GetPreviousVersion("firstrun")
                My.Settings.servers = My.Settings.GetPreviousVersion("servers")
                My.Settings.hservs = My.Settings.GetPreviousVersion("hservs")
            End If
        Catch
        End Try
        Try
            iponstart = My.Settings.ipaddress
        Catch
        End Try

        Try
            ' When the file exists, its content replaces hservs, overriding whatever was copied
            ' from the previous settings version.
            If File.Exists(HSPI.hs.getAppPath & "/_hiddenvals.ini") Then
                My.Settings.hservs = staticinfo.DeserializeArtHash(File.ReadAllText(HSPI.hs.getAppPath & "/_hiddenvals.ini"))
            End If
            ' Or evaluates every operand; the reference checks against DBNull, Nothing or the
            ' empty string make any of those an empty ArrayList.
            If My.Settings.servers Is DBNull.Value Or My.Settings.servers Is Nothing Or My.Settings.servers Is String.Empty Then
                My.Settings.servers = New ArrayList
            End If
            If My.Settings.hservs Is DBNull.Value Or My.Settings.hservs Is Nothing Or My.Settings.hservs Is String.Empty Then
                My.Settings.hservs = New Hashtable
            End If

        Catch
        End Try
        Try
            ' OK and Cancel stay hidden until an update method stages an edit.
            okbut.Visible = False : okbut.Enabled = False : cancelbut.Visible = False : cancelbut.Enabled = False
            ' Started before getPlayer is read to pick the player label.
            HSPI.start()
            If HSPI.getPlayer = "itunes" Then
                sPlayer.Text = "iTunes"
            Else
                sPlayer.Text = "Windows Media Player"
            End If
            sPort.Text = My.Settings.ipaddy
            sName.Text = My.Settings.servername
            showServerAddress(Me.getIP.ToString, My.Settings.ipaddy)
        Catch
        End Try

        Try
            ws = New maestro_webserver
            ws.ws_start()
        Catch ex As Exception
            MsgBox("Error Starting The Maestro Web Server: " & ex.Message & " : " & ex.StackTrace, MsgBoxStyle.Critical)
        End Try
        Try
            broadcast.startcast()
            broadcastlistener.startlisten()
        Catch : End Try
        Try
            ' Hidden so the server keeps running with only the tray icon showing.
            Me.Visible = False
            wstarted = True
            Dim lvr As LicenseValidationRequestInfo : Dim l As LicenseFile
            Try
                lvr = New LicenseValidationRequestInfo
                l = New LicenseFile
                l.Load(HSPI.hs.getAppPath & "\MMS.lic")
                lvr.LicenseFile = l
                HSPI.mmslicense = Nothing
                ' A Nothing result closes the form; an exception also closes it and is rethrown to
                ' the outer Catch, which shows the license error and skips the wizard, updater and
                ' shortcut steps.
                HSPI.mmslicense = SecureLicenseManager.Validate(Me, Nothing, lvr)
                If Not HSPI.mmslicense Is Nothing Then
                    novalidation = False
                Else
                    Me.Close()
                End If
            Catch ex As Exception
                Try : Me.Close() : Catch : End Try
                Throw ex
            End Try
            Try
                ' A firstrun of False sends the user through the wizard; the flag is set True at
                ' once so any later read in this run takes the normal branch.
                If My.Settings.firstrun = False Then
                    My.Settings.firstrun = True
                    Try
                        upd = New UPDATER(True)
                    Catch
                    End Try
                    ' On this path the address-check timer is not started here; wizardEnd starts
                    ' it along with the updater.
                    wizard1.Show()
                Else
                    Try
                        upd = New UPDATER(False)
                        setIPAddressCheck()
                    Catch
                    End Try
                End If
            Catch
            End Try
            Try
                If Not iponstart = getIP.ToString Then
                    shortcutupdate.Show()
                End If
            Catch
            End Try
        Catch ex As Exception
            MsgBox("Error Validating Your License: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub MMS_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Undoes the 0.8 dimming applied when focus is lost.
        Me.Opacity = 100
    End Sub

    Private Sub MMS_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        Me.Opacity = 0.8
    End Sub

    ''' <summary>
    ''' While doneclosing is False, the window is minimized, the library is killed and the web
    ''' server is ended. closeapp becomes True whenever ws_end does not throw (its return value is
    ''' not kept), and the close then goes on with doneclosing set.
    ''' </summary>
    Private Sub MMS_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Becomes True only on the first pass, and only when ws_end did not throw.
        Dim closeapp As Boolean = False
        Try
            If doneclosing = True Then
                ' Final pass: broadcasting stops and the tray icon is hidden; e.Cancel stays
                ' False, so the form really closes.
                Try : broadcast.stopcast() : Catch : End Try
                Try : broadcastlistener.stoplisten() : Catch : End Try
                Try : Me.trayicon.Visible = False : Catch ex_1 As Exception : End Try
            Else
                ' First pass: the close is cancelled and the window minimized, which MMS_Resize
                ' turns into hiding it while shutdown runs.
                e.Cancel = True
                Me.WindowState = FormWindowState.Minimized
                Try : Dim killed As Boolean = HSPI.mlibrary.kill() : Catch : End Try
                Try : closeapp = ws.ws_end() : closeapp = True : Catch : End Try
            End If
        Catch ex As Exception
            MsgBox("Error Exiting The Maestro Web Server: " & ex.Message, MsgBoxStyle.Critical)
        End Try
        ' This same close then goes on with doneclosing set (a second Close from inside the
        ' handler would not raise FormClosing again).
        If closeapp = True Then
            doneclosing = True
            e.Cancel = False
            MMS_FormClosing(sender, e)
        End If
    End Sub

#End Region

#Region "Update Values"

    ''' <summary>
    ''' Commits staged edits: port and name come straight from the labels, while the player changes
    ''' only when temppl is set and differs from the stored one; e.g. temppl "" leaves the player
    ''' untouched. The web server restart makes a new port take effect.
    ''' </summary>
    Private Sub saveChanges()
        Try
            wstarted = False
            okbut.Visible = False : okbut.Enabled = False : cancelbut.Visible = False : cancelbut.Enabled = False
            My.Settings.ipaddy = sPort.Text
            My.Settings.servername = sName.Text
            If Not temppl = "" Then
                If Not temppl = My.Settings.player Then
                    My.Settings.player = temppl
                    HSPI.setPlayer(temppl)
                End If
            End If
            showServerAddress(Me.getIP.ToString, My.Settings.ipaddy)
            temppl = ""
            ws.ws_restart()
            wstarted = True
        Catch ex As Exception
            ' Settings written before the failure stay written; OK and Cancel are shown again so
            ' the user can retry or revert.
            MsgBox("Error Saving Changes and Restarting The Maestro Web Server: " & ex.Message, MsgBoxStyle.Critical)
            temppl = "" : wstarted = True
            okbut.Visible = True : okbut.Enabled = True : cancelbut.Visible = True : cancelbut.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Throws away staged edits by reloading the labels from settings and clearing temppl; nothing
    ''' is written to settings.
    ''' </summary>
    Private Sub cancelChanges()
        Try
            wstarted = False
            okbut.Visible = False : okbut.Enabled = False : cancelbut.Visible = False : cancelbut.Enabled = False
            sPort.Text = My.Settings.ipaddy
            sName.Text = My.Settings.servername
            If My.Settings.player = "itunes" Then
                sPlayer.Text = "iTunes"
            Else
                sPlayer.Text = "Windows Media Player"
            End If
            showServerAddress(Me.getIP.ToString, My.Settings.ipaddy)
            temppl = "" : wstarted = True
        Catch ex As Exception
            MsgBox("Error Canceling Changes: " & ex.Message, MsgBoxStyle.Critical)
            wstarted = True
            ' On failure the buttons are hidden anyway, so the labels may still show staged values
            ' with no OK to commit them.
            okbut.Visible = False : okbut.Enabled = False : cancelbut.Visible = False : cancelbut.Enabled = False
        End Try
    End Sub

#End Region

#Region "Tray Icon Context Menu"

    ''' <summary>
    ''' Also puts the window back in the taskbar.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        ' Restored before it is shown: shown minimized, MMS_Resize would hide it again.
        Me.WindowState = FormWindowState.Normal
        Me.Visible = True
        Me.Focus()
        Me.ShowInTaskbar = True
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        ' Starts the two-pass shutdown in MMS_FormClosing.
        Me.Close()
    End Sub

    Private Sub MMS_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Minimizing hides the window, leaving only the tray icon; the first closing pass relies
        ' on this.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Visible = False
        End If
    End Sub

#End Region

#Region "Change Values Buttons"

    ''' <summary>
    ''' Each change button only opens its own separate form.
    ''' </summary>
    Private Sub changebut1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles changebut1.Click
        serverName.Show()
    End Sub

    Private Sub changebut2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles changebut2.Click
        serverPort.Show()
    End Sub

    Private Sub changebut3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles changebut3.Click
        serverPlayer.Show()
    End Sub

    ''' <summary>
    ''' Stages the name in the label only; settings change when saveChanges runs.
    ''' </summary>
    Public Sub updateSName(ByVal nm As String)
        sName.Text = nm
        okbut.Visible = True : okbut.Enabled = True : cancelbut.Visible = True : cancelbut.Enabled = True
    End Sub

    ''' <summary>
    ''' The displayed URL shows the new port at once, while ipaddy keeps the old one until
    ''' saveChanges.
    ''' </summary>
    Public Sub updateSPort(ByVal prt As String)
        sPort.Text = prt
        showServerAddress(Me.getIP.ToString, prt)
        okbut.Visible = True : okbut.Enabled = True : cancelbut.Visible = True : cancelbut.Enabled = True
    End Sub

    ''' <summary>
    ''' Unlike the other update methods, this commits at once through saveChanges; showServerAddress
    ''' goes through getIP, which keeps the given address only if the host has it.
    ''' </summary>
    Public Sub updateSip(ByVal ip As String)
        setIP(ip)
        showServerAddress(Me.getIP.ToString, My.Settings.ipaddy)
        Me.saveChanges()
    End Sub

    ''' <summary>
    ''' The label shows the chosen player while temppl holds the value saveChanges will store.
    ''' </summary>
    Public Sub updateSPlayer(ByVal plyr As String)
        If plyr = "itunes" Then
            sPlayer.Text = "iTunes"
        Else
            sPlayer.Text = "Windows Media Player"
        End If
        temppl = plyr
        okbut.Visible = True : okbut.Enabled = True : cancelbut.Visible = True : cancelbut.Enabled = True
    End Sub

#End Region

#Region "First Run Wizard Buttons"

    ''' <summary>
    ''' Wizard steps each stage a value with the matching update method and then open the next
    ''' wizard form.
    ''' </summary>
    Public Sub wizardSave_Name(ByVal nm As String)
        Me.updateSName(nm)
        wizard2.Show()
    End Sub

    Public Sub wizardSave_Port(ByVal prt As String)
        Me.updateSPort(prt)
        wizard3.Show()
    End Sub

    Public Sub wizardSave_Player(ByVal plyr As String)
        Me.updateSPlayer(plyr)
        wizard4.Show()
    End Sub

    Public Sub wizardSave_Startup()
        ' The startup shortcut is written before the next wizard page opens.
        Me.createStartupShortcut()
        wizard7.Show()
    End Sub

    Public Sub wizardShowServerStart()
        wizard6.Show()
    End Sub

    Public Sub wizardShowLibraryLoad()
        wizard7.Show()
    End Sub

    ''' <summary>
    ''' saveChanges commits everything the wizard staged; with show True the tray gets the loading
    ''' icon and the library loads after 50000 ms, i.e. 50 seconds. The address check and the
    ''' updater start either way.
    ''' </summary>
    Public Sub wizardEnd(ByVal show As Boolean)
        ' Restored before it is shown, as from the tray menu.
        Me.WindowState = FormWindowState.Normal
        Me.Visible = True
        Me.saveChanges()
        If show = True Then
            Me.showLoadingWarning()
            rtimer = New System.Windows.Forms.Timer
            AddHandler rtimer.Tick, AddressOf _libraryLoadFirstTime
            rtimer.Interval = 50000
            rtimer.Start()
        End If
        Me.setIPAddressCheck()
        upd.start()
    End Sub

    Private Sub _libraryLoadFirstTime(ByVal myObject As Object, ByVal myEventArgs As EventArgs)
        ' Stopped and released first, so this handler runs only once.
        rtimer.Stop()
        rtimer.Dispose()
        rtimer = Nothing

        ' Set before the refresh so the refresh call can see it.
        HSPI.initial_reload = True

        HSPI.refreshLibraryWithoutWarning()

        ' Restores the normal tray icon once the refresh call returns.
        Me.stopLoadingWarning()
    End Sub

    Public Sub wizardSave_Shortcut1(ByVal typ As String)
        My.Settings.browsertype = typ
        ' The chosen port is saved before the shortcut is built, because the shortcut reads
        ' ipaddy. With more than one host address, wizard5 lets the user pick. Otherwise the
        ' single address is saved before the shortcut is built, because the shortcut reads getIP.
        My.Settings.ipaddy = sPort.Text
        If System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName).Length > 1 Then
            wizard5.Show()
        Else
            Dim ipadds As System.Net.IPAddress() = System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName)
            setIP(ipadds(0).ToString)
            If typ = "browser" Then
                CreateBrowserShortCut()
                wizard6.Show()
            Else
                CreateFullScreenShortCut()
                wizard4_2.Show()
            End If
            showServerAddress(Me.getIP.ToString, My.Settings.ipaddy)
        End If
    End Sub

    Public Sub wizardSave_Shortcut1_2()
        wizard6.Show()
    End Sub

    ''' <summary>
    ''' Called with the address picked on the wizard5 page; any browsertype other than "browser"
    ''' gets the full-screen shortcut.
    ''' </summary>
    Public Sub wizardSave_Shortcut2(ByVal ip As String)
        setIP(ip)
        Select Case My.Settings.browsertype
            Case "browser"
                CreateBrowserShortCut()
                wizard6.Show()
            Case Else
                CreateFullScreenShortCut()
                wizard4_2.Show()
        End Select
        showServerAddress(Me.getIP.ToString, My.Settings.ipaddy)
    End Sub

#End Region

#Region "IP Address"

    Private Sub okbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okbut.Click
        Me.saveChanges()
    End Sub

    Private Sub cancelbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelbut.Click
        Me.cancelChanges()
    End Sub

    Function getIP() As System.Net.IPAddress
        Dim ipadd As System.Net.IPAddress = System.Net.IPAddress.Parse("127.0.0.1")
        Try
            Dim ip As String = My.Settings.ipaddress : Dim s As String = ""
            Dim i As Integer = 0
            Dim found As Boolean = False
            Dim ipaddys As System.Net.IPAddress() = System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName)
            For i = 0 To ipaddys.Length - 1
                s = ipaddys(i).ToString
                If s = ip Then
                    found = True
                End If
            Next
            If found = True Then
                ipadd = System.Net.IPAddress.Parse(ip)
            Else
                For i = 0 To ipaddys.Length - 1
                    If ipaddys(i).ToString.Length <= 15 Then
                        ipadd = ipaddys(i)
                        Exit For
                    End If
                Next
            End If
            If System.Net.IPAddress.TryParse(ipadd.ToString, ipadd) Then
                setIP(ipadd.ToString)
            Else
                setIP("127.0.0.1")
                ipadd = System.Net.IPAddress.Parse("127.0.0.1")
            End If
        Catch ex As Exception
        End Try
        Return ipadd
    End Function

    ''' <summary>
    ''' Any error while writing the setting is ignored.
    ''' </summary>
    Public Sub setIP(ByVal ip As String)
        On Error Resume Next
        My.Settings.ipaddress = ip
    End Sub

    ''' <summary>
    ''' True only for an exact text match with one of the host's current addresses; a failed lookup
    ''' gives False.
    ''' </summary>
    Public Function isValidIP(ByVal ip As String) As Boolean
        Dim i As Integer = 0 : Dim valid As Boolean = False
        Try
            Dim ipaddys As System.Net.IPAddress() = System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName)
            For i = 0 To ipaddys.Length - 1
                If ip = ipaddys(i).ToString Then
                    valid = True
                End If
            Next
        Catch : End Try
        Return valid
    End Function

    ''' <summary>
    ''' Runs on each rtimer2 tick. When the stored address is gone from the host, getIP picks a new
    ''' one, the web server restarts on it and the shortcut-update form opens; the URL label is
    ''' refreshed on every tick.
    ''' </summary>
    Private Sub checkIPAddress(ByVal myObject As Object, ByVal myEventArgs As EventArgs)
        Try
            If Not checkingip = True Then
                checkingip = True
                Dim ip As String = My.Settings.ipaddress
                If isValidIP(ip) = False Then
                    Try
                        Dim p As System.Net.IPAddress = Me.getIP
                        setIP(p.ToString)
                    Catch
                        Try
                            getIP()
                        Catch
                        End Try
                    End Try
                    Try
                        ws.ws_restart()
                    Catch
                    End Try
                    Try
                        shortcutupdate.Show()
                    Catch
                    End Try
                End If
                checkingip = False
            End If
        Catch
            checkingip = False
        End Try
        Try
            showServerAddress(Me.getIP.ToString, My.Settings.ipaddy)
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Every call creates and starts a new 100000 ms (100-second) timer and replaces the rtimer2
    ''' reference; load and wizardEnd both call it.
    ''' </summary>
    Public Sub setIPAddressCheck()
        rtimer2 = New System.Windows.Forms.Timer
        AddHandler rtimer2.Tick, AddressOf checkIPAddress
        rtimer2.Interval = 100000
        rtimer2.Start()
    End Sub

    Public Sub showSecondShortcutUpdateScreen()
        shortcutupdate2.Show()
    End Sub

    Public Sub showServerAddress(ByVal ip As String, ByVal port As String)
        On Error Resume Next
        Dim url As String = "http://" & ip & ":" & port
        serverurltext.Text = url
    End Sub

    ''' <summary>
    ''' Both shortcut kinds use the same desktop file name, so whichever is written last replaces
    ''' the other; the target URL is built from getIP and the ipaddy port, with a trailing slash.
    ''' </summary>
    Private Sub CreateBrowserShortCut()
        Try
            Dim sSourcePath As String
            sSourcePath = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) ' Get desktop special path
            If System.IO.File.Exists(sSourcePath & "\MediaMaestro.lnk") Then
                'File exists - delete and recreate 
                System.IO.File.Delete(sSourcePath & "\MediaMaestro.lnk")
            End If
            Dim sh As New ShellLink.ShellShortcut(sSourcePath & "\MediaMaestro.lnk")
            sh.Path = "C:\Program Files\Internet Explorer\iexplore.exe"
            sh.Arguments = "http://" & Me.getIP.ToString & ":" & My.Settings.ipaddy & "/"
            sh.WindowStyle = ProcessWindowStyle.Normal
            sh.WorkingDirectory = sSourcePath
            sh.IconPath = HSPI.hs.getAppPath & "\Maestro Media Server.exe"
            sh.IconIndex = 0
            sh.Save()
        Catch ex As Exception
            MsgBox("ERROR SAVING SHORTCUT: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub CreateFullScreenShortCut()
        Try
            Dim sSourcePath As String
            sSourcePath = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) ' Get desktop special path
            If System.IO.File.Exists(sSourcePath & "\MediaMaestro.lnk") Then
                'File exists - delete and recreate 
                System.IO.File.Delete(sSourcePath & "\MediaMaestro.lnk")
            End If
            Dim sh As New ShellLink.ShellShortcut(sSourcePath & "\MediaMaestro.lnk")
            sh.Path = "C:\Program Files\Internet Explorer\iexplore.exe"
            ' Differs from the browser shortcut only in the -k argument placed before the URL.
            sh.Arguments = "-k http://" & Me.getIP.ToString & ":" & My.Settings.ipaddy & "/"
            sh.WindowStyle = ProcessWindowStyle.Normal
            sh.WorkingDirectory = sSourcePath
            sh.IconPath = HSPI.hs.getAppPath & "\Maestro Media Server.exe"
            sh.IconIndex = 0
            sh.Save()
        Catch ex As Exception
            MsgBox("ERROR SAVING SHORTCUT: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub scutbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scutbut.Click
        shortcutsave1.Show()
    End Sub

    ''' <summary>
    ''' With several host addresses the shortcut is built later, in updateIPAndSaveShortcut, once
    ''' the user has picked an address; a single-address full-screen choice also opens
    ''' fullscreenwarn.
    ''' </summary>
    Public Sub updateShortcutTypeAndSave(ByVal typ As String)
        My.Settings.browsertype = typ
        ' With several host addresses the user picks the one the shortcut opens.
        If System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName).Length > 1 Then
            shortcutsave2.Show()
        ElseIf typ = "browser" Then
            CreateBrowserShortCut()
        Else
            CreateFullScreenShortCut()
            fullscreenwarn.Show()
        End If
    End Sub

    ''' <summary>
    ''' Stores the picked address first, because the shortcut builders read it back through getIP.
    ''' </summary>
    Public Sub updateIPAndSaveShortcut(ByVal ip As String)
        Me.setIP(ip)
        Select Case My.Settings.browsertype
            Case "browser"
                CreateBrowserShortCut()
            Case Else
                CreateFullScreenShortCut()
        End Select
        showServerAddress(Me.getIP.ToString, My.Settings.ipaddy)
    End Sub

    ''' <summary>
    ''' The link in the user's Startup folder points at the server executable; startupbut_Click and
    ''' deleteStartupShortcut look for the same file name.
    ''' </summary>
    Public Sub createStartupShortcut()
        Try
            Dim sSourcePath As String
            sSourcePath = System.Environment.GetFolderPath(Environment.SpecialFolder.Startup) ' Get startup special path
            If System.IO.File.Exists(sSourcePath & "\Media Maestro LSX.lnk") Then
                'File exists - delete and recreate 
                System.IO.File.Delete(sSourcePath & "\Media Maestro LSX.lnk")
            End If
            Dim sh As New ShellLink.ShellShortcut(sSourcePath & "\Media Maestro LSX.lnk")
            sh.Path = HSPI.hs.getAppPath & "\Maestro Media Server.exe"
            sh.WindowStyle = ProcessWindowStyle.Normal
            sh.WorkingDirectory = sSourcePath
            sh.IconPath = HSPI.hs.getAppPath & "\Maestro Media Server.exe"
            sh.IconIndex = 0
            sh.Save()
        Catch ex As Exception
            MsgBox("ERROR SAVING SHORTCUT: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Sub deleteStartupShortcut()
        Try
            Dim sSourcePath As String
            sSourcePath = System.Environment.GetFolderPath(Environment.SpecialFolder.Startup) ' Get startup special path
            If System.IO.File.Exists(sSourcePath & "\Media Maestro LSX.lnk") Then
                System.IO.File.Delete(sSourcePath & "\Media Maestro LSX.lnk")
            End If
        Catch ex As Exception
            MsgBox("ERROR DELETING SHORTCUT: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

#End Region

#Region "Servers Button"
    Private Sub serversbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles serversbut.Click
        servers.Show()
    End Sub
#End Region

#Region "Startup Button"
    Private Sub startupbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles startupbut.Click
        ' Whether the startup link exists decides which of the two prompt forms opens.
        Dim sSourcePath = System.Environment.GetFolderPath(Environment.SpecialFolder.Startup)
        If System.IO.File.Exists(sSourcePath & "\Media Maestro LSX.lnk") Then
            serverstartask2.Show()
        Else
            serverstartask.Show()
        End If
    End Sub
#End Region

#Region "Mics Functions/Subs"
    ''' <summary>
    ''' Returns the executing assembly's version as text, or an empty string after logging a
    ''' failure.
    ''' </summary>
    Function getVersion() As String
        Dim s As String = ""
        Try
            Dim ver As Version

            ver = Reflection.Assembly.GetExecutingAssembly.GetName.Version
            s = ver.ToString
        Catch ex As Exception
            HSPI.hs.writelog("Maestro Error", "MMS (getVersion): " & ex.Message)
        End Try
        Return s
    End Function

    Public Sub showLoadingWarning()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MMS))
        Dim icon As String = "Maestro_Media_Server.loading.ico"
        ' The loading icon comes from an embedded resource looked up by its manifest name; a wrong
        ' name gives a null stream and the Icon constructor throws.
        trayicon.Icon = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(icon))
        trayicon.BalloonTipIcon = ToolTipIcon.Warning
        trayicon.BalloonTipText = "Maestro is loading your library, some clients may not respond"
        trayicon.BalloonTipTitle = "Warning"

    End Sub

    Public Sub stopLoadingWarning()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MMS))
        ' Puts back the icon the form's designer resources store under trayicon.Icon and clears
        ' the balloon fields set by showLoadingWarning.
        trayicon.Icon = CType(resources.GetObject("trayicon.Icon"), System.Drawing.Icon)
        trayicon.BalloonTipIcon = ToolTipIcon.None
        trayicon.BalloonTipText = ""
        trayicon.BalloonTipTitle = ""
    End Sub
#End Region

    Private Sub manualipbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles manualipbut.Click
        manualip.Show()
    End Sub

    Private Sub MMS_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter

    End Sub


End Class
