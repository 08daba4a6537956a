Namespace Tiny.UDP

    ''' <summary>
    ''' Exception that is thrown
    ''' when a bad encoding type is used.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class BadEncodingException : Inherits Exception
        ''' <summary>
        ''' Default Constructor.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' Parameterless form supplies a fixed message so it can be thrown without text.
            MyBase.New("The encoding type selected is not valid.")
        End Sub

        ''' <summary>
        ''' Constructor that
        ''' accepts a message.
        ''' </summary>
        ''' <param name="Message">Exception message.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal Message As String)
            ' The given message is passed unchanged to Exception.
            MyBase.New(Message)
        End Sub
    End Class


    ''' <summary>
    ''' Exception that is thrown
    ''' when some other protocol
    ''' other than UDP is selected.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ProtocolNotSupportedException : Inherits Exception
        ''' <summary>
        ''' Default Constructor.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' Fixed message used only by the parameterless constructor.
            MyBase.New("The protocol selected is not supported.")
        End Sub

        ''' <summary>
        ''' Constructor that accepts
        ''' a message.
        ''' </summary>
        ''' <param name="Message">Exception message.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal Message As String)
            ' The given message is passed unchanged to Exception.
            MyBase.New(Message)
        End Sub
    End Class
End Namespace
