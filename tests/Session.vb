''' <summary>
''' The program as a user starts it, for one test: fresh user.cfg and engine database beside the
''' program, the stub server up, MainFrm shown. Message boxes and dialogs that the code raises are
''' answered with what the test queued in Answers, and kept in Seen.
''' </summary>
Public Class Session
    Implements IDisposable
    Private Shared ReadOnly Log As New StringWriter
    Private Shared ReadOnly ServerUp As New Lazy(Of Boolean)(Function() StartServer())
    ''' <summary>
    ''' The program's folder: Application.StartupPath, where it opens its files. Under dotnet test
    ''' that is the test host's folder, so each session lays the files there from the build.
    ''' </summary>
    Public Shared ReadOnly Folder As String = Application.StartupPath
    Private Shared ReadOnly Built As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Answers As New Collections.Generic.Queue(Of Action(Of Form))
    Public ReadOnly Seen As New Collections.Generic.List(Of String)
    Public Form As SER.MainFrm
    Private ReadOnly answerer As New Timer With {.Interval = 50}

    Private Shared Function StartServer() As Boolean
        Console.SetOut(TextWriter.Synchronized(Log))
        Server.Start(7001, 7080)
        Return True
    End Function

    ''' <summary>Lays out the files; the account, when given, is stored in user.cfg.</summary>
    Public Sub New(Optional ByVal user As String = Nothing, Optional ByVal password As String = Nothing, Optional ByVal timeout As String = "3000")
        Dim started As Boolean = ServerUp.Value
        File.Copy(Path.Combine(Built, "user.cfg"), Path.Combine(Folder, "user.cfg"), True)
        Directory.CreateDirectory(Path.Combine(Folder, "images"))
        For Each image As String In Directory.GetFiles(Path.Combine(Built, "images"))
            File.Copy(image, Path.Combine(Folder, "images", Path.GetFileName(image)), True)
        Next
        File.Delete(Path.Combine(Folder, "Motoare.mdb"))
        Sql(File.ReadAllText(Path.Combine(Built, "Motoare.sql")))
        If user IsNot Nothing Then
            Cfgedit.Write(Path.Combine(Folder, "user.cfg"), "/connection user", user)
            Cfgedit.Write(Path.Combine(Folder, "user.cfg"), "/connection pass", password)
        End If
        Cfgedit.Write(Path.Combine(Folder, "user.cfg"), "/timeout", timeout)
        AddHandler answerer.Tick, AddressOf Answer
        AddHandler Application.ThreadException, AddressOf Unhandled
        answerer.Start()
    End Sub

    ''' <summary>Starts the program and waits until its first panel is up.</summary>
    Public Function Start() As SER.MainFrm
        Form = New SER.MainFrm
        Form.Show()
        Application.DoEvents()
        Return Form
    End Function

    Public Shared Sub Sql(ByVal text As String)
        Using connection As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(Folder, "Motoare.mdb"))
            connection.Open()
            Using command As New Mono.Data.Sqlite.SqliteCommand(text, connection)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Shared Function Query(ByVal text As String) As String
        Using connection As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(Folder, "Motoare.mdb"))
            connection.Open()
            Using command As New Mono.Data.Sqlite.SqliteCommand(text, connection)
                Return Convert.ToString(command.ExecuteScalar())
            End Using
        End Using
    End Function

    Public Shared Function ServerLog() As String
        Return Log.ToString()
    End Function

    Public Shared Function Setting(ByVal section As String) As String
        Dim value As String = Nothing
        Cfgedit.Read(Path.Combine(Folder, "user.cfg"), section, value)
        Return value
    End Function

    ''' <summary>Clicks as a user does: only a button that is shown and enabled.</summary>
    Public Sub Click(ByVal button As Button)
        Assert.True(button.Visible And button.Enabled, button.Text & " cannot be clicked")
        button.PerformClick()
        Application.DoEvents()
    End Sub

    Public Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim deadline As Date = Now.AddSeconds(20)
        Do Until condition() Or Now > deadline
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Assert.True(condition(), "timed out")
    End Sub

    ''' <summary>A message box's caption and text, or a dialog's caption.</summary>
    Private Shared Function Describe(ByVal dialog As Form) As String
        Dim text As Reflection.FieldInfo = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If text Is Nothing Then Return dialog.Text
        Return dialog.Text & ": " & CStr(text.GetValue(dialog))
    End Function

    ''' <summary>An exception that no code of the program caught is kept in Seen too.</summary>
    Private Sub Unhandled(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        Seen.Add("Unhandled: " & e.Exception.ToString())
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each open As Form In Application.OpenForms
            If open IsNot Form And open.Visible And open.Tag Is Nothing Then
                open.Tag = "answered"
                Seen.Add(Describe(open))
                If Answers.Count > 0 Then Answers.Dequeue()(open) Else open.DialogResult = DialogResult.OK
                Exit For
            End If
        Next
    End Sub

    ''' <summary>Raises a control's event as the mouse does, e.g. "OnMouseEnter".</summary>
    Public Shared Sub Raise(ByVal target As Control, ByVal handler As String)
        target.GetType().GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {EventArgs.Empty})
    End Sub

    ''' <summary>Types the values into a profile dialog's boxes, in order, and presses OK.</summary>
    Public Shared Sub Fill(ByVal dialog As Form, ByVal ParamArray values() As String)
        Dim boxes As List(Of TextBox) = dialog.Controls.OfType(Of TextBox)().ToList()
        For i As Integer = 0 To values.Length - 1
            boxes(i).Text = values(i)
        Next
        dialog.AcceptButton.PerformClick()
    End Sub

    ''' <summary>Closes the program and starts it again on the same files.</summary>
    Public Function Restart() As SER.MainFrm
        Form.TcpClient1.Disconnect()
        Form.Dispose()
        Return Start()
    End Function

    Public Shared Sub Reply(ByVal dialog As Form, ByVal result As DialogResult)
        dialog.DialogResult = result
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        answerer.Stop()
        RemoveHandler Application.ThreadException, AddressOf Unhandled
        If Form IsNot Nothing Then
            If Form.TcpClient1.Connected Then Form.TcpClient1.Disconnect()
            Form.Dispose()
        End If
        Application.DoEvents()
    End Sub
End Class
