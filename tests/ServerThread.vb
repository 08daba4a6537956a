''' <summary>
''' Starts the program's web server the way MMS_Load does, behind the licence check
''' (novalidation False), on a thread of its own that runs the server's events as the UI thread
''' does, and asks it over HTTP on 127.0.0.1.
''' </summary>
Public Class ServerThread
    Public ws As maestro_webserver
    Public main As MMS
    Public port As Integer
    ' One thread for every test, running what is sent to it and pumping messages between
    ' (Mono's WindowsFormsSynchronizationContext can lose a second thread's calls).
    Private Shared ui As UiContext

    Private Declare Sub ExitNow Lib "libc" Alias "_exit" (ByVal code As Integer)

    Private Class UiContext
        Inherits SynchronizationContext
        Public ReadOnly Work As New BlockingCollection(Of Action)

        Public Overrides Sub Send(ByVal d As SendOrPostCallback, ByVal state As Object)
            Dim done As New ManualResetEvent(False)
            Dim failure As Exception = Nothing
            Work.Add(Sub()
                         Try
                             d(state)
                         Catch ex As Exception
                             failure = ex
                         End Try
                         done.Set()
                     End Sub)
            done.WaitOne()
            If failure IsNot Nothing Then Throw New TargetInvocationException(failure)
        End Sub

        Public Sub Run()
            Dim a As Action = Nothing
            ' Controls made here would put Mono's context in place of this one.
            WindowsFormsSynchronizationContext.AutoInstall = False
            Do Until Work.IsAddingCompleted
                SynchronizationContext.SetSynchronizationContext(Me)
                Try
                    If Work.TryTake(a, 20) Then a()
                    Application.DoEvents()
                Catch ex As Exception When Not TypeOf ex Is ThreadAbortException
                    ' A handler's failure is shown, and the thread goes on serving.
                    Console.WriteLine(ex)
                End Try
            Loop
        End Sub
    End Class

    Public Sub New(Optional ByVal licensed As Boolean = True)
        If ui Is Nothing Then
            ui = New UiContext()
            Dim t As New Thread(AddressOf ui.Run)
            t.SetApartmentState(ApartmentState.STA)
            t.IsBackground = True
            t.Start()
            ' The thread ends by itself before the runner exits, and the runner leaves with its
            ' exit code at once: Mono can fail aborting the threads the program left running.
            AddHandler AppDomain.CurrentDomain.ProcessExit, Sub()
                                                               ui.Work.CompleteAdding()
                                                               t.Join(2000)
                                                               Console.Out.Flush()
                                                               ExitNow(Environment.ExitCode)
                                                           End Sub
        End If
        port = FreePort()
        OnUi(Sub()
                 Maestro_Media_Server.My.MySettings.Default.ipaddress = "127.0.0.1"
                 Maestro_Media_Server.My.MySettings.Default.ipaddy = CStr(port)
                 main = Maestro_Media_Server.My.MyProject.Forms.MMS
                 main.novalidation = Not licensed
                 HSPI.mmslicense = If(licensed, New DeployLX.Licensing.v3.SecureLicense(), Nothing)
                 main.sPort.Text = CStr(port)
                 ws = New maestro_webserver
                 ws.ws_start()
             End Sub)
    End Sub

    ' Runs an action on the server's thread.
    Public Sub OnUi(ByVal a As Action)
        ui.Send(Sub(o) a(), Nothing)
    End Sub

    Public Sub [Stop]()
        OnUi(Sub() If ws.serv IsNot Nothing Then ws.serv.Stop())
    End Sub

    ''' <summary>Clicks a control or menu item (the dialogs' buttons are pictures) as a user would.</summary>
    Public Shared Sub Press(ByVal c As Object)
        c.GetType().GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(EventArgs)}, Nothing).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>The form of that name last opened with Show on the server's thread.</summary>
    Public Shared Function Opened(ByVal name As String) As Form
        Return Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Name = name AndAlso f.Visible)
    End Function

    ''' <summary>
    ''' The window as it is once MMS_Load has run and the licence was accepted: showing it does not
    ''' load it again (Mono keeps the Load handlers under Form.LoadEvent).
    ''' </summary>
    Public Shared Sub AlreadyLoaded(ByVal f As Form)
        Dim key As Object = GetType(Form).GetField("LoadEvent", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim events As System.ComponentModel.EventHandlerList = GetType(System.ComponentModel.Component).GetProperty("Events", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
        events.RemoveHandler(key, events(key))
    End Sub

    ''' <summary>Clicks the named control of the form last opened under that name.</summary>
    Public Shared Sub Press(ByVal form As String, ByVal control As String)
        Press(Opened(form).Controls.Find(control, True)(0))
    End Sub

    Public Shared Function FreePort() As Integer
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    ''' <summary>GET (or POST when a body is given); Nothing when nothing answers.</summary>
    Public Shared Function Ask(ByVal url As String, Optional ByVal body As String = Nothing, Optional ByVal cookies As CookieContainer = Nothing, Optional ByVal agent As String = Nothing, Optional ByRef status As Integer = 0) As String
        Dim r As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
        r.Timeout = 10000
        r.CookieContainer = If(cookies, New CookieContainer())
        If agent IsNot Nothing Then r.UserAgent = agent
        If body IsNot Nothing Then
            r.Method = "POST"
            r.ContentType = "application/x-www-form-urlencoded"
            Dim b() As Byte = System.Text.Encoding.UTF8.GetBytes(body)
            Using s As Stream = r.GetRequestStream()
                s.Write(b, 0, b.Length)
            End Using
        End If
        Try
            Using resp As HttpWebResponse = CType(r.GetResponse(), HttpWebResponse)
                status = CInt(resp.StatusCode)
                Using rd As New StreamReader(resp.GetResponseStream())
                    Return rd.ReadToEnd()
                End Using
            End Using
        Catch ex As WebException When ex.Response IsNot Nothing
            status = CInt(CType(ex.Response, HttpWebResponse).StatusCode)
            Using rd As New StreamReader(ex.Response.GetResponseStream())
                Return rd.ReadToEnd()
            End Using
        Catch ex As WebException
            Return Nothing
        End Try
    End Function
End Class
