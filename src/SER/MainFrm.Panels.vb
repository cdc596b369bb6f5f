' Drives one form through a set of overlaid panels. Each panel has a Show/Hide pair: Show resizes
' the form and places the panel at the shared left (lPanel*) or right (rPanel*) size and location,
' and button handlers hide the current panel before showing the next. Profile tables are loaded
' from the OleDb database into ds, edited through the list panel and ProfileDlg by way of the
' shared temprow, and written back on Finish. Registration walks the checked engines in MotoareLv:
' Button4 sets NrMotSelected and nrMotCurrent, and showPanel plus the Next buttons advance through
' them. Connection settings are written to user.cfg only after Autentificare returns True, and
' most handlers route exceptions to ErrReport, which can pass them to senderr.
Imports System
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.IO
Imports system.Math
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb
Imports Indy.Sockets
Imports System.Drawing.Drawing2D

Namespace SER
Partial Public Class MainFrm
    Inherits System.Windows.Forms.Form


#Region "-- Connection Panel --"
    ''' <summary>
    ''' Copies the current ConUser and ConPass into the boxes before showing, so the panel shows the
    ''' values last stored by okcbut or Button25.
    ''' </summary>
    Private Sub conpanShow()


        usertext.Text = ConUser
        passtext.Text = ConPass
        Me.Size = frmsizeChoice
        conpan.Size = lPanelSize
        conpan.Location = lPanelLocation
        conpan.Visible = True


    End Sub

    Private Sub conpanHide()
        conpan.Visible = False
    End Sub

#End Region

#Region "Configuration Panel"
    ''' <summary>
    ''' The box mapping is TextBox2 user, TextBox3 password, TextBox5 server IP and TextBox4 port.
    ''' Button25 reads the same boxes back into the same fields.
    ''' </summary>
    Private Sub cfgpanShow()
        Me.Size = frmsizeChoice
        TextBox2.Text = ConUser
        TextBox3.Text = ConPass
        TextBox5.Text = serverIP

        TextBox4.Text = serverport
        cfgpan.Location = lPanelLocation
        cfgpan.Size = lPanelSize
        cfgpan.Visible = True
    End Sub

    Private Sub cfgpanhide()
        cfgpan.Visible = False
    End Sub

#End Region

#Region "Profile selection panel"
    ''' <summary>
    ''' Restores the save-settings checkbox from the /savesettings key in user.cfg. okprbut writes
    ''' that key as Boolean text ("True"/"False"), and ToLower makes the match ignore case. Any
    ''' other value leaves untcb as it was.
    ''' </summary>
    Private Sub prselpanShow()
        'fill combo
        Me.Size = frmsizeChoice
        Dim savesettingsStr As String
        Cfgedit.Read(Application.StartupPath & "\user.cfg", "/savesettings", savesettingsStr)
        Dim str As String
        str = savesettingsStr.ToLower
        If str = "true" Then
            untcb.Checked = True
        ElseIf str = "false" Then

            untcb.Checked = False
        End If

        prselpan.Location = lPanelLocation
        prselpan.Size = lPanelSize
        ' The combos are rebuilt every time the panel opens, so profiles changed through the list
        ' panel appear here.
        FillCombo()

        prselpan.Visible = True
    End Sub

    Private Sub prselpanHide()
        prselpan.Visible = False
    End Sub

    ''' <summary>
    ''' userlist and sitelist hold the profile IDs in the same order as the combo items. okprbut
    ''' turns a combo's SelectedIndex back into an ID through them.
    ''' </summary>
    Private Sub FillCombo()
        userlist = ProfileCombo("UProfile", usercombo, UprofileID)
        sitelist = ProfileCombo("SProfile", sitecombo, SprofileID)
    End Sub

    ''' <summary>
    ''' Fills the combo with the profiles of the table, selects the one whose ID is given, and
    ''' returns their IDs in the combo's order.
    ''' </summary>
    Private Function ProfileCombo(ByVal table As String, ByVal combo As ComboBox, ByVal selected As String) As Integer()
        ' The first column of each row is taken as the profile ID and converted to Integer. An
        ' item is selected when the ID's text equals selected: with selected "3" and rows whose
        ' IDs are 1, 3 and 7, SelectedIndex becomes 1. If nothing matches, the combo keeps the -1
        ' left by Items.Clear, and okprbut's lookup with that index raises an exception that goes
        ' to ErrReport.
        Dim i As Integer
        Dim profiles As New DataSet
        Dim DBMotoareDapr As New OleDbDataAdapter
        DBMotoare.ConnectionString = DBMotoareConnStr
        DBMotoareDapr.SelectCommand = New OleDbCommand("SELECT * FROM " & table, DBMotoare)
        DBMotoareDapr.Fill(profiles)
        ' An empty table gives an upper bound of -1, so the array is empty, the loop does not run
        ' and the combo stays empty.
        Dim ids(profiles.Tables(0).Rows.Count - 1) As Integer
        combo.Items.Clear()
        For i = 0 To ids.Length - 1
            ids(i) = profiles.Tables(0).Rows(i).Item(0)
            combo.Items.Add(ProfileText(profiles.Tables(0).Rows(i)))
            If ids(i).ToString = selected Then combo.SelectedIndex = i
        Next
        Return ids
    End Function

    ''' <summary>
    ''' A profile as the lists show it: its first two columns after the key.
    ''' </summary>
    Private Function ProfileText(ByVal profile As DataRow) As String
        ' The combos and the list view share this text, so both show a profile the same way. For
        ' example, column values "x" and "y" give "x y", and a DBNull column turns into an empty
        ' string.
        Return profile(1).ToString & " " & profile(2).ToString
    End Function

#End Region

#Region "Change password panel"

    Private Sub chpanShow()
        Me.Size = frmsizeChoice
        chpan.Location = lPanelLocation
        chpan.Size = lPanelSize
        chpan.Visible = True
    End Sub

    ''' <summary>
    ''' hideallConfg first hides whichever configuration panel is open, so only the change panel is
    ''' visible afterwards.
    ''' </summary>
    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        hideallConfg()
        chpanShow()

    End Sub
    Private Sub chpanhide()
        chpan.Visible = False
    End Sub

    ''' <summary>
    ''' Loads the profiles of the chosen type into ds, where they are changed until Finish.
    ''' </summary>
    Private Sub nextbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nextbut.Click
        ' sitetype records which table was chosen, so finishbut later calls Update on the matching
        ' adapter. ds is replaced on every click, which drops any unsaved edits from an earlier
        ' visit.
        Try
            sitetype = siteradio.Checked
            DbCon = New OleDbConnection
            DbCon.ConnectionString = DBMotoareConnStr
            ds = New DataSet
            If sitetype Then
                SProfAdapter = New OleDbDataAdapter
                SProfAdapter.SelectCommand = New OleDbCommand("SELECT * FROM SProfile", DbCon)
                ' The builder attaches itself to the adapter and generates the insert, update and
                ' delete commands that Update needs. The local variable can go out of scope
                ' without losing that.
                Dim builder As New OleDbCommandBuilder(SProfAdapter)
                ' Fill returns the number of rows loaded. That count is kept in scounter here, or
                ' in ucounter for user profiles.
                scounter = SProfAdapter.Fill(ds)
            Else
                UProfAdapter = New OleDbDataAdapter
                UProfAdapter.SelectCommand = New OleDbCommand("SELECT * FROM UProfile", DbCon)
                Dim builder As New OleDbCommandBuilder(UProfAdapter)
                ucounter = UProfAdapter.Fill(ds)
            End If
            ' The list is filled before the panel is shown, so it never appears with stale items.
            chpanhide()
            listvFill()
            listpanshow()
        Catch ex As Exception
            Dim er As New ErrReport(ex)
            er.ShowDialog(Me)
            If er.getResult = DialogResult.Yes Then
                senderr(er.GetQuerry)
            End If
        End Try
    End Sub
#End Region

#Region "Registration Panel"

    Private Sub RegPnlShow()
        Me.Size = frmsizeChoice
        regPnl.Location = lPanelLocation
        regPnl.Size = lPanelSize
        regPnl.Visible = True
    End Sub

    Private Sub regPnlHide()
        regPnl.Visible = False
    End Sub
#End Region

#Region "List panel."
    Private Sub listpanshow()
        Me.Size = frmsizeChoice
        listpan.Location = lPanelLocation
        listpan.Size = lPanelSize
        listpan.Visible = True
    End Sub
    Private Sub listpanhide()
        listpan.Visible = False
    End Sub

    ''' <summary>
    ''' Lists the profiles that are not deleted; each item keeps its row in Tag.
    ''' </summary>
    Private Sub listvFill()
        ' Rows marked Deleted are skipped because reading their current values throws. Each item
        ' shows the key column, then ProfileText, and keeps its DataRow in Tag so modbut and
        ' delbut act on the row itself.
        listv.Items.Clear()
        For Each profile As DataRow In ds.Tables(0).Rows
            If profile.RowState <> DataRowState.Deleted Then
                Dim it As New ListViewItem(profile(0).ToString)
                it.SubItems.Add(ProfileText(profile))
                it.Tag = profile
                listv.Items.Add(it)
            End If
        Next
    End Sub

    Private Sub addbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addbut.Click
        ' temprow is a new row that is not yet in the table while ProfileDlg is open. It is added
        ' only on OK, so Cancel leaves the table as it was.
        temprow = ds.Tables(0).NewRow
        If New ProfileDlg().ShowDialog(Me) = DialogResult.OK Then
            ds.Tables(0).Rows.Add(temprow)
            listvFill()
        End If
    End Sub

    Private Sub modbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles modbut.Click
        If listv.SelectedItems.Count > 0 Then
            ' temprow points at the row already in ds, so nothing needs adding. The list is
            ' redrawn only when the dialog returns OK.
            temprow = listv.SelectedItems(0).Tag
            If New ProfileDlg().ShowDialog(Me) = DialogResult.OK Then listvFill()
        End If
    End Sub

    Private Sub delbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles delbut.Click
        If listv.SelectedItems.Count > 0 Then
            ' Delete marks a loaded row as Deleted, which listvFill then hides; a row added since
            ' the last Fill is removed outright. The database row goes only when finishbut calls
            ' Update.
            CType(listv.SelectedItems(0).Tag, DataRow).Delete()
            listvFill()
        End If
    End Sub

    Private Sub undobut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles undobut.Click
        ' RejectChanges reverts every add, edit and delete made since the last Fill or accepted
        ' update. Update accepts the changes when it succeeds, so after a successful Finish there
        ' is nothing left to undo.
        ds.RejectChanges()
        listvFill()
    End Sub

    Private Sub finishbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles finishbut.Click
        Try
            If sitetype Then
                ' Depends on nextbut having created the adapter for the same table that filled ds.
                ' If Update throws, the panel stays open and the pending changes remain in ds.
                SProfAdapter.Update(ds)
            Else
                UProfAdapter.Update(ds)
            End If
            hideallConfg()
            cfgHelpPnlshow()
        Catch ex As Exception
            Dim er As New ErrReport(ex)
            er.ShowDialog(Me)
            If er.getResult = DialogResult.Yes Then
                senderr(er.GetQuerry)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Goes back without saving. The edits stay in ds until the next nextbut replaces it.
    ''' </summary>
    Private Sub back2but_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles back2but.Click
        listpanhide()
        chpanShow()
    End Sub
#End Region

#Region "Browser Panel"

    ''' <summary>
    ''' The query uses IDMorCurrent, which showPanel sets before calling here.
    ''' </summary>
    Private Sub browserPnlShow(ByVal CurentID As String)

        ' The larger size and bBMP background apply only while this panel is open. browserPnlHide
        ' restores frmsizeChoice, and the VisibleChanged handler restores sBMP.
        Me.Size = New Size(750, 515)
        Me.BackgroundImage = bBMP
        browserPnl.Location = lPanelLocation
        browserPnl.Size = New Size(580, 420)
        AxWebBrowser1.Size = New Size(565, 260)
        Try
            Dim SelectCMD As String
            Dim OleDbApp As OleDbDataAdapter = New OleDbDataAdapter
            Dim MyDs As DataSet
            MyDs = New DataSet
            SelectCMD = "SELECT  EngineName, Guide, Firstpg FROM Motor WHERE ID = " & IDMorCurrent
            Dim OleCmd As OleDbCommand = New OleDbCommand(SelectCMD, DBMotoare)
            OleDbApp.SelectCommand = OleCmd
            OleDbApp.Fill(MyDs)

            ' Reads only row 0 of the result. If no Motor row has that ID, this line throws and
            ' the error goes to ErrReport. Columns are 0 EngineName, 1 Guide and 2 Firstpg.
            enginename = MyDs.Tables(0).Rows(0).Item(0)

            If MyDs.Tables(0).Rows(0).Item(1) IsNot DBNull.Value Then
                guide = MyDs.Tables(0).Rows(0).Item(1)
            Else
                guide = "Not available."
            End If

            RichTextBox2.Text = guide
            firstp = MyDs.Tables(0).Rows(0).Item(2)
            AxWebBrowser1.Navigate(firstp)


        Catch ex As Exception
            Dim er As New ErrReport(ex)
            er.ShowDialog(Me)
            If er.getResult = DialogResult.Yes Then
                senderr(er.GetQuerry)
            End If


        End Try
        ' showPanel advances nrMotCurrent only after this panel has been shown, so here it still
        ' holds the current engine's index. With 3 engines checked (indices 0 to 2), index 2 gives
        ' 3 - 1 = 2. Button9 then takes Button7's place and the Next button is hidden.
        If NrMotSelected - 1 = nrMotCurrent Then
            Button9.Location = Button7.Location
            Button7.Visible = False
            Button9.Visible = True
        Else
            Button7.Visible = True
            Button9.Visible = False
        End If
        browserPnl.Visible = True

    End Sub

    Private Sub browserPnlHide()
        Me.Size = frmsizeChoice
        browserPnl.Visible = False
    End Sub

    ''' <summary>
    ''' However the panel gets hidden, the form's background returns to sBMP.
    ''' </summary>
    Private Sub browserPnl_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles browserPnl.VisibleChanged
        If browserPnl.Visible = False Then Me.BackgroundImage = sBMP
    End Sub

#End Region

#Region "Choice panel"

    Private Sub choicePnlShow()
        Me.Size = frmsizeChoice
        choicePnl.Size = rPanelSize
        choicePnl.Location = rPanelLocation
        choicePnl.Visible = True
    End Sub

    Private Sub choicePnlHide()
        choicePnl.Visible = False
    End Sub

#End Region

#Region "Direct answare"

    Private Sub DirectPnlShow()
        DirectPnl.Location = lPanelLocation
        DirectPnl.Size = lPanelSize
        populateTabCtrl()

        ' Same last-engine test as in browserPnlShow: on the final engine, Button11 replaces
        ' Button12 in its place.
        If NrMotSelected - 1 = nrMotCurrent Then
            Button11.Location = Button12.Location
            Button12.Visible = False
            Button11.Visible = True
        Else
            Button12.Visible = True
            Button11.Visible = False

        End If

        DirectPnl.Visible = True
    End Sub

    Private Sub DirectPnlHide()
        DirectPnl.Visible = False
    End Sub

#End Region

#Region "Help panel"

    Private Sub HelpPnlShow()
        HelpPnl.Location = lPanelLocation
        HelpPnl.Size = lPanelSize
        HelpPnl.Visible = True
    End Sub

    Private Sub HelpPnlHide()
        HelpPnl.Visible = False
    End Sub

    Private Sub cfgHelpPnlshow()
        cfgHelpPnl.Location = lPanelLocation
        cfgHelpPnl.Size = lPanelSize
        cfgHelpPnl.Visible = True
    End Sub

    Private Sub cfgHelpPnlhide()
        cfgHelpPnl.Visible = False
    End Sub

#End Region

#Region "Function that shows entities based on the number of the current engine"

    ''' <summary>
    ''' Callers pass the Integer nrMotCurrent, which is converted to text here and back to a number.
    ''' An index at or beyond NrMotSelected does nothing, which ends the sequence.
    ''' </summary>
    Private Sub showPanel(ByVal MotorCurent As String)
        If CDbl(MotorCurent) < NrMotSelected Then

            ' The second column of the checked list item holds the Motor ID used by this query and
            ' by browserPnlShow.
            IDMorCurrent = MotoareLv.CheckedItems.Item(CInt(MotorCurent)).SubItems(1).Text
            'fill with available info.
            Try

                Dim SelectCMD As String
                Dim OleDbApp As OleDbDataAdapter = New OleDbDataAdapter
                Dim MyDs As DataSet
                MyDs = New DataSet

                SelectCMD = "SELECT EngineType FROM Motor WHERE ID = " & IDMorCurrent
                Dim OleCmd As OleDbCommand = New OleDbCommand(SelectCMD, DBMotoare)
                OleDbApp.SelectCommand = OleCmd
                OleDbApp.Fill(MyDs)

                Dim direct As String
                ' The engine type is turned into lowercase text. "true" opens the direct panel and
                ' "false" opens the browser panel. Any other value shows nothing and leaves
                ' nrMotCurrent unchanged.
                direct = Str(MyDs.Tables(0).Rows(0).Item(0)).ToLower

                If direct = "true" Then
                    regPnlHide()
                    DirectPnlShow()

                    ' nrMotCurrent moves to the next index, for example from 0 to 1, so the Next
                    ' buttons call showPanel for the following engine.
                    nrMotCurrent = CDbl(MotorCurent) + 1
                ElseIf direct = "false" Then
                    regPnlHide()
                    'initialize WebBrowser on first page of the guide.
                    browserPnlShow(IDMorCurrent)
                    nrMotCurrent = CDbl(MotorCurent) + 1
                End If


            Catch oleEx As OleDbException
                ' Only OleDbException is handled here. Other exceptions pass to the caller;
                ' Button4 reports them through ErrReport.
                MsgBox(oleEx.Message)
            End Try


        End If
    End Sub

#End Region

#Region "Updater panel"

    Private Sub UpdatePnlShow()
        Me.Size = frmsizeChoice
        UpdatePnl.Size = lPanelSize
        UpdatePnl.Location = lPanelLocation
        ' The stop button stays disabled until Button15 starts an update.
        Button17.Enabled = False
        UpdatePnl.Visible = True
    End Sub
    Private Sub UpdatePnlHide()
        UpdatePnl.Visible = False
    End Sub

#End Region


#Region "Button on connect panel"
    Private Sub okcbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okcbut.Click

        Try

            ' In VB an empty string compares equal to Nothing, so empty boxes also trigger this
            ' message.
            If usertext.Text = Nothing Or passtext.Text = Nothing Then
                MsgBox("Please input the user name and the password!", MsgBoxStyle.Exclamation, "Attention!")
            ElseIf auth() = True Then
                ConUser = usertext.Text
                ConPass = passtext.Text

                ' Settings are written only after both auth() and Autentificare succeed. On
                ' success, execution falls through to hideallConfg and HelpPnlShow below; each
                ' failure path returns first, so the connection panel stays open.
                If Autentificare() Then
                    Cfgedit.Write(Application.StartupPath & "\user.cfg", "/connection pass", ConPass)
                    Cfgedit.Write(Application.StartupPath & "\user.cfg", "/connection user", ConUser)
                    Cfgedit.Write(Application.StartupPath & "\user.cfg", "/serverip", serverIP)
                    Cfgedit.Write(Application.StartupPath & "\user.cfg", "/serverport", serverport)
                    cfgpanhide()
                    HelpPnlShow()
                    choicePnlShow()
                Else
                    MessageBox.Show("Authentification error.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If


            Else : MsgBox("The user name and password are invalid!", MsgBoxStyle.Exclamation, "Authentification failed!")
                Return
            End If

            hideallConfg()
            HelpPnlShow()

        Catch ex As Exception
            Dim er As New ErrReport(ex)
            er.ShowDialog(Me)
            If er.getResult = DialogResult.Yes Then
                senderr(er.GetQuerry)
            End If

        End Try
    End Sub


#End Region

#Region "Button on profile selection panel"
    ''' <summary>
    ''' Turns the combo indices back into IDs through the lists FillCombo built. The checkbox state
    ''' is always saved, but the default profiles are stored only when it is checked.
    ''' </summary>
    Private Sub okprbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okprbut.Click
        Try


            UprofileID = userlist(usercombo.SelectedIndex)
            SprofileID = sitelist(sitecombo.SelectedIndex)
            Cfgedit.Write(Application.StartupPath & "\user.cfg", "/savesettings", (untcb.Checked).ToString)
            If untcb.Checked = True Then
                Cfgedit.Write(Application.StartupPath & "\user.cfg", "/default site", SprofileID)
                Cfgedit.Write(Application.StartupPath & "\user.cfg", "/default user", UprofileID)
            End If
            hideallConfg()
            cfgHelpPnlshow()
        Catch ex As Exception
            Dim er As New ErrReport(ex)
            er.ShowDialog(Me)
            If er.getResult = DialogResult.Yes Then
                senderr(er.GetQuerry)
            End If
        End Try

    End Sub
#End Region

#Region "Button on configuration panel"

    Private Sub consetbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles consetbut.Click
        hideallConfg()
        conpanShow()
    End Sub


#End Region

#Region "Button on Main form"
    ''' <summary>
    ''' The ElseIf chain hides at most one panel per call: the first visible one, in this order.
    ''' configPnl is not in the chain, so Button21 hides it separately.
    ''' </summary>
    Private Sub hideallConfg()

        If listpan.Visible = True Then
            listpanhide()
        ElseIf chpan.Visible = True Then
            chpanhide()
        ElseIf cfgpan.Visible = True Then
            cfgpanhide()
        ElseIf prselpan.Visible = True Then
            prselpanHide()
        ElseIf conpan.Visible = True Then
            conpanHide()
        ElseIf cfgHelpPnl.Visible = True Then
            cfgHelpPnlhide()
        End If
    End Sub
    ''' <summary>
    ''' Also hides at most one panel, the first visible in this order. choicePnl and configPnl are
    ''' not part of it.
    ''' </summary>
    Private Sub hideallmain()
        If browserPnl.Visible = True Then
            browserPnlHide()
        ElseIf HelpPnl.Visible = True Then
            HelpPnlHide()
        ElseIf DirectPnl.Visible = True Then
            DirectPnlHide()
        ElseIf UpdatePnl.Visible = True Then
            UpdatePnlHide()
        ElseIf DirectPnl.Visible = True Then
            DirectPnlHide()
        ElseIf regPnl.Visible = True Then
            regPnlHide()
        End If
    End Sub

#End Region

#Region "Button on configuration panel"
    ''' <summary>
    ''' Only checks the credentials through auth(); nothing is stored.
    ''' </summary>
    Private Sub testbut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles testbut.Click

        If auth() = True Then
            MsgBox("Authentification successfull!", MsgBoxStyle.OkOnly, "Success!")
        Else : MsgBox("The user name and password are invalid!", MsgBoxStyle.Exclamation, "Authentification failed!")
        End If
    End Sub


#End Region

#Region "Button on configuration panel"
    ''' <summary>
    ''' The shared fields take the new values before Autentificare runs and keep them even if it
    ''' fails. In that case only user.cfg is left unchanged.
    ''' </summary>
    Private Sub Button25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button25.Click
        Try

            ConUser = TextBox2.Text
            ConPass = TextBox3.Text
            serverIP = TextBox5.Text
            serverport = TextBox4.Text

            If Autentificare() Then
                Cfgedit.Write(Application.StartupPath & "\user.cfg", "/connection pass", ConPass)
                Cfgedit.Write(Application.StartupPath & "\user.cfg", "/connection user", ConUser)
                Cfgedit.Write(Application.StartupPath & "\user.cfg", "/serverip", serverIP)
                Cfgedit.Write(Application.StartupPath & "\user.cfg", "/serverport", serverport)
                cfgpanhide()
                HelpPnlShow()
                choicePnlShow()
            Else
                MessageBox.Show("Authentification error.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If


        Catch ex As Exception
            Dim er As New ErrReport(ex)
            er.ShowDialog(Me)
            If er.getResult = DialogResult.Yes Then
                senderr(er.GetQuerry)
            End If
        End Try

    End Sub

#End Region

    Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click
        Me.Close()
    End Sub

    Private Sub Button22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button22.Click
        ' Toggles the advanced group box.
        Select Case GroupBox2.Visible
            Case False
                GroupBox2.Visible = True
                Button22.Text = "Hide advanced"
            Case True
                GroupBox2.Visible = False
                Button22.Text = "Show advanced"
        End Select

    End Sub

    ''' <summary>
    ''' Button1 and Button6 both close the form.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click, Button6.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Starts the registration sequence at index 0 over the checked engines. showPanel and the Next
    ''' buttons then advance it one engine at a time.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Try

            If MotoareLv.CheckedItems.Count > 0 Then
                regPnlHide()
                NrMotSelected = MotoareLv.CheckedItems.Count
                nrMotCurrent = 0
                showPanel(nrMotCurrent)
            Else
                MessageBox.Show("No registering motor checked. Plase check one or more.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            Dim er As New ErrReport(ex)
            er.ShowDialog(Me)
            If er.getResult = DialogResult.Yes Then
                senderr(er.GetQuerry)
            End If
        End Try
    End Sub

#Region "Configuration panel"

    Private Sub configPnlShow()
        Me.Size = frmsizeChoice
        configPnl.Location = rPanelLocation
        configPnl.Size = rPanelSize
        configPnl.Visible = True
    End Sub

    Private Sub configPnlHide()
        configPnl.Visible = False
    End Sub

#End Region

#Region "Main form buttons"

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        hideallmain()
        UpdatePnlShow()
    End Sub

    ''' <summary>
    ''' Switches to configuration mode with the cBMP background. Button21 switches back to sBMP and
    ''' the choice panel.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        hideallmain()
        choicePnlHide()
        Me.BackgroundImage = cBMP
        configPnlShow()
        cfgHelpPnlshow()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        hideallmain()
        RegPnlShow()
    End Sub


    ''' <summary>
    ''' nrMotCurrent already points at the next engine, because showPanel advanced it when it showed
    ''' the current one.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        browserPnlHide()
        showPanel(nrMotCurrent)
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click

        DirectPnlHide()
        showPanel(nrMotCurrent)
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click

        hideallmain()
        HelpPnlShow()


    End Sub

    ''' <summary>
    ''' Button9 and Button11 appear only on the last engine and lead back to the help panel.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        hideallmain()
        HelpPnlShow()
    End Sub

    ''' <summary>
    ''' DirectPnlHide is called explicitly because hideallmain hides only the first visible panel in
    ''' its chain, which may be a different one.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        hideallmain()
        RegPnlShow()
        DirectPnlHide()
    End Sub

    ''' <summary>
    ''' stopbt is set to True at the start. Button17 sets it to False, and it is read only after
    ''' receive_file returns. When the run was stopped, the end time is not written.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        Try
            Button15.Enabled = False
            Button17.Enabled = True
            stopbt = True

            ' The parts are not zero-padded; 9 h 5 min 3 s 7 ms shows as "9:5:3:7".
            bgtmED.Text = Now.Hour.ToString & ":" & Now.Minute.ToString & ":" & Now.Second.ToString & ":" & Now.Millisecond.ToString
            Try
                If Autentificare() Then
                    ' DoEvents processes pending window messages before the long receive_file call
                    ' starts.
                    Application.DoEvents()
                    AutSt.Text = "Receiving updates..."
                    receive_file()
                    Button17.Enabled = False
                End If
                If stopbt = False Then
                    Exit Sub
                End If
            Catch oleEx As OleDbException
                MsgBox(oleEx.Message)
            End Try
            endtmTB.Text = Now.Hour.ToString & ":" & Now.Minute.ToString & ":" & Now.Second.ToString & ":" & Now.Millisecond.ToString
        Catch ex As Exception
            Dim er As New ErrReport(ex)
            er.ShowDialog(Me)
            If er.getResult = DialogResult.Yes Then
                senderr(er.GetQuerry)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Rewrites the settings file with a new value under the "/last update" key. The original is
    ''' first copied to temp.cfg in the current directory, then the file is recreated and refilled
    ''' from that copy. For example, lines "/a", "1", "/last update", "old", "/b", "2" become "/a",
    ''' "1", "/last update", dateUpdate, "/b", "2".
    ''' </summary>
    Private Sub WriteLastUpdate(ByVal dateUpdate As String)
        Dim update As FileStream
        Dim last As FileStream
        Try

            Dim fs As StreamWriter

            Try

                System.IO.File.Copy(settingspath, Environment.CurrentDirectory & "\temp.cfg")
                System.IO.File.Delete(settingspath)

                update = File.Open(settingspath, FileMode.OpenOrCreate, FileAccess.ReadWrite)
                last = File.OpenRead(Environment.CurrentDirectory & "\temp.cfg")
            Catch ex As Exception
                ' Puts the copy back where the original was deleted or left empty.
                If Not (update Is Nothing) Then update.Close() : File.Delete(settingspath)
                ' Restores the copy only when it exists and the settings file is gone, so a
                ' readable original is never overwritten. The application then exits.
                If File.Exists(Environment.CurrentDirectory & "\temp.cfg") And Not File.Exists(settingspath) Then File.Move(Environment.CurrentDirectory & "\temp.cfg", settingspath)
                MsgBox("The use settings file could not be accessed!", MsgBoxStyle.Critical, "Error!")
                System.Windows.Forms.Application.Exit()
                Exit Sub
            End Try

            fs = New StreamWriter(update)
            Dim str As String
            Dim sr As New StreamReader(last)

            ' Copies lines, blank ones too, up to the "/last update" marker or the end of the file,
            ' where ReadLine returns Nothing.
            str = sr.ReadLine()
            While Not (str Is Nothing) And str <> "/last update"
                fs.WriteLine(str)
                fs.Flush()
                str = sr.ReadLine()
            End While

            ' If the marker was never found, str is Nothing here. WriteLine then writes an empty
            ' line, and the date is appended at the end of the file.
            fs.WriteLine(str)
            fs.Flush()
            fs.WriteLine(dateUpdate)
            fs.Flush()
            str = sr.ReadLine()
            ' Skips the old date, up to the next "/" line or the end of the file.
            While Not (str Is Nothing OrElse str.StartsWith("/")) : str = sr.ReadLine() : End While
            ' Copies the rest of the file, starting with that "/" line.
            While Not (str Is Nothing)
                fs.WriteLine(str)
                fs.Flush()
                str = sr.ReadLine()
            End While

            ' Each WriteLine was flushed, so closing the underlying stream keeps everything that
            ' was written.
            update.Close()
            last.Close()

            ' The temporary copy is removed only after a complete rewrite. If the copy loops
            ' throw, the outer Catch reports the error and temp.cfg stays in place.
            System.IO.File.Delete(Environment.CurrentDirectory & "\temp.cfg")
        Catch ex As Exception
            Dim er As New ErrReport(ex)
            er.ShowDialog(Me)
            If er.getResult = DialogResult.Yes Then
                senderr(er.GetQuerry)
            End If

        End Try

    End Sub


    ''' <summary>
    ''' Loads the current engine's Motor row and opens its first page in AxWebBrowser2, with page
    ''' counting starting at 1. NrOfPages comes from the Pagenum column.
    ''' </summary>
    Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button.Click
        Try

            Dim SelectCMD As String
            Dim OleDbApp As OleDbDataAdapter = New OleDbDataAdapter
            Dim MyDs As DataSet
            MyDs = New DataSet
            SelectCMD = "SELECT  EngineName, Guide, Firstpg, Pagenum, Succesmsg, Lastpg FROM Motor WHERE ID = " & IDMorCurrent
            Dim OleCmd As OleDbCommand = New OleDbCommand(SelectCMD, DBMotoare)
            OleDbApp.SelectCommand = OleCmd
            OleDbApp.Fill(MyDs)
            enginename = MyDs.Tables(0).Rows(0).Item(0)
            setSBText(enginename)
            firstp = MyDs.Tables(0).Rows(0).Item(2)
            NrOfPages = MyDs.Tables(0).Rows(0).Item(3)
            AxWebBrowser2.Navigate(firstp)
            CurentPage = 1
            ' The status text was just set to the engine name, so oldSBText keeps the engine name.
            ' MouseLeave then restores the name rather than the "Registering" message.
            oldSBText = getSBText()
            setSBText("Registering to " & oldSBText & "...")

        Catch ex As Exception
            Dim er As New ErrReport(ex)
            er.ShowDialog(Me)
            If er.getResult = DialogResult.Yes Then
                senderr(er.GetQuerry)
            End If
        End Try
    End Sub

    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
        configPnlHide()
        hideallConfg()
        Me.BackgroundImage = sBMP
        choicePnlShow()
        HelpPnlShow()
    End Sub

    ''' <summary>
    ''' Only clears the flag and shows a status message. Button15 reads the flag after receive_file
    ''' returns.
    ''' </summary>
    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        stopbt = False
        AutSt.Text = "Update stopped by user..."

    End Sub

    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        hideallConfg()
        prselpanShow()
    End Sub

    ''' <summary>
    ''' Restores the text saved by the matching MouseEnter handler below, which stores the current
    ''' status text in oldSBText before showing its hint.
    ''' </summary>
    Private Sub Button2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.MouseLeave, Button6.MouseLeave, Button7.MouseLeave, Button11.MouseLeave, Button12.MouseLeave, Button13.MouseLeave
        setSBText(oldSBText)
    End Sub

    Private Sub Button1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.MouseEnter
        oldSBText = getSBText()
        setSBText("Exit the application...")
    End Sub

    Private Sub Button6_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.MouseEnter
        oldSBText = getSBText()
        setSBText("Exit the application...")
    End Sub

    Private Sub Button7_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.MouseEnter
        oldSBText = getSBText()
        setSBText("Proceed to next engine when finish...")
    End Sub

    Private Sub Button11_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button11.MouseEnter
        oldSBText = getSBText()
        setSBText("Proceed to MainForm...")
    End Sub

    Private Sub Button12_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button12.MouseEnter
        oldSBText = getSBText()
        setSBText("Proceed to next engine when finish...")
    End Sub

    Private Sub Button13_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button13.MouseEnter
        oldSBText = getSBText()
        setSBText("Return to mainform...")
    End Sub
#End Region
End Class
End Namespace
