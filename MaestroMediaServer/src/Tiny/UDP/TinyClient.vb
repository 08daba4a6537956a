Namespace Tiny.UDP

    ''' <summary>
    ''' The text encodings a received datagram can be read with.
    ''' </summary>
    Public Enum EncodingType
        ASCII
    End Enum

    ''' <summary>
    ''' Receives UDP datagrams on ClientPort; each one is decoded as ASCII text into Message and
    ''' AfterReceive is raised on the receiving thread.
    ''' </summary>
    Public Class TinyClient
        ''' <summary>
        ''' Raised on the listener thread, not the thread that called Start, once per datagram after
        ''' Message is updated.
        ''' </summary>
        Public Event AfterReceive(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>
        ''' Read only by Start, so a change takes effect on the next Start; 0 lets the system pick a
        ''' free port.
        ''' </summary>
        Private _port As Integer = 0
        Private _encode As EncodingType = EncodingType.ASCII
        Private _protocol As Sockets.ProtocolType = Sockets.ProtocolType.Udp
        Private _message As String = ""
        Private udp As Sockets.UdpClient
        Private th As Threading.Thread

        Public Property ClientPort() As Integer
            Get
                Return _port
            End Get
            Set(ByVal value As Integer)
                _port = value
            End Set
        End Property

        Public Property Encode() As EncodingType
            Get
                Return _encode
            End Get
            Set(ByVal value As EncodingType)
                ' Enum.IsDefined rejects any integer cast to EncodingType that has no named
                ' member.
                If Not [Enum].IsDefined(GetType(EncodingType), value) Then Throw New BadEncodingException()
                _encode = value
            End Set
        End Property

        Public Property Protocol() As Sockets.ProtocolType
            Get
                Return _protocol
            End Get
            Set(ByVal value As Sockets.ProtocolType)
                ' Only Udp passes; every other protocol value throws before the field changes.
                If value <> Sockets.ProtocolType.Udp Then Throw New ProtocolNotSupportedException()
                _protocol = value
            End Set
        End Property

        ''' <summary>
        ''' The last datagram received, as text.
        ''' </summary>
        Public ReadOnly Property Message() As String
            Get
                Return _message
            End Get
        End Property

        Public Sub Start()
            ' Closing any earlier socket ends its listener thread, so only one listener runs after
            ' each Start.
            [Stop]()
            udp = New Sockets.UdpClient(_port)
            ' The thread holds its own reference, so Stop setting udp to Nothing does not leave
            ' the loop with a null client; Close makes its Receive throw instead.
            Dim u As Sockets.UdpClient = udp
            th = New Threading.Thread(Sub() Listen(u))
            th.IsBackground = True
            th.Start()
        End Sub

        Public Sub [Stop]()
            If udp IsNot Nothing Then udp.Close()
            udp = Nothing
        End Sub

        Private Sub Listen(ByVal u As Sockets.UdpClient)
            Dim from As New System.Net.IPEndPoint(System.Net.IPAddress.Any, 0)
            Do
                Dim data As Byte()
                Try
                    ' Blocks until a datagram arrives; from is overwritten with the sender's
                    ' address.
                    data = u.Receive(from)
                Catch
                    ' Any receive error, including the one caused by Close, ends the thread.
                    Exit Do
                End Try
                ' Written on this thread, so a reader on another thread sees whichever datagram
                ' arrived last.
                _message = System.Text.Encoding.ASCII.GetString(data)
                RaiseEvent AfterReceive(Me, EventArgs.Empty)
            Loop
        End Sub
    End Class
End Namespace
