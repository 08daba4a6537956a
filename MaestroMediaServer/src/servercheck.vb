Imports System.IO
Imports System.Net
Imports System.Threading

''' <summary>
''' Each call overwrites _ip, _port, gs, rtimer and server, so one instance tracks only its latest
''' lookup.
''' </summary>
Public Class servercheck
    'Purpose of this class is to gather the server name of servers
Public gs As System.Threading.Thread
Public _ip As String = ""
Public _port As String = ""
Public rcallback As New TimerCallback(AddressOf timeoutTest)
Public rcallback2 As New TimerCallback(AddressOf timeoutTest2)
Public rtimer As System.Threading.Timer
Dim server As Object
''' <summary>
''' srv is late bound and must provide setName(String); empty ip or port reports "No Server Found"
''' at once.
''' </summary>
Public Sub getServerName(ByVal ip As String, ByVal port As String, ByRef srv As Object)

    'this sub will visit the server and find the "name" of the server
    'then it will update the server object with the calling object



    Try
        server = srv
        If ip <> "" And port <> "" Then

            Dim myline As String = ""
            _ip = ip
            _port = port
            gs = New System.Threading.Thread(AddressOf _getServerName)
            ' After 10000 ms timeoutTest reports "No Server Found" and aborts the worker if it is
            ' still running. The timer is there before the worker starts, so the worker can stop it.
            rtimer = New Timer(rcallback, New Object, 10000, 10000)
            gs.Start()
        Else
            server.setName("No Server Found")
        End If
    Catch
        server.setName("No Server Found")
        rtimer.Dispose()
        gs.Abort()
        Err.Clear()

    End Try
End Sub
''' <summary>
''' Same as getServerName, but reports through addName(ip, port, name), where a single space means
''' no name.
''' </summary>
Public Sub getServerNameInBackground(ByVal ip As String, ByVal port As String, ByRef srv As Object)

    'this sub will visit the server and find the "name" of the server
    'then it will update the server object with the calling object

    Try
        server = srv
        If ip <> "" And port <> "" Then

            Dim myline As String = ""
            _ip = ip
            _port = port
            gs = New System.Threading.Thread(AddressOf _getServerNameInBackGround)
            rtimer = New Timer(rcallback2, New Object, 10000, 10000)
            gs.Start()
        Else
            server.addName(ip, port, " ")
        End If
    Catch
        server.addName(ip, port, " ")
        rtimer.Dispose()
        gs.Abort()
        Err.Clear()

    End Try
End Sub

    Sub _getServerName()
        Dim ip, port As String
        ' Read once into locals so the request uses the values set for this call.
        ip = _ip
        port = _port
        Dim response As String = ""
        Try
            Dim url As New Uri("http://" & ip & ":" & port & "/poll?command=getservername")
            Dim wr As HttpWebRequest = WebRequest.Create(url)
            ' 5000 ms is under the 10000 ms timer, so a request that times out is normally
            ' reported here first.
            wr.Timeout = 5000
            Dim ws As HttpWebResponse = wr.GetResponse()
            Dim sr As New StreamReader(ws.GetResponseStream())
            response = sr.ReadToEnd()
            sr.Close()
            ws.Close()
            wr.Abort()
        Catch ex As Exception
            Err.Clear()
        End Try

        Try
            'here we finally set the Name and we can stop the timer
            If response = "" Then
                server.setName("No Server Found")
            Else
                server.setName(response)
            End If
        Catch ex As Exception
            Err.Clear()
        End Try

        'here we finally kill the thread and timer
        Try
            rtimer.Dispose()
        Catch ex As Exception
            Err.Clear()
        End Try

        Try
            ' Aborting its own thread ends it here; nothing after this runs.
            gs.Abort()
        Catch ex As Exception
            Err.Clear()
        End Try


    End Sub

    Sub _getServerNameInBackGround()
        Dim ip, port As String
        ip = _ip
        port = _port
        Dim response As String = ""
        Try
            Dim url As New Uri("http://" & ip & ":" & port & "/poll?command=getservername")
            Dim wr As HttpWebRequest = WebRequest.Create(url)
            wr.Timeout = 5000
            Dim ws As HttpWebResponse = wr.GetResponse()
            Dim sr As New StreamReader(ws.GetResponseStream())
            response = sr.ReadToEnd()
            sr.Close()
            ws.Close()
            wr.Abort()
            If response = "" Then
                ' An empty reply becomes a space, the same value the timeout path sends; a failed
                ' request still passes "".
                response = " "
            End If
        Catch ex As Exception
            Err.Clear()
        End Try

        Try
            'here we finally set the Name and we can stop the timer
            server.addName(ip, port, response)
        Catch ex As Exception
            Err.Clear()
        End Try

        'here we finally kill the thread and timer
        Try
            rtimer.Dispose()
        Catch ex As Exception
            Err.Clear()
        End Try

        Try
            gs.Abort()
        Catch ex As Exception
            Err.Clear()
        End Try


    End Sub


    Private Sub timeoutTest(ByVal state As Object)
        On Error Resume Next
        ' Runs on a timer thread, reporting failure before the worker is aborted.
        server.setName("No Server Found")
        gs.Abort()
        Err.Clear()
        rtimer.Dispose()
    End Sub
    Private Sub timeoutTest2(ByVal state As Object)
        On Error Resume Next
        server.addName(_ip, _port, " ")
        gs.Abort()
        Err.Clear()
        rtimer.Dispose()
    End Sub

End Class
