' Announces this server over UDP at a fixed interval while the bcast setting is True. turnon and
' turnoff write that setting and then start or stop a Windows Forms timer kept in the shared field
' th. startcast stops any existing timer before making a new one, and each tick calls brdcast.
' brdcast builds an ASCII text message from the chosen IP address and the ipaddy and servername
' settings, then sends it to port 69 at that address. Exceptions are caught and cleared at every
' level.
Imports System.Windows.Forms
Imports System.Net.Sockets
Imports System.Threading
Imports System.Net

Public Class broadcast

    Public Shared th As System.Windows.Forms.Timer


    Public Shared Sub startcast()

        On Error Resume Next
        ' Nothing starts while bcast is False; turnoff clears the setting and then stops the
        ' timer.
        If My.Settings.bcast = False Then Exit Sub
        stopcast()
        ' Announces this server every five seconds.
        th = New System.Windows.Forms.Timer()
        th.Interval = 5000
        ' A Windows Forms timer raises Tick on the thread that created it, through that thread's
        ' message loop.
        AddHandler th.Tick, AddressOf brdcast
        th.Start()
    End Sub

    Public Shared Sub brdcast(ByVal myObject As Object, ByVal myEventArgs As System.EventArgs)

        Try

            Dim data As String
            ' getIP writes the address it chooses into ipaddress; the saved one is put back, so
            ' that the address check (checkIPAddress) still sees a change.
            Dim saved As String = My.Settings.ipaddress
            Dim ip As IPAddress = MMS.getIP()
            MMS.setIP(saved)
            ' For address A, ipaddy B and servername C, the text is MMSSERVER:A:B:C:MMSSERVER.
            data = "MMSSERVER:" + ip.ToString() + ":" + My.Settings.ipaddy + ":" + My.Settings.servername + ":MMSSERVER"
            Dim len As Integer = 0

            ' ASCII encoding replaces any non-ASCII character in the settings with a question
            ' mark.
            Dim send As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(data)

            Dim s As UdpClient
            Try
                s = New UdpClient

                ' Sent to the port broadcastlistener listens on.
                s.Connect(New IPEndPoint(ip, 69))
                len = s.Send(send, send.Length)


            Catch ex As Exception
                Err.Clear()
            Finally
                Try
                    ' s is still Nothing if the UdpClient constructor threw, so Close is called
                    ' only when s was created.
                    If Not s Is Nothing Then
                        s.Close()
                    End If
                Catch ex As Exception
                    Err.Clear()
                End Try
            End Try

        Catch ex As Exception
            Err.Clear()
        End Try
    End Sub


    Public Shared Sub stopcast()

        ' The first call finds th still Nothing; Resume Next skips past the failing Stop and
        ' Dispose and then clears th.
        On Error Resume Next
        th.Stop()
        th.Dispose()
        th = Nothing

    End Sub

    Public Shared Sub turnoff()


        My.Settings.bcast = False
        stopcast()


    End Sub

    Public Shared Sub turnon()

        My.Settings.bcast = True


        startcast()

    End Sub

    Public Shared ReadOnly Property ison() As Boolean

        Get

            Return My.Settings.bcast

        End Get

    End Property

End Class
