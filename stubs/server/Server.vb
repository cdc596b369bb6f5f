' Stand-in for the producer's server ("SER Server") and for the engines' sign-up web sites, which
' cannot be had here: one small program that answers the protocol that MainFrm speaks (sign-in,
' updates, error reports) from its data files users.txt and updates.txt, serves the sign-up pages
' in site/ over HTTP, and prints every request and every report that it receives.
' Start: StubServer.exe <protocol port> <web port>; both listen on 127.0.0.1.
Public Module Server
    Private ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory

    Sub Main(ByVal args() As String)
        Start(CInt(args(0)), CInt(args(1)))
        Console.WriteLine("Stub server on 127.0.0.1, ports " & args(0) & " and " & args(1))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Starts listening; every connection and page request is served on a thread of its own.</summary>
    Public Sub Start(ByVal port As Integer, ByVal webPort As Integer)
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, port)
        Dim web As New Net.HttpListener
        listener.Start()
        web.Prefixes.Add("http://127.0.0.1:" & webPort & "/")
        web.Start()
        Background(Sub()
                       Do
                           Dim client As Net.Sockets.TcpClient = listener.AcceptTcpClient()
                           Background(Sub() Serve(client))
                       Loop
                   End Sub)
        Background(Sub()
                       Do
                           Dim context As Net.HttpListenerContext = web.GetContext()
                           Background(Sub() ServePage(context))
                       Loop
                   End Sub)
    End Sub

    Private Sub Background(ByVal work As Threading.ThreadStart)
        Dim thread As New Threading.Thread(work)
        thread.IsBackground = True
        thread.Start()
    End Sub

    ''' <summary>Answers one client's commands, a line each, until it sends "16_|" or goes.</summary>
    Private Sub Serve(ByVal client As Net.Sockets.TcpClient)
        Using client
            Dim reader As New IO.StreamReader(client.GetStream())
            Dim writer As New IO.StreamWriter(client.GetStream()) With {.AutoFlush = True}
            Dim line As String = reader.ReadLine()
            Do Until line Is Nothing
                Console.WriteLine("request: " & line)
                Dim body As String = line.Substring(line.IndexOf("_") + 1).TrimEnd("|"c)
                Select Case line.Substring(0, line.IndexOf("_") + 1)
                    Case "7_"
                        writer.WriteLine(If(SignIn(body.Split(" "c)), "12_ACK|", "13_!ACK|"))
                    Case "13_"
                        SendUpdates(body, reader, writer)
                    Case "15_"
                        Console.WriteLine("report: " & body)
                    Case "16_"
                        Exit Do
                End Select
                line = reader.ReadLine()
            Loop
        End Using
    End Sub

    ''' <summary>True when users.txt holds the user with a password whose MD5 (lowercase hex) was sent.</summary>
    Private Function SignIn(ByVal account() As String) As Boolean
        For Each user As String In IO.File.ReadAllLines(IO.Path.Combine(Folder, "users.txt"))
            Dim fields() As String = user.Split(ControlChars.Tab)
            Dim hash() As Byte = MD5.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(fields(1)))
            If fields(0) = account(0) And String.Concat(hash.Select(Function(b) b.ToString("x2"))) = account(1) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Sends the updates dated after the client's last one: "16_Updates|", the newest date, then,
    ''' once the client answers "12_|", the statements in the file's order and "14_Finish|".
    ''' </summary>
    Private Sub SendUpdates(ByVal last As String, ByVal reader As IO.StreamReader, ByVal writer As IO.StreamWriter)
        Dim newer = IO.File.ReadAllLines(IO.Path.Combine(Folder, "updates.txt")).Where(Function(u) u <> "").
            Select(Function(u) u.Split(New Char() {ControlChars.Tab}, 2)).Where(Function(u) String.CompareOrdinal(u(0), last) > 0).ToList()
        If newer.Count = 0 Then
            writer.WriteLine("17_NoUpdates|")
            Return
        End If
        writer.WriteLine("16_Updates|")
        writer.WriteLine(newer.Max(Function(u) u(0)))
        Dim answer As String = reader.ReadLine()
        Console.WriteLine("request: " & answer)
        If answer <> "12_|" Then Return
        For Each update As String() In newer
            writer.WriteLine(update(1))
        Next
        writer.WriteLine("14_Finish|")
    End Sub

    ''' <summary>Serves a file of site/ and prints the request with the fields that it carries.</summary>
    Private Sub ServePage(ByVal context As Net.HttpListenerContext)
        Dim request As Net.HttpListenerRequest = context.Request
        Dim fields As String = request.Url.Query.TrimStart("?"c)
        If request.HasEntityBody Then fields = New IO.StreamReader(request.InputStream).ReadToEnd()
        Console.WriteLine("page: " & request.HttpMethod & " " & request.Url.AbsolutePath & " " & Uri.UnescapeDataString(fields.Replace("+", " ")))
        Dim file As String = IO.Path.Combine(Folder, "site", IO.Path.GetFileName(request.Url.AbsolutePath))
        Using response As Net.HttpListenerResponse = context.Response
            If IO.File.Exists(file) Then
                Dim page() As Byte = IO.File.ReadAllBytes(file)
                response.ContentType = "text/html"
                response.OutputStream.Write(page, 0, page.Length)
            Else
                response.StatusCode = 404
            End If
        End Using
    End Sub
End Module
