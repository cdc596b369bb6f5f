''' <summary>Register: the engine list, Browser engines and Direct engines ([Register]).</summary>
Public Class RegisterTests
    ''' <summary>Starts the program with profiles chosen, downloads the engines and opens Register.</summary>
    Private Shared Function Ready(ByVal app As Session) As SER.MainFrm
        ' These INSERTs list no columns, so the values follow the column order of the tables that
        ' Motoare.sql creates: six for SProfile and ten for UProfile.
        Session.Sql("INSERT INTO SProfile VALUES (1, 'http://a.example', 'Site A', 'All about A', 'a, b', 'none');" &
                    "INSERT INTO UProfile VALUES (1, 'Ana', 'Pop', 'ana@example.org', 'Romania', 'SP', 'Street 1', 'Editor', '0123', 'ACME')")
        Cfgedit.Write(Path.Combine(Session.Folder, "user.cfg"), "/default site", "1")
        Cfgedit.Write(Path.Combine(Session.Folder, "user.cfg"), "/default user", "1")
        Dim form As SER.MainFrm = app.Start()
        ' Button2 then Button15 runs the update against the stub server on port 7001. AutSt is
        ' checked right after the click with no WaitFor, so the update must already have finished
        ' when Click returns.
        app.Click(form.Button2)
        app.Click(form.Button15)
        Assert.Equal("Update finished.", form.AutSt.Text)
        app.Click(form.Button8)
        Return form
    End Function

    Private Shared Function Field(ByVal form As SER.MainFrm, ByVal name As String) As Control
        ' Single throws unless exactly one control on TabPage1 has the name, so a missing or
        ' doubled cm_ field fails the test here.
        Return form.TabPage1.Controls.Cast(Of Control)().Single(Function(c) c.Name = name)
    End Function

    <Fact>
    Public Sub EngineListShowsEachTypeAndItsDescriptions()
        Using app As New Session("demo", "demo123")
            Dim form As SER.MainFrm = Ready(app)
            Assert.True(form.regPnl.Visible And Not form.UpdatePnl.Visible)
            ' The type box starts on Browser, which lists only Open Directory; its title and
            ' description fill Label11 and RichTextBox1.
            Assert.Equal("Browser", form.RtCB.Text)
            Assert.Equal({"Open Directory"}, form.MotoareLv.Items.Cast(Of ListViewItem)().Select(Function(it) it.Text))
            Assert.Equal("Open Directory", form.Label11.Text)
            Assert.StartsWith("A web directory", form.RichTextBox1.Text)
            form.RtCB.SelectedIndex = 1
            ' DoEvents gives the selection change time to refill the engine list before it is
            ' read.
            Application.DoEvents()
            Assert.Equal("2", form.MotoareLv.Items(0).SubItems(1).Text)
            Assert.Equal("Quick Search", form.Label11.Text)
            Assert.EndsWith("with a newsletter.", form.RichTextBox1.Text)
            app.Click(form.Button4)
            ' With no engine checked, Button4 only raises this Information box (text as the
            ' program has it) and stays on the register panel.
            Assert.Equal({"Information: No registering motor checked. Plase check one or more."}, app.Seen)
            Assert.True(form.regPnl.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub BrowserEnginesShowTheirGuideAndFirstPageOneAfterAnother()
        Using app As New Session("demo", "demo123")
            ' A second Browser engine, EngineType 0, with only four columns set; after Button7 its
            ' guide box reads "Not available." and its first page is thanks.html from the web
            ' port.
            Session.Sql("INSERT INTO Motor (EngineName, ID, EngineType, Firstpg) VALUES ('Second', 3, 0, 'http://127.0.0.1:7080/thanks.html')")
            Dim form As SER.MainFrm = Ready(app)
            For Each engine As ListViewItem In form.MotoareLv.Items
                engine.Checked = True
            Next
            ' The image is kept so the test can check that the Browser panel swaps it and that
            ' finishing restores the very same object.
            Dim main As Image = form.BackgroundImage
            app.Click(form.Button4)
            Assert.True(form.browserPnl.Visible And Not form.regPnl.Visible)
            Assert.NotSame(main, form.BackgroundImage)
            Assert.StartsWith("Choose a category", form.RichTextBox2.Text)
            Assert.StartsWith("http://127.0.0.1:7080/browser.html", form.AxWebBrowser1.Text)
            Assert.Contains("Open Directory: suggest a site", form.AxWebBrowser1.Text)
            ' Button7 moves to the next checked engine. After the last engine it is hidden and
            ' Button9, which returns to the help panel, takes its place.
            Assert.True(form.Button7.Visible And Not form.Button9.Visible)
            app.Click(form.Button7)
            Assert.Equal("Not available.", form.RichTextBox2.Text)
            Assert.Contains("the site is registered", form.AxWebBrowser1.Text)
            Assert.True(form.Button9.Visible And Not form.Button7.Visible)
            app.Click(form.Button9)
            Assert.True(form.HelpPnl.Visible And Not form.browserPnl.Visible)
            Assert.Same(main, form.BackgroundImage)
            Assert.Empty(app.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub DirectEngineFillsAndSendsBothSignUpPages()
        Using app As New Session("demo", "demo123")
            Dim form As SER.MainFrm = Ready(app)
            ' A NULL telephone must not raise a dialog while the pages are filled, which the empty
            ' Seen at the end checks.
            Session.Sql("UPDATE UProfile SET Telephone = NULL")
            form.RtCB.SelectedIndex = 1
            form.MotoareLv.Items(0).Checked = True
            app.Click(form.Button4)
            Assert.True(form.DirectPnl.Visible And form.Button11.Visible And Not form.Button12.Visible)
            ' The cm_ fields open filled from the default profiles: cm_1 from the site link, cm_3
            ' from its description and cm_6 from the user's email.
            Assert.Equal("http://a.example", Field(form, "cm_1").Text)
            Assert.Equal("All about A", CType(Field(form, "cm_3"), RichTextBox).Text)
            Assert.Equal("ana@example.org", Field(form, "cm_6").Text)
            Assert.Equal({"Romania", "Germany", "France"}, CType(Field(form, "cm_8"), ComboBox).Items.Cast(Of String)())
            CType(Field(form, "cm_4"), CheckBox).Checked = True
            CType(Field(form, "cm_8"), ComboBox).SelectedIndex = 1
            CType(Field(form, "cm_9"), RadioButton).Checked = True
            Field(form, "cm_2").Text = "Site A, edited"
            ' The form is sent while the test polls; WaitFor pumps events for up to 20 seconds
            ' until Label11 reports completion.
            app.Click(form.Button)
            app.WaitFor(Function() form.Label11.Text.StartsWith("Registration completed."))
            Dim log As String = Session.ServerLog()
            ' The stub server logs fields with + turned into spaces and unescaped, so the edited
            ' title appears as typed. terms=yes comes from checkbox cm_4; on the second page,
            ' country index 1 gives Germany and radio cm_9 gives newsletter=yes.
            Assert.Contains("page: GET /signup2.html url=http://a.example&title=Site A, edited&description=All about A&terms=yes", log)
            Assert.Contains("page: POST /thanks.html email=ana@example.org&name=Ana&country=Germany&newsletter=yes&send=Send", log)
            ' Button13 returns to the engine list after the send; Button11 then leaves a fresh
            ' Direct run for the help panel without sending.
            app.Click(form.Button13)
            Assert.True(form.regPnl.Visible And Not form.DirectPnl.Visible)
            form.MotoareLv.Items(0).Checked = True
            app.Click(form.Button4)
            app.Click(form.Button11)
            Assert.True(form.HelpPnl.Visible And Not form.DirectPnl.Visible)
            Assert.Empty(app.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub NextEngineAndEachNextPageKind()
        Using app As New Session("demo", "demo123")
            ' Engine Kinds has four pages, each ended by a Next component of another CompType
            ' (form, formp, button, link), with Indexcomp naming each field. The log below shows
            ' form and link requested by GET, formp by POST, and button by GET with its own go=Go
            ' pair.
            Session.Sql("INSERT INTO Motor (EngineName, ID, EngineType, Firstpg, Pagenum) VALUES ('Kinds', 9, 1, 'http://127.0.0.1:7080/k1.html', 4);" &
                "INSERT INTO Components (ID, ID_Motor, Caption, CompType, Nextpgbut, Purpose, NrPag, Other, Indexcomp) VALUES " &
                "(1, 9, 'A', 'text', '', 'Name', 1, '', 'a'), (2, 9, 'Next', 'form', 'yes', '', 1, '', '')," &
                "(3, 9, 'B', 'text', '', 'Email', 2, '', 'b'), (4, 9, 'Next', 'formp', 'yes', '', 2, '', '')," &
                "(5, 9, 'Go', 'button', 'yes', '', 3, '', 'go'), (6, 9, 'More', 'link', 'yes', '', 4, '', 'more')")
            Dim form As SER.MainFrm = Ready(app)
            form.RtCB.SelectedIndex = 1
            For Each engine As ListViewItem In form.MotoareLv.Items
                engine.Checked = True
            Next
            app.Click(form.Button4)
            Assert.Equal("http://a.example", Field(form, "cm_1").Text)
            ' Button12 moves to the next checked engine. Kinds' first component has Purpose Name,
            ' so cm_1 now holds "Ana"; as the last engine, it shows Button11 and hides Button12.
            app.Click(form.Button12)
            Assert.Equal("Ana", Field(form, "cm_1").Text)
            Assert.True(form.Button11.Visible And Not form.Button12.Visible)
            app.Click(form.Button)
            app.WaitFor(Function() form.Label11.Text.StartsWith("Registration completed."))
            Dim log As String = Session.ServerLog()
            ' One line per page kind, in page order: k2 after page 1, k3 after 2, k4 after 3 and
            ' k5 after 4.
            Assert.Contains("page: GET /k2.html a=Ana", log)
            Assert.Contains("page: POST /k3.html b=ana@example.org", log)
            Assert.Contains("page: GET /k4.html c=3&go=Go", log)
            Assert.Contains("page: GET /k5.html d=4", log)
            Assert.Empty(app.Seen)
        End Using
    End Sub
End Class
