<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Start, sign-in, the main menu, the connection settings and exit ([Build]).</summary>
Public Class StartTests
    ''' <summary>
    ''' A stored account signs in during Start without any message box, so app.Seen stays empty and
    ''' the main menu and help panels show with the success status.
    ''' </summary>
    <Fact>
    Public Sub StoredAccountOpensTheMainMenu()
        Using app As New Session("demo", "demo123")
            Dim form As SER.MainFrm = app.Start()
            Assert.True(form.HelpPnl.Visible And form.choicePnl.Visible)
            Assert.Equal("Authentification successfull.", form.AutSt.Text)
            Assert.Empty(app.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub FirstRunPanelKeepsAWrongPasswordAndSavesTheRightOne()
        ' A Session with no account makes Start fail sign-in. The first message is an
        ' authentication error, and the first-run panel cfgpan opens instead of the menu.
        Using app As New Session()
            Dim form As SER.MainFrm = app.Start()
            Assert.Equal({"Error: Authentification error."}, app.Seen)
            Assert.True(form.cfgpan.Visible)
            Assert.False(form.GroupBox2.Visible)
            app.Click(form.Button22)
            Assert.True(form.GroupBox2.Visible)
            Assert.Equal("127.0.0.1", form.TextBox5.Text)
            Assert.Equal("7001", form.TextBox4.Text)
            app.Click(form.Button22)
            Assert.False(form.GroupBox2.Visible)
            form.TextBox2.Text = "demo"
            form.TextBox3.Text = "wrong"
            ' A wrong password adds a second entry to app.Seen and leaves cfgpan open. The correct
            ' one then adds nothing, so the count stays at 2.
            app.Click(form.Button25)
            Assert.Equal("Error: Authentification error.", app.Seen(1))
            Assert.True(form.cfgpan.Visible)
            form.TextBox3.Text = "demo123"
            app.Click(form.Button25)
            Assert.Equal(2, app.Seen.Count)
            Assert.True(form.HelpPnl.Visible And form.choicePnl.Visible And Not form.cfgpan.Visible)
            ' After a successful sign-in, the account and both server fields are saved as settings
            ' and read back here.
            Assert.Equal("demo", Session.Setting("/connection user"))
            Assert.Equal("demo123", Session.Setting("/connection pass"))
            Assert.Equal("127.0.0.1", Session.Setting("/serverip"))
            Assert.Equal("7001", Session.Setting("/serverport"))
        End Using
    End Sub

    <Fact>
    Public Sub ServerDownShowsTheFirstRunPanel()
        Using app As New Session("demo", "demo123")
            ' The port is rewritten before Start. That way sign-in tries port 7009 and fails with
            ' "Connection failed." instead of succeeding.
            Cfgedit.Write(Path.Combine(Session.Folder, "user.cfg"), "/serverport", "7009")
            Dim form As SER.MainFrm = app.Start()
            Assert.Equal({"Error: Authentification error."}, app.Seen)
            Assert.Equal("Connection failed.", form.AutSt.Text)
            Assert.True(form.cfgpan.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectionSettingsTestAndSaveTheAccount()
        Using app As New Session("demo", "demo123")
            Dim form As SER.MainFrm = app.Start()
            app.Click(form.Button3)
            Assert.True(form.configPnl.Visible And form.cfgHelpPnl.Visible And Not form.choicePnl.Visible)
            app.Click(form.consetbut)
            Assert.True(form.conpan.Visible)
            Assert.Equal("demo", form.usertext.Text)
            ' An empty user name makes okcbut show the attention message as the first entry. The
            ' test then reopens conpan and restores the name before testing passwords.
            form.usertext.Text = ""
            app.Click(form.okcbut)
            Assert.Equal("Attention!: Please input the user name and the password!", app.Seen(0))
            app.Click(form.consetbut)
            form.usertext.Text = "demo"

            form.passtext.Text = "wrong"
            app.Click(form.testbut)
            Assert.Equal("Authentification failed!: The user name and password are invalid!", app.Seen(1))
            form.passtext.Text = "demo123"
            app.Click(form.testbut)
            Assert.Equal("Success!: Authentification successfull!", app.Seen(2))
            ' The stored password is overwritten with "old" before OK. The check below can then
            ' only pass if okcbut writes the dialog's password, demo123, back into user.cfg.
            Cfgedit.Write(Path.Combine(Session.Folder, "user.cfg"), "/connection pass", "old")
            app.Click(form.okcbut)
            ' Saving a tested account adds no fourth message and returns to the help panel.
            Assert.Equal(3, app.Seen.Count)
            Assert.True(form.HelpPnl.Visible And Not form.conpan.Visible)
            Assert.Equal("demo123", Session.Setting("/connection pass"))
        End Using
    End Sub

    <Fact>
    Public Sub ConfigurationBackAndStatusBarHints()
        Using app As New Session("demo", "demo123")
            Dim form As SER.MainFrm = app.Start()
            ' The image is kept to compare by reference. Button3 must swap it, and Button21 must
            ' restore the very same instance, not a copy.
            Dim main As Image = form.BackgroundImage
            app.Click(form.Button3)
            Assert.NotSame(main, form.BackgroundImage)
            app.Click(form.Button21)
            Assert.Same(main, form.BackgroundImage)
            Assert.True(form.choicePnl.Visible And form.HelpPnl.Visible And Not form.configPnl.Visible)
            ' Label11 gets a known text first. Each mouse-leave can then be checked against the
            ' text that was there before the hover.
            form.Label11.Text = "ready"
            For Each hint As KeyValuePair(Of Button, String) In New Dictionary(Of Button, String) From {
                    {form.Button1, "Exit the application..."}, {form.Button6, "Exit the application..."},
                    {form.Button7, "Proceed to next engine when finish..."}, {form.Button12, "Proceed to next engine when finish..."},
                    {form.Button11, "Proceed to MainForm..."}, {form.Button13, "Return to mainform..."}}
                ' The mouse events are raised by their method names. Each button must show its
                ' hint on enter and give the label back on leave.
                Session.Raise(hint.Key, "OnMouseEnter")
                Assert.Equal(hint.Value, form.Label11.Text)
                Session.Raise(hint.Key, "OnMouseLeave")
                Assert.Equal("ready", form.Label11.Text)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ExitAsksAndSaysGoodbyeToTheServer()
        Using app As New Session("demo", "demo123")
            Dim form As SER.MainFrm = app.Start()
            ' Each queued answer replies to the next message box. The first click is answered No,
            ' so the form stays visible and only the confirmation is recorded.
            app.Answers.Enqueue(Sub(box) Session.Reply(box, DialogResult.No))
            app.Click(form.Button1)
            Assert.Equal("Confirm exit: Are you sure you want to exit?", app.Seen(0))
            Assert.True(form.Visible)
            app.Answers.Enqueue(Sub(box) Session.Reply(box, DialogResult.Yes))
            app.Click(form.Button1)
            Assert.False(form.Visible)
            Assert.Equal(2, app.Seen.Count)

            ' After Yes, the form hides and the TCP client is disconnected. The test then waits
            ' until the server log holds the goodbye request.
            Assert.False(form.TcpClient1.Connected)
            app.WaitFor(Function() Session.ServerLog().Contains("request: 16_|"))
        End Using
    End Sub

    <Fact>
    Public Sub CaughtErrorIsReportedToTheServer()
        Using app As New Session("demo", "demo123")
            Dim form As SER.MainFrm = app.Start()
            ' Button3 opens configuration, and Button18 followed by okprbut leads to a caught
            ' IndexOutOfRangeException. The queued Yes answers the error box, whose text is
            ' "Error".
            app.Click(form.Button3)
            app.Click(form.Button18)
            app.Answers.Enqueue(Sub(report) Session.Reply(report, DialogResult.Yes))
            app.Click(form.okprbut)
            Assert.Equal("Error", app.Seen(0))
            ' The report reaches the server asynchronously, so the log is polled until it names
            ' the exception type. The log must also contain "not available".
            app.WaitFor(Function() Session.ServerLog().Contains("report: System.IndexOutOfRangeException"))
            Assert.Contains("not available", Session.ServerLog())
        End Using
    End Sub
End Class
