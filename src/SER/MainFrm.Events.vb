' Event handlers for the main form cover a search-engine registration workflow. Load brings in the
' background images and help texts, reads the settings from user.cfg, and then shows either the
' configuration panel or the help and choice panels, depending on Autentificare. MotoareLv is
' filled from the Motor table when regPnl becomes visible or RtCB changes, and selecting an engine
' puts its Description into RichTextBox1. Each DocumentComplete of AxWebBrowser2 fills one page of
' the engine's web form from the TabPage1 controls, then triggers that page's next step and
' advances CurentPage until it passes NrOfPages. Failures go through ErrReport and are sent with
' senderr only when the user answers Yes.
Imports System.IO
Imports System.Drawing.Printing
Imports mshtml
Namespace SER
Partial Public Class MainFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The order matters: images, labels and the connection string come first, then the settings,
    ''' and Autentificare runs only after every setting has been read. An exception at any step
    ''' jumps to the handler below and skips the remaining steps, including authentication.
    ''' </summary>
    Private Sub MainFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The bitmaps load from the images folder beside the executable, so a missing file
            ' throws and aborts the rest of Load.
            sBMP = New Bitmap(Path.Combine(Application.StartupPath, "images", "sBMP.jpg"))
            bBMP = New Bitmap(Path.Combine(Application.StartupPath, "images", "bBMP.jpg"))
            cBMP = New Bitmap(Path.Combine(Application.StartupPath, "images", "cBMP.jpg"))
            Me.BackgroundImage = sBMP
            Label23.Text = "UPDATE:" & vbCrLf & "           If you press the update button, the program will connect to the SER Server and retrieve an update for the local search engines list. In the update window the following information will be displayed: status of the connection, number of updates retrieved from server, the beginning/ending time for the update and the elapsed time."
            Label22.Text = "REGISTER:" & vbCrLf & "           Here you can select the engines that you want to register your desired site. If you select an engine from the list, a brief description will be available in the bottom panel."
            Label24.Text = "CONFIGURATION:" & vbCrLf & "           Press this button to access the program options. The options are Profile Selection, Profile Administrator, Timout Settings, Connection Settings."
            Label25.Text = "PROFILE SELECTION:" & vbCrLf & "           You can select the user/site profile which can be defined in the profile administrator dialog. Also you can set the default settings for the next time."
            Label26.Text = "PROFILE ADMINISTRATOR:" & vbCrLf & "            There are 2 profiles types for users and for the sites. You can add/modify/delete profiles for both options."
            Label27.Text = "TIMEOUT SETTINGS:" & vbCrLf & "            Here insert the timeout value for the network connection. You should leave this particular value untouched. The default value is set to 3000 miliseconds."
            Label28.Text = "CONNECTION SETTINGS:" & vbCrLf & "            Write the user and password provided by the producer. The connection to the server can be tested."
            DBMotoare.ConnectionString = DBMotoareConnStr

            ' Setting the index raises RtCB_SelectedIndexChanged, but that handler queries the
            ' database only while regPnl is visible.
            RtCB.SelectedIndex = 0

            ' Each setting is read from user.cfg in the startup folder under its slash-prefixed
            ' key.
            Cfgedit.Read(Application.StartupPath & "\user.cfg", "/serverport", serverport)
            Cfgedit.Read(Application.StartupPath & "\user.cfg", "/serverip", serverIP)
            Cfgedit.Read(Application.StartupPath & "\user.cfg", "/default site", SprofileID)
            Cfgedit.Read(Application.StartupPath & "\user.cfg", "/timeout", defaultTimeout)
            Cfgedit.Read(Application.StartupPath & "\user.cfg", "/default user", UprofileID)
            Cfgedit.Read(Application.StartupPath & "\user.cfg", "/last update", LastUpDate)
            Cfgedit.Read(Application.StartupPath & "\user.cfg", "/connection user", ConUser)
            Cfgedit.Read(Application.StartupPath & "\user.cfg", "/connection pass", ConPass)


            ' Both panels are hidden so that only the branch below decides which one appears.
            listpan.Visible = False
            chpan.Visible = False
            ' When authentication fails, the configuration panel opens so the connection settings
            ' can be changed. On success, the help and choice panels open instead.
            If Autentificare() = False Then
                MessageBox.Show("Authentification error.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Call cfgpanShow()
            Else
                Call HelpPnlShow()
                Call choicePnlShow()
            End If

        Catch ex As Exception

            ' Each handler in this form reports errors the same way: a modal ErrReport, and the
            ' query text is sent only when the result is Yes.
            Dim err As New ErrReport(ex)

            Call err.ShowDialog(Me)
            If err.getResult = DialogResult.Yes Then
                senderr(err.GetQuerry)
            End If

        End Try

    End Sub
    ''' <summary>
    ''' Scans user.cfg for a line starting with "/timeout" and parses the line after it. With the
    ''' lines "/timeout" and "3000", defaultTimeout becomes 3000. If the key is missing, or the
    ''' value is not an integer, defaultTimeout keeps its previous value.
    ''' </summary>
    Sub ReadTimeout()
        Dim fs As FileStream
        Try
            fs = File.OpenRead(Application.StartupPath & "\user.cfg")
        Catch Ex As Exception
            MsgBox("The user settings file could not be accessed!", MsgBoxStyle.Critical, "Eroare!")
            ' Application.Exit does not stop the method, so Exit Sub is needed to keep execution
            ' away from the unopened stream.
            Application.Exit()
            Exit Sub
        End Try
        Dim sr As New StreamReader(fs)
        Dim s As String = sr.ReadLine
        While Not (s Is Nothing) AndAlso Not s.StartsWith("/timeout")
            s = sr.ReadLine
        End While
        ' The value sits on the line after its key. If the key was never found, this read returns
        ' Nothing, which the check below skips.
        s = sr.ReadLine
        Try
            If Not (s Is Nothing) Then defaultTimeout = CType(s, Integer)
        Catch Ex As Exception
        End Try
        ' Only the parse is guarded, so a read error would leave this stream open.
        fs.Close()
    End Sub
    ''' <summary>
    ''' Closing the form needs a Yes. Otherwise e.Cancel keeps the form open.
    ''' </summary>
    Private Sub MainFrm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Try
            If MessageBox.Show("Are you sure you want to exit?", "Confirm exit", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                ' "16_|" is sent to the server and the client disconnected only while the TCP
                ' client is connected.
                If TcpClient1.Connected Then
                    TcpClient1.Socket.WriteLn("16_|")
                    TcpClient1.Disconnect()
                End If
                ' The main form closing ends Application.Run, so the program ends here. Calling
                ' Application.Exit as well would raise Closing again and ask a second time.
            Else

                e.Cancel = True
            End If
        Catch ex As Exception

            Dim err As New ErrReport(ex)

            Call err.ShowDialog(Me)
            If err.getResult = DialogResult.Yes Then
                senderr(err.GetQuerry)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Fires after every page load. Each time CurentPage is at most NrOfPages, one page is filled
    ''' and submitted. With NrOfPages = 2 and CurentPage = 1, the first load fills page 1 and
    ''' advances to 2, the second fills page 2 and advances to 3, and the third reports completion.
    ''' </summary>
    Private Sub AxWebBrowser2_DocumentComplete(ByVal sender As System.Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent) Handles AxWebBrowser2.DocumentComplete
        ' Declared outside the Try so the error report can name the last component read.
        Dim Indexcomp As String
        Try
            Dim doc As HTMLDocument = AxWebBrowser2.Document
            AxWebBrowser2.Parent = TabPage1
            Dim currentCount As Integer
            Dim querry As String
            Dim ConcCompOb As String
            Dim CompType As String
            If (CurentPage <= NrOfPages) Then
                Dim DBMotoareAdapter2 As New OleDb.OleDbDataAdapter
                Dim DBMotoareDS2 As New DataSet
                ' Selects the TabPage1 controls whose Tag is "forpage_" plus the current page
                ' number. Their names starting with "cm_" carry a Components ID, so "cm_42" on
                ' page 1 looks up ID 42 for the engine IDMorCurrent.
                For currentCount = 0 To Me.TabPage1.Controls.Count - 1
                    If Not (Me.TabPage1.Controls.Item(currentCount).Tag Is Nothing) AndAlso CType(TabPage1.Controls.Item(currentCount).Tag, String).ToLower = "forpage_" & CurentPage Then
                        If TabPage1.Controls.Item(currentCount).Name.ToLower.StartsWith("cm_") Then
                            ConcCompOb = "SELECT * FROM Components WHERE ID_Motor = " & IDMorCurrent & " AND ID = " & TabPage1.Controls.Item(currentCount).Name.ToLower.Replace("cm_", "")
                            Dim DBMotoareCmd2 As New OleDb.OleDbCommand(ConcCompOb, Me.DBMotoare)
                            DBMotoareAdapter2.SelectCommand = DBMotoareCmd2
                            ' The data set is cleared before each fill so Rows(0) is this
                            ' component's row. An empty result makes Rows(0) throw, which abandons
                            ' the whole page.
                            DBMotoareDS2.Clear()
                            DBMotoareAdapter2.Fill(DBMotoareDS2)
                            Indexcomp = DBMotoareDS2.Tables(0).Rows(0).Item("Indexcomp")
                            ' CompType chooses both the HTML element class and the WinForms
                            ' control type. The element is looked up in doc.all by Indexcomp. A
                            ' control of the wrong type throws a cast error, and an unlisted
                            ' CompType sets nothing.
                            Select Case CType(DBMotoareDS2.Tables(0).Rows(0).Item("CompType"), String).ToLower
                                Case "text"
                                    CType(doc.all.item(DBMotoareDS2.Tables(0).Rows(0).Item("Indexcomp")), HTMLInputElementClass).value = CType(TabPage1.Controls.Item(currentCount), TextBox).Text
                                Case "checkbox"
                                    CType(doc.all.item(DBMotoareDS2.Tables(0).Rows(0).Item("Indexcomp")), HTMLInputElementClass).checked = CType(TabPage1.Controls.Item(currentCount), CheckBox).Checked
                                Case "textarea"
                                    CType(doc.all.item(DBMotoareDS2.Tables(0).Rows(0).Item("Indexcomp")), HTMLTextAreaElementClass).value = CType(TabPage1.Controls.Item(currentCount), RichTextBox).Text
                                Case "combobox"
                                    CType(doc.all.item(DBMotoareDS2.Tables(0).Rows(0).Item("Indexcomp")), HTMLSelectElementClass).value = CType(TabPage1.Controls.Item(currentCount), ComboBox).Text
                                Case "radiobutton"
                                    CType(doc.all.item(DBMotoareDS2.Tables(0).Rows(0).Item("Indexcomp")), HTMLInputElementClass).checked = CType(TabPage1.Controls.Item(currentCount), RadioButton).Checked
                            End Select
                        End If
                    End If
                Next
                ' Finds the component with a non-empty NextpgBut on this page, which tells how to
                ' move past it. Only the first matching row is used.
                querry = "SELECT * FROM Components WHERE ID_Motor = " & IDMorCurrent & " AND Nrpag = " & CurentPage & " AND NextpgBut <> ''"

                Dim DBMotoareCmd As New OleDb.OleDbCommand(querry, Me.DBMotoare)
                ' Execution continues after a failed fill here, so the Rows(0) read below can fail
                ' as well, and the outer handler then reports a second time.
                Try
                    DBMotoareAdapter2.SelectCommand = DBMotoareCmd
                    DBMotoareDS2.Clear()
                    DBMotoareAdapter2.Fill(DBMotoareDS2)
                Catch ex As Exception

                    Dim err As New ErrReport(ex)

                    Call err.ShowDialog(Me)
                    If err.getResult = DialogResult.Yes Then
                        senderr(err.GetQuerry)
                    End If
                End Try

                ' "form" submits the first form, and "formp" forces the third form to post before
                ' submitting it. "button" and "link" click the element named by Indexcomp. Any
                ' other value triggers nothing, yet CurentPage still advances.
                CompType = DBMotoareDS2.Tables(0).Rows(0).Item("CompType")
                Select Case CompType.ToLower
                    Case "form"
                        CType(doc.forms.item(0), HTMLFormElementClass).submit()
                    Case "formp"
                        CType(doc.forms.item(2), HTMLFormElementClass).method = "post"
                        CType(doc.forms.item(2), HTMLFormElementClass).submit()
                    Case "button"
                        CType(doc.all.item(DBMotoareDS2.Tables(0).Rows(0).Item("Indexcomp")), HTMLInputElementClass).click()
                    Case "link"
                        CType(doc.all.item(DBMotoareDS2.Tables(0).Rows(0).Item("Indexcomp")), HTMLAnchorElementClass).click()
                End Select
                ' The counter moves on before the next page loads, so the next DocumentComplete
                ' fills the following page.
                CurentPage = CurentPage + 1
            Else
                setSBText("Registration completed." & CurentPage)
            End If
        Catch ex As Exception

            Dim err As New ErrReport(ex)

            Call err.ShowDialog(Me)
            If err.getResult = DialogResult.Yes Then
                ' "not available" in the report text is replaced with the engine ID and the last
                ' Indexcomp. The Indexcomp part is empty if the failure came before any component
                ' was read.
                senderr(err.GetQuerry.Replace("not available", "IdEngine=" & IDMorCurrent & "IDComponent=" & Indexcomp))
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Reloads MotoareLv for the selected engine type while regPnl is visible. Unlike
    ''' regPnl_VisibleChanged, this uses SELECT *, so column indexes 1, 2 and 5 depend on the Motor
    ''' table's own column order. MotoareLv_SelectedIndexChanged reads sub-item 1 as the engine ID.
    ''' </summary>
    Private Sub RtCB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RtCB.SelectedIndexChanged
        Try
            If regPnl.Visible = True Then
                Dim i As Integer
                RichTextBox1.Text = ""

                DBMotoare.ConnectionString = DBMotoareConnStr


                Me.setSBText("Loading data from database. Please wait...")
                DBMotoareAdapter.SelectCommand.Connection = Me.DBMotoare

                ' An item other than "Browser" or "Direct" leaves the previous CommandText in
                ' place.
                Select Case RtCB.SelectedItem
                    Case "Browser"
                        DBMotoareAdapter.SelectCommand.CommandText = "Select * from Motor where EngineType = False"
                    Case "Direct"
                        DBMotoareAdapter.SelectCommand.CommandText = "Select * from Motor where EngineType = True"
                End Select
                Try
                    ' Both are cleared before the fill so rows from the previous engine type do
                    ' not accumulate.
                    DBMotoareDS.Clear()
                    MotoareLv.Items.Clear()
                    DBMotoareAdapter.Fill(DBMotoareDS)
                    For i = 0 To DBMotoareDS.Tables(0).Rows.Count - 1
                        Dim it As New ListViewItem
                        it.Text = DBMotoareDS.Tables(0).Rows(i).Item(1)
                        it.SubItems.Add(DBMotoareDS.Tables(0).Rows(i).Item(2))
                        it.SubItems.Add(DBMotoareDS.Tables(0).Rows(i).Item(5))
                        MotoareLv.Items.Add(it)

                    Next
                    ' Selecting the first item raises MotoareLv_SelectedIndexChanged, which loads
                    ' its description.
                    If MotoareLv.Items.Count > 0 Then MotoareLv.Items(0).Selected = True
                    MotoareLv.Refresh()
                Catch ex As Exception

                    Dim err As New ErrReport(ex)

                    Call err.ShowDialog(Me)
                    If err.getResult = DialogResult.Yes Then
                        senderr(err.GetQuerry)
                    End If
                End Try
            End If
        Catch ex As Exception

            Dim err As New ErrReport(ex)

            Call err.ShowDialog(Me)
            If err.getResult = DialogResult.Yes Then
                senderr(err.GetQuerry)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Label11 serves as the form's status line.
    ''' </summary>
    Private Sub setSBText(ByVal Text As String)

        Label11.Text = Text
    End Sub
    Private Function getSBText() As String
        Return Label11.Text
    End Function

    ''' <summary>
    ''' Runs only when the panel becomes visible. It uses the same indexes as the RtCB handler,
    ''' which here map to EngineName, ID and Firstpg.
    ''' </summary>
    Private Sub regPnl_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles regPnl.VisibleChanged
        Try
            If regPnl.Visible = True Then
                Dim i As Integer
                RichTextBox1.Text = ""

                DBMotoare.ConnectionString = DBMotoareConnStr


                Me.setSBText("Loading data from database. Please wait...")
                DBMotoareAdapter.SelectCommand.Connection = Me.DBMotoare
                ' The WHERE clause is completed by the branch below. For any other RtCB item the
                ' command ends at "=" and the fill fails into the inner handler.
                DBMotoareAdapter.SelectCommand.CommandText = "SELECT Description, EngineName, ID, EngineType, Guide, Firstpg FROM Motor WHERE EngineType = "
                Select Case RtCB.SelectedItem
                    Case "Browser"
                        DBMotoareAdapter.SelectCommand.CommandText &= "False"
                    Case "Direct"
                        DBMotoareAdapter.SelectCommand.CommandText &= "True"
                End Select
                Try
                    DBMotoareDS.Clear()
                    MotoareLv.Items.Clear()

                    DBMotoareAdapter.Fill(DBMotoareDS)
                    For i = 0 To DBMotoareDS.Tables(0).Rows.Count - 1
                        Dim it As New ListViewItem
                        it.Text = DBMotoareDS.Tables(0).Rows(i).Item(1)
                        it.SubItems.Add(DBMotoareDS.Tables(0).Rows(i).Item(2))
                        it.SubItems.Add(DBMotoareDS.Tables(0).Rows(i).Item(5))
                        MotoareLv.Items.Add(it)

                    Next
                    If MotoareLv.Items.Count > 0 Then MotoareLv.Items(0).Selected = True
                    MotoareLv.Refresh()
                Catch ex As Exception

                    Dim err As New ErrReport(ex)

                    Call err.ShowDialog(Me)
                    If err.getResult = DialogResult.Yes Then
                        senderr(err.GetQuerry)
                    End If
                End Try
            End If
        Catch ex As Exception

            Dim err As New ErrReport(ex)

            Call err.ShowDialog(Me)
            If err.getResult = DialogResult.Yes Then
                senderr(err.GetQuerry)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The count check is needed because the event also fires when the selection is removed, for
    ''' example by Items.Clear.
    ''' </summary>
    Private Sub MotoareLv_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MotoareLv.SelectedIndexChanged
        Try
            If Me.MotoareLv.SelectedItems.Count > 0 Then


                Try

                    setSBText(Me.MotoareLv.SelectedItems(0).Text)
                    Dim DBMotoareAdapter2 As New OleDb.OleDbDataAdapter
                    ' The ID comes from sub-item 1, so an item with ID 7 queries WHERE ID = 7.
                    Dim querry As String = "SELECT Description,  EngineType FROM Motor WHERE ID = " & Me.MotoareLv.SelectedItems(0).SubItems(1).Text

                    Dim DBMotoareCmd As New OleDb.OleDbCommand(querry, Me.DBMotoare)
                    DBMotoareAdapter2.SelectCommand = DBMotoareCmd
                    ' DataSet1 is cleared so Rows(0) belongs to this engine. If no row matches,
                    ' Rows(0) throws into the inner handler.
                    Me.DataSet1.Clear()

                    DBMotoareAdapter2.Fill(DataSet1)
                    Me.RichTextBox1.Text = Me.DataSet1.Tables(0).Rows(0).Item(0)
                Catch ex As Exception

                    Dim err As New ErrReport(ex)

                    Call err.ShowDialog(Me)
                    If err.getResult = DialogResult.Yes Then
                        senderr(err.GetQuerry)
                    End If

                End Try

            End If
        Catch ex As Exception

            Dim err As New ErrReport(ex)

            Call err.ShowDialog(Me)
            If err.getResult = DialogResult.Yes Then
                senderr(err.GetQuerry)
            End If
        End Try

    End Sub
End Class
End Namespace
