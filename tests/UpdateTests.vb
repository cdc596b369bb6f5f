''' <summary>Update: the engine list from the server into the engine database ([Update]).</summary>
Public Class UpdateTests
    <Fact>
    Public Sub UpdateDownloadsTheEnginesAndThenOnlyWhatIsNewer()
        Using app As New Session("demo", "demo123")
            Dim form As SER.MainFrm = app.Start()
            app.Click(form.Button2)
            Assert.True(form.UpdatePnl.Visible And Not form.HelpPnl.Visible)
            app.Click(form.Button15)
            Assert.Equal("Update finished.", form.AutSt.Text)
            Assert.Equal("13", form.nbofupd.Text)
            Assert.Equal("13", form.curentTB.Text)
            Assert.Matches("^\d+:\d+:\d+:\d+$", form.bgtmED.Text)
            Assert.Matches("^\d+:\d+:\d+:\d+$", form.endtmTB.Text)
            Assert.Matches("^0:0:\d+:\d+$", form.ElapsedTB.Text)
            Assert.True(form.Button15.Enabled And Not form.Button17.Enabled)
            Assert.Equal("2", Session.Query("SELECT COUNT(*) FROM Motor"))
            Assert.Equal("10", Session.Query("SELECT COUNT(*) FROM Components"))
            Assert.Contains("newsletter", Session.Query("SELECT Description FROM Motor WHERE ID = 2"))
            Assert.Equal("2026-03-01 12:00:00", Session.Setting("/last update"))
            Assert.Equal("demo", Session.Setting("/connection user"))

            app.Click(form.Button15)
            Assert.Equal("No Updates available.", form.AutSt.Text)
            Assert.Contains("request: 13_2026-03-01 12:00:00|", Session.ServerLog())

            Dim cfg As String = Path.Combine(Session.Folder, "user.cfg")
            Dim lines As List(Of String) = File.ReadAllLines(cfg).ToList()
            lines.RemoveRange(lines.IndexOf("/connection user"), 2)
            File.WriteAllLines(cfg, {"/connection user", "demo"}.Concat(lines))
            Cfgedit.Write(cfg, "/last update", "2026-01-10 09:00:00")
            app.Click(form.Button15)
            Assert.Equal("Update finished.", form.AutSt.Text)
            Assert.Equal("1", form.nbofupd.Text)
            Assert.Equal({"2026-03-01 12:00:00", "demo", "demo123"}, {Session.Setting("/last update"), Session.Setting("/connection user"), Session.Setting("/connection pass")})
            Assert.Empty(app.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub SilentServerTimesOutAndStartWorksAgain()
        Dim peer As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 7010)
        peer.Start()
        Dim silent As New Threading.Thread(
            Sub()
                Using client As Net.Sockets.TcpClient = peer.AcceptTcpClient()
                    Dim reader As New StreamReader(client.GetStream())
                    reader.ReadLine()
                    Dim answer() As Byte = Text.Encoding.ASCII.GetBytes("12_ACK|" & vbCrLf)
                    client.GetStream().Write(answer, 0, answer.Length)
                    Do While reader.ReadLine() IsNot Nothing
                    Loop

                End Using
            End Sub)
        silent.Start()
        Using app As New Session("demo", "demo123", "500")
            Cfgedit.Write(Path.Combine(Session.Folder, "user.cfg"), "/serverport", "7010")
            Dim form As SER.MainFrm = app.Start()
            app.Click(form.Button2)
            app.Click(form.Button15)
            Assert.Equal("Connection lost.", form.AutSt.Text)
            Assert.EndsWith("Connection lost. Timeout expired!", app.Seen.Single())
            Assert.True(form.Button15.Enabled)
        End Using
        silent.Join()
        peer.Stop()
    End Sub
End Class
