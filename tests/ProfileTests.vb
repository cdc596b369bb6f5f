''' <summary>The profile administrator and the profile selection ([Profiles]).</summary>
Public Class ProfileTests
    Private Shared Function Listed(ByVal form As SER.MainFrm) As String()
        ' The second column of each row, which in these tests reads as the link and the title (or
        ' the name and the surname) joined by a space.
        Return form.listv.Items.Cast(Of ListViewItem)().Select(Function(it) it.SubItems(1).Text).ToArray()
    End Function

    Private Shared Sub Choose(ByVal app As Session, ByVal index As Integer)
        ' Modify and delete in the test below change the row chosen here, so selection is what
        ' those buttons act on.
        app.Form.listv.Items(index).Selected = True
    End Sub

    <Fact>
    Public Sub SiteProfilesAreAddedChangedDeletedUndoneAndSaved()
        Using app As New Session("demo", "demo123")
            Dim form As SER.MainFrm = app.Start()
            app.Click(form.Button3)
            app.Click(form.Button19)
            Assert.True(form.chpan.Visible And form.siteradio.Checked)
            app.Click(form.nextbut)
            Assert.True(form.listpan.Visible And form.sitetype)
            Assert.Empty(Listed(form))
            ' Answers is queued before the click opens the dialog; Session's timer then hands each
            ' new dialog the next queued action. Fill types into the TextBoxes in their order, so
            ' the third value lands in the description box.
            app.Answers.Enqueue(Sub(dialog) Session.Fill(dialog, "http://a.example", "Site A", "About A"))
            app.Click(form.addbut)
            ' Only two values are given, so Site B's remaining boxes stay empty.
            app.Answers.Enqueue(Sub(dialog) Session.Fill(dialog, "http://b.example", "Site B"))
            app.Click(form.addbut)
            Assert.Equal({"http://a.example Site A", "http://b.example Site B"}, Listed(form))
            app.Click(form.finishbut)
            Assert.True(form.cfgHelpPnl.Visible And Not form.listpan.Visible)
            ' Finish writes the list to SProfile and returns to the help panel, giving two rows
            ' here.
            Assert.Equal("2", Session.Query("SELECT COUNT(*) FROM SProfile"))

            app.Click(form.Button19)
            app.Click(form.nextbut)
            Choose(app, 0)
            app.Answers.Enqueue(Sub(dialog) Session.Fill(dialog, "http://a.example", "Site A2"))
            app.Click(form.modbut)
            Choose(app, 1)
            app.Click(form.delbut)
            Assert.Equal({"http://a.example Site A2"}, Listed(form))
            ' One undo brings back both the modification of row 0 and the deletion of row 1, so
            ' the list is back to what was saved.
            app.Click(form.undobut)
            Assert.Equal({"http://a.example Site A", "http://b.example Site B"}, Listed(form))

            Choose(app, 0)
            app.Answers.Enqueue(Sub(dialog) Session.Fill(dialog, "http://a.example", "Site A2"))
            app.Click(form.modbut)
            Choose(app, 1)
            app.Click(form.delbut)
            app.Click(form.finishbut)
            ' The modify dialog set only the first two boxes, yet "About A" survives. In SQLite,
            ' || with NULL yields NULL, so getting "Site A2|About A|" rather than "" shows that
            ' Keywords was saved as empty text, not NULL.
            Assert.Equal("Site A2|About A|", Session.Query("SELECT Title || '|' || Description || '|' || Keywords FROM SProfile"))
            Assert.Equal("1", Session.Query("SELECT COUNT(*) FROM SProfile"))

            app.Click(form.Button19)
            app.Click(form.nextbut)
            ' back2but leaves the list without saving and returns to the type choice.
            app.Click(form.back2but)
            Assert.True(form.chpan.Visible And Not form.listpan.Visible)
            ' Four dialogs were answered: two adds and two modifies. Delete, undo and back raised
            ' no message box.
            Assert.Equal(4, app.Seen.Count)
        End Using
    End Sub

    <Fact>
    Public Sub UserProfileIsSavedWithEmptyTextForEmptyBoxes()
        Using app As New Session("demo", "demo123")
            Dim form As SER.MainFrm = app.Start()
            app.Click(form.Button3)
            app.Click(form.Button19)
            ' Set directly, since Session.Click takes only buttons.
            form.userradio.Checked = True
            app.Click(form.nextbut)
            Assert.False(form.sitetype)
            app.Answers.Enqueue(Sub(dialog) Session.Fill(dialog, "Ana", "Pop", "ana@example.org"))
            app.Click(form.addbut)
            ' The cancelled second add leaves the list at one entry.
            app.Answers.Enqueue(Sub(dialog) Session.Reply(dialog, DialogResult.Cancel))
            app.Click(form.addbut)
            Assert.Equal({"Ana Pop"}, Listed(form))
            app.Click(form.finishbut)
            ' The third value went into the Email box. Country and CName come out as empty text; a
            ' NULL in either would turn the whole concatenation into NULL, and Query would return
            ' "".
            Assert.Equal("Ana|ana@example.org||", Session.Query("SELECT Name || '|' || Email || '|' || Country || '|' || CName FROM UProfile"))
        End Using
    End Sub

    <Fact>
    Public Sub ProfileSelectionShowsTheDefaultsAndSavesThemWhenAsked()
        Using app As New Session("demo", "demo123")
            ' These rows go straight into the SQLite file through Session.Sql, before the program
            ' starts, so the IDs are known: sites 4 and 7, users 3 and 5.
            Session.Sql("INSERT INTO SProfile (SID, Link, Title) VALUES (4, 'http://a.example', 'Site A'), (7, 'http://b.example', 'Site B');" &
                        "INSERT INTO UProfile (UID, Name, Surname) VALUES (3, 'Ana', 'Pop'), (5, 'Ion', 'Rus')")
            ' Defaults are written before Start, so the selection panel opens with site 7 (Site B)
            ' and user 3 (Ana Pop).
            Cfgedit.Write(Path.Combine(Session.Folder, "user.cfg"), "/default site", "7")
            Cfgedit.Write(Path.Combine(Session.Folder, "user.cfg"), "/default user", "3")
            Dim form As SER.MainFrm = app.Start()
            app.Click(form.Button3)
            app.Click(form.Button18)
            Assert.Equal({"http://a.example Site A", "http://b.example Site B"}, form.sitecombo.Items.Cast(Of String)())
            Assert.Equal("http://b.example Site B", form.sitecombo.Text)
            Assert.Equal("Ana Pop", form.usercombo.Text)
            form.sitecombo.SelectedIndex = 0
            form.usercombo.SelectedIndex = 1
            ' With untcb checked, OK saves /savesettings as True and the chosen IDs: site index 0
            ' is SID 4, user index 1 is UID 5.
            form.untcb.Checked = True
            app.Click(form.okprbut)
            Assert.True(form.cfgHelpPnl.Visible And Not form.prselpan.Visible)
            Assert.Equal({"True", "4", "5"}, {Session.Setting("/savesettings"), Session.Setting("/default site"), Session.Setting("/default user")})

            ' A fresh MainFrm on the same files must read back the checkbox and both saved
            ' defaults.
            form = app.Restart()
            app.Click(form.Button3)
            app.Click(form.Button18)
            Assert.True(form.untcb.Checked)
            Assert.Equal("http://a.example Site A", form.sitecombo.Text)
            Assert.Equal("Ion Rus", form.usercombo.Text)
            form.sitecombo.SelectedIndex = 1
            form.untcb.Checked = False
            app.Click(form.okprbut)
            ' After untcb is cleared, /savesettings turns False while the defaults stay 4 and 5,
            ' even though site index 1 (SID 7) was picked.
            Assert.Equal({"False", "4", "5"}, {Session.Setting("/savesettings"), Session.Setting("/default site"), Session.Setting("/default user")})
            ' Neither opening the selection twice nor saving raised any message box or dialog.
            Assert.Empty(app.Seen)
        End Using
    End Sub
End Class
