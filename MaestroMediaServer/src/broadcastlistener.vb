' Listens for UDP datagrams on port 69 and keeps a shared list of the servers they announce. Each
' received message that starts with "mmsserver" is passed to processMessage, which uses
' parseServer to cut out the server string and adds it to servers if it is new. startlisten
' creates the shared client and timer that stoplisten disposes, so it must run first.
Imports Maestro_Media_Server.Tiny.UDP
Imports System.Threading
Imports System.Text
Imports Maestro_Media_Server.globals
Public Class broadcastlistener
    'Listens and catches broadcasts on UDP port 69.
    Public Shared WithEvents client As TinyClient
    Public Shared rcallback As New TimerCallback(AddressOf weedout)
    Public Shared rtimer As Timer
    Public Shared servers As New List(Of String)
    Shared Sub startlisten()
        On Error Resume Next
        servers.Clear()
        client = New TinyClient()
        client.ClientPort = 69
        client.Encode = EncodingType.ASCII
        client.Protocol = Sockets.ProtocolType.Udp
        client.Start()
        ' Fires weedout every 300000 ms (five minutes).
        rtimer = New Timer(rcallback, New Object, 300000, 300000)
    End Sub

    Shared Sub weedout(ByVal state As Object)
        On Error Resume Next
        Return
    End Sub
    Shared Sub processMessage(ByVal msg As String)
        On Error Resume Next
        Dim pinged As String = ""
        Dim gotit As Boolean = False

        Dim serverstr As String = parseServer(msg)
        Dim ss() As String = Split(serverstr, ":")
        ' parseServer returns "" when the message has fewer than four colon-separated fields.
        If serverstr = "" Then Exit Sub
        'need to check if we already have this one, if not add it

        For Each s As String In servers
            pinged = s
            ' Matching ignores case, so the same address in different case is not added twice.
            If pinged.ToLower = serverstr.ToLower Then gotit = True
        Next

        If gotit = False Then
            servers.Add(serverstr)
            Dim hidden As Integer = 0

            ' The settings key uses only the first two fields. A stored 1 is kept, and anything
            ' else is written back as 0.
            If My.Settings.hservs.Item(ss(0) & ":" & ss(1)) = 1 Then hidden = 1
            My.Settings.hservs.Item(ss(0) & ":" & ss(1)) = hidden
        End If
    End Sub
    Shared Function parseServer(ByVal msg As String) As String
        On Error Resume Next
        Dim returnstr As String = ""
        'Get IP from IP:PORT combination message...
        If msg.Contains(":") = True Then
            Dim ss() As String = Split(msg, ":")
            If ss.Length > 3 Then
                returnstr = ss(1) & ":" & ss(2) & ":" & ss(3)
            End If
        End If
        Return returnstr
    End Function
    Shared Sub client_AfterReceive(ByVal sender As Object, ByVal e As System.EventArgs) Handles client.AfterReceive
        On Error Resume Next
        If Left(client.Message, 9).ToLower = "mmsserver" Then processMessage(client.Message)
    End Sub

    Shared Sub stoplisten()
        On Error Resume Next
        rtimer.Dispose()
        client.Stop()
    End Sub


End Class
