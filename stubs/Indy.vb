' Stand-in for Indy.Sockets (Indy's TCP client for .NET), which no registry serves: the members
' that the program calls, on System.Net.Sockets, with Indy's line conventions. WriteLn ends a line
' with CR LF; ReadLn(terminator, timeout, max) strips the terminator and a trailing CR and returns ""
' when the timeout passes; a failed connect or a lost connection raises EIdException.

Namespace Indy.Sockets.IndyException
    Public Class EIdException
        Inherits Exception
        Public Sub New(ByVal message As String, Optional ByVal inner As Exception = Nothing)
            MyBase.New(message, inner)
        End Sub
    End Class
End Namespace

Namespace Indy.Sockets.IndyTCPClient
    Public Class TCPClient
        Inherits ComponentModel.Component
        Public Host As String
        Public Port As Integer
        Private tcp As Global.System.Net.Sockets.TcpClient
        Private handler As IOHandlerSocket

        Public ReadOnly Property Socket() As IOHandlerSocket
            Get
                Return handler
            End Get
        End Property

        Public ReadOnly Property Connected() As Boolean
            Get
                Return tcp IsNot Nothing AndAlso tcp.Connected
            End Get
        End Property

        Public Sub Connect()
            Try
                tcp = New Global.System.Net.Sockets.TcpClient(Host, Port)
                handler = New IOHandlerSocket(tcp.GetStream())
            Catch ex As Global.System.Net.Sockets.SocketException
                Throw New IndyException.EIdException(ex.Message, ex)
            End Try
        End Sub

        Public Sub Disconnect()
            tcp.Close()
        End Sub
    End Class

    Public Class IOHandlerSocket
        Private ReadOnly stream As Global.System.Net.Sockets.NetworkStream
        Private ReadOnly decoder As Text.Decoder = Text.Encoding.UTF8.GetDecoder()
        Private received As String = ""

        Friend Sub New(ByVal stream As Global.System.Net.Sockets.NetworkStream)
            Me.stream = stream
        End Sub

        Public Sub WriteLn(ByVal line As String)
            Dim data() As Byte = Text.Encoding.UTF8.GetBytes(line & vbCrLf)
            Try
                stream.Write(data, 0, data.Length)
            Catch ex As IO.IOException
                Throw New IndyException.EIdException(ex.Message, ex)
            End Try
        End Sub

        ''' <summary>
        ''' maxLength is ignored, so a line of any length is returned, whereas Indy's ReadLn
        ''' enforces the maximum line length it is given.
        ''' </summary>
        Public Function ReadLn(ByVal terminator As String, ByVal timeout As Integer, ByVal maxLength As Integer) As String
            Dim deadline As Date = Now.AddMilliseconds(timeout)
            Dim buffer(4095) As Byte
            Do Until received.Contains(terminator)
                Dim left As Integer = CInt((deadline - Now).TotalMilliseconds)
                If timeout > 0 And left <= 0 Then Return ""
                stream.ReadTimeout = If(timeout > 0, left, Threading.Timeout.Infinite)
                Dim count As Integer
                Try
                    count = stream.Read(buffer, 0, buffer.Length)
                Catch ex As IO.IOException
                    Dim cause As Global.System.Net.Sockets.SocketException = TryCast(ex.InnerException, Global.System.Net.Sockets.SocketException)
                    ' The timeout passed: Mono reports it as WouldBlock, .NET as TimedOut.
                    If cause IsNot Nothing AndAlso (cause.SocketErrorCode = Global.System.Net.Sockets.SocketError.TimedOut Or cause.SocketErrorCode = Global.System.Net.Sockets.SocketError.WouldBlock) Then Return ""

                    Throw New IndyException.EIdException(ex.Message, ex)
                End Try
                If count = 0 Then Throw New IndyException.EIdException("Connection Closed Gracefully.")
                Dim chars(decoder.GetCharCount(buffer, 0, count) - 1) As Char
                decoder.GetChars(buffer, 0, count, chars, 0)
                received &= New String(chars)
            Loop
            Dim at As Integer = received.IndexOf(terminator)
            Dim line As String = received.Substring(0, at)
            received = received.Substring(at + terminator.Length)
            Return line.TrimEnd(ChrW(13))
        End Function
    End Class
End Namespace
