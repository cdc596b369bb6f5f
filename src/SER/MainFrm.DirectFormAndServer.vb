Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Math
Namespace SER
Partial Public Class MainFrm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


#End Region

    ''' <summary>
    ''' Rebuilds TabPage1 with one input row per component of the engine IDMorCurrent, prefilled
    ''' from the site profile SprofileID and the user profile UprofileID. Each input is named
    ''' "cm_&lt;ID&gt;" and tagged "forpage_&lt;NrPag&gt;", and AxWebBrowser2_DocumentComplete later
    ''' reads those two values to find the component row and the page the input belongs to.
    ''' </summary>
    Private Sub populateTabCtrl()
        Try

            Dim i As Integer
            Dim drl As OleDbDataReader
            Dim DBMotoareCmd As OleDbCommand
            Dim DBMotoareDapr As OleDbDataAdapter
            Dim DBMotoareds As DataSet
            Dim msql As String
            Dim DBMotoareconn As OleDbConnection
            Dim sitelink As String
            Dim stitle As String
            Dim sdescription As String
            Dim skeywords As String
            Dim scomments As String
            Dim uname As String
            Dim usurname As String
            Dim uemail As String
            Dim ucountry As String
            Dim usp As String
            Dim uaddress As String
            Dim uoccupation As String
            Dim utelephone As String




            DBMotoareDapr = New OleDbDataAdapter
            DBMotoareds = New DataSet
            ' The columns read later are Purpose (which profile value to prefill), CompType (which
            ' control to build), Caption, ID, NrPag and Other (combobox options).
            msql = "SELECT Caption, Category, CompType, ID, Name, Nextpgbut, Purpose, NrPag, Other FROM Components Where ID_Motor = " + Me.IDMorCurrent
            DBMotoare.ConnectionString = DBMotoareConnStr


            DBMotoareCmd = New OleDbCommand(msql, DBMotoare)
            DBMotoareDapr.SelectCommand = DBMotoareCmd

            ' Fill opens DBMotoare if it is closed and closes it again afterwards, so no explicit
            ' Open is needed here.
            DBMotoareDapr.Fill(DBMotoareds)
            ' Cleared first so that inputs from an earlier engine do not remain in the tab or get
            ' matched by their "forpage_" tags.
            TabPage1.Controls.Clear()

            ' counterx is the running top of the next row. Each row pushes it down by one
            ' control's height plus 5 pixels.
            Dim counterx As Integer = 10
            ' Counts only the components that got a control. A row with an unknown CompType is not
            ' counted.
            Me.NrofComponents = 0

            ' The same command object is reused for both profile queries, but on its own
            ' connection DBMotoareconn instead of DBMotoare.
            DBMotoareCmd.CommandText = "SELECT Link,Title,Description, Keywords,Comments FROM SProfile WHERE SID = " + Me.SprofileID

            DBMotoareconn = New OleDbConnection
            DBMotoareconn.ConnectionString = DBMotoareConnStr

            DBMotoareCmd.Connection = DBMotoareconn
            DBMotoareconn.Open()


            drl = DBMotoareCmd.ExecuteReader
            ' If several profile rows match, the last one wins. If none match, every site value
            ' stays Nothing and the matching inputs start empty.
            While drl.Read
                'sitelink, stitle, sdescription, skeywords, scomments
                If drl.IsDBNull(0) Then
                    sitelink = Nothing
                Else
                    sitelink = drl.GetString(0)
                End If

                If drl.IsDBNull(1) Then
                    stitle = Nothing
                Else
                    stitle = drl.GetString(1)
                End If

                If drl.IsDBNull(2) Then
                    sdescription = Nothing
                Else
                    sdescription = drl.GetString(2)
                End If

                If drl.IsDBNull(3) Then
                    skeywords = Nothing
                Else
                    skeywords = drl.GetString(3)
                End If

                If drl.IsDBNull(4) Then
                    scomments = Nothing
                Else
                    scomments = drl.GetString(4)
                End If


            End While

            DBMotoareCmd.Connection.Close()
            ' CName is selected but only the first eight columns are read.
            DBMotoareCmd.CommandText = "SELECT Name, Surname, Email, Country, SP, Address, Occupation, Telephone,CName FROM UProfile WHERE UID = " + Me.UprofileID
            DBMotoareCmd.Connection.Open()
            drl = DBMotoareCmd.ExecuteReader
            While drl.Read
                ' If() evaluates only the chosen branch, so GetString runs only when the column is
                ' not null.
                uname = If(drl.IsDBNull(0), Nothing, drl.GetString(0))
                usurname = If(drl.IsDBNull(1), Nothing, drl.GetString(1))
                uemail = If(drl.IsDBNull(2), Nothing, drl.GetString(2))
                ucountry = If(drl.IsDBNull(3), Nothing, drl.GetString(3))
                usp = If(drl.IsDBNull(4), Nothing, drl.GetString(4))
                uaddress = If(drl.IsDBNull(5), Nothing, drl.GetString(5))
                uoccupation = If(drl.IsDBNull(6), Nothing, drl.GetString(6))
                utelephone = If(drl.IsDBNull(7), Nothing, drl.GetString(7))
            End While

            drl.Close()
            DBMotoareconn.Close()


            Dim ccVal As String
            ccVal = Nothing

            ' For each component row, Purpose picks the prefill value and CompType picks the
            ' control.
            For i = 0 To DBMotoareds.Tables(0).Rows.Count - 1

                ' Both sides are lowercased, so the match ignores case. For example, a Purpose of
                ' "EMAIL" takes uemail. Any other Purpose leaves the input empty. A null Purpose
                ' makes the CType throw into the Catch, and this stops the build with the rows
                ' made so far still in place.
                Select Case CType(DBMotoareds.Tables(0).Rows.Item(i)("Purpose"), String).ToLower

                    Case "Title".ToLower
                        ccVal = stitle

                    Case "Link".ToLower

                        ccVal = sitelink

                    Case "Description".ToLower

                        ccVal = sdescription

                    Case "Keywords".ToLower

                        ccVal = skeywords

                    Case "Comments".ToLower

                        ccVal = scomments

                    Case "Name".ToLower

                        ccVal = uname

                    Case "Surname".ToLower

                        ccVal = usurname

                    Case "Email".ToLower

                        ccVal = uemail

                    Case "Country".ToLower

                        ccVal = ucountry

                    Case "SP".ToLower

                        ccVal = usp

                    Case "Address".ToLower

                        ccVal = uaddress

                    Case "Occupation".ToLower

                        ccVal = uoccupation

                    Case "Telephone".ToLower

                        ccVal = utelephone

                    Case Else

                        ccVal = Nothing

                End Select

                ' Only these five types produce controls. Any other CompType adds nothing and
                ' moves counterx by nothing.
                Select Case CType(DBMotoareds.Tables(0).Rows.Item(i)("CompType"), String).ToLower


                    Case "text"
                        Dim lbl As New Windows.Forms.Label

                        lbl.Location = New Point(10, counterx)

                        Dim captiontext As String
                        captiontext = CType(DBMotoareds.Tables(0).Rows.Item(i)("Caption"), String)

                        Dim mytooltip As New System.Windows.Forms.ToolTip
                        ' Captions longer than 18 characters keep their first 18 and gain "...",
                        ' and the full caption goes to the tooltip. For example, a 25-character
                        ' caption becomes Remove(18, 7) plus "...", 21 characters shown.
                        If captiontext.Length > 18 Then
                            lbl.Text = captiontext.Remove(18, captiontext.Length - 18) & "..."
                            mytooltip.SetToolTip(lbl, captiontext)
                        Else
                            lbl.Text = captiontext
                        End If
                        lbl.AutoSize = True

                        TabPage1.Controls.Add(lbl)
                        Me.NrofComponents = Me.NrofComponents + 1

                        Dim texttext As New Windows.Forms.TextBox
                        ' Every input starts at Label1's width plus 30, so the inputs line up in
                        ' one column whatever the auto-sized caption label's width is.
                        texttext.Location = New Point(10 + Me.Label1.Size.Width + 20, counterx)
                        texttext.Width = 200
                        ' The "cm_" name and the "forpage_" tag are the only link from this
                        ' control back to its Components row and its page.
                        texttext.Name = "cm_" & DBMotoareds.Tables(0).Rows.Item(i)("ID")
                        texttext.Text = ccVal
                        texttext.BorderStyle = BorderStyle.FixedSingle
                        texttext.Tag = "forpage_" & DBMotoareds.Tables(0).Rows.Item(i)("NrPag")
                        TabPage1.Controls.Add(texttext)

                        ' A text row advances by the label's height, while a textarea row advances
                        ' by the rich text box's height.
                        counterx = counterx + lbl.Height + 5

                        mytooltip.SetToolTip(texttext, captiontext)

                    Case "textarea"

                        '------------ textarea

                        Dim lbl As New Windows.Forms.Label
                        lbl.Location = New Point(10, counterx)
                        Dim captiontext As String
                        captiontext = CType(DBMotoareds.Tables(0).Rows.Item(i)("Caption"), String)
                        Dim mytooltip As New System.Windows.Forms.ToolTip
                        If captiontext.Length > 18 Then
                            lbl.Text = captiontext.Remove(18, captiontext.Length - 18) & "..."
                            mytooltip.SetToolTip(lbl, captiontext)
                        Else
                            lbl.Text = captiontext
                        End If
                        lbl.AutoSize = True

                        TabPage1.Controls.Add(lbl)
                        Me.NrofComponents = Me.NrofComponents + 1

                        Dim richtexttext As New Windows.Forms.RichTextBox
                        richtexttext.Location = New Point(10 + Me.Label1.Size.Width + 20, counterx)
                        richtexttext.Width = 200
                        richtexttext.Text = ccVal
                        richtexttext.Name = "cm_" & DBMotoareds.Tables(0).Rows.Item(i)("ID")
                        richtexttext.Tag = "forpage_" & DBMotoareds.Tables(0).Rows.Item(i)("NrPag")
                        TabPage1.Controls.Add(richtexttext)
                        counterx = counterx + richtexttext.Height + 5

                        mytooltip.SetToolTip(richtexttext, captiontext)
                    ' A checkbox has no separate label: the caption is its own text, and it is as
                    ' wide as DirectPnl minus 30. ccVal is not applied, so it always starts
                    ' unchecked.
                    Case "checkbox"
                        Dim checkboxtext As New Windows.Forms.CheckBox
                        checkboxtext.Location = New Point(10, counterx)
                        checkboxtext.Size = New Size(Me.DirectPnl.Width - 30, checkboxtext.Size.Height)
                        checkboxtext.Text = CType(DBMotoareds.Tables(0).Rows.Item(i)("Caption"), String)
                        checkboxtext.Name = "cm_" & DBMotoareds.Tables(0).Rows.Item(i)("ID")
                        checkboxtext.Tag = "forpage_" & DBMotoareds.Tables(0).Rows.Item(i)("NrPag")
                        checkboxtext.FlatStyle = FlatStyle.Flat
                        counterx = counterx + checkboxtext.Height + 5
                        TabPage1.Controls.Add(checkboxtext)
                        Me.NrofComponents = Me.NrofComponents + 1
                    ' The combobox's options come from the Other column, so ccVal is not applied
                    ' here.
                    Case "combobox"
                        Dim lbl As New Windows.Forms.Label
                        lbl.Location = New Point(10, counterx)
                        Dim captiontext As String
                        captiontext = CType(DBMotoareds.Tables(0).Rows.Item(i)("Caption"), String)
                        Dim mytooltip As New System.Windows.Forms.ToolTip
                        If captiontext.Length > 18 Then
                            lbl.Text = captiontext.Remove(18, captiontext.Length - 18) & "..."
                            mytooltip.SetToolTip(lbl, captiontext)
                        Else
                            lbl.Text = captiontext
                        End If
                        lbl.AutoSize = True


                        Dim combotext As New Windows.Forms.ComboBox
                        combotext.Location = New Point(10 + Me.Label1.Size.Width + 20, counterx)
                        combotext.Width = 200
                        combotext.DropDownStyle = ComboBoxStyle.DropDownList
                        ' popcb fills the list and preselects the first option. A null Other makes
                        ' the CType throw before popcb runs.
                        popcb(CType(DBMotoareds.Tables(0).Rows.Item(i)("Other"), String), combotext)
                        combotext.Name = "cm_" & DBMotoareds.Tables(0).Rows.Item(i)("ID")
                        combotext.Tag = "forpage_" & DBMotoareds.Tables(0).Rows.Item(i)("NrPag")
                        counterx = counterx + combotext.Height + 5
                        TabPage1.Controls.Add(lbl)
                        TabPage1.Controls.Add(combotext)
                        mytooltip.SetToolTip(combotext, captiontext)
                        Me.NrofComponents = Me.NrofComponents + 1

                    ' All radio buttons sit directly in TabPage1, so WinForms treats them as one
                    ' group: checking one unchecks every other.
                    Case "radiobutton"
                        Dim lblforrb As New Windows.Forms.Label

                        lblforrb.Location = New Point(10, counterx)

                        Dim captiontext As String
                        captiontext = CType(DBMotoareds.Tables(0).Rows.Item(i)("Caption"), String)

                        Dim mytooltip As New System.Windows.Forms.ToolTip
                        If captiontext.Length > 18 Then
                            lblforrb.Text = captiontext.Remove(18, captiontext.Length - 18) & "..."
                            mytooltip.SetToolTip(lblforrb, captiontext)
                        Else
                            lblforrb.Text = captiontext
                        End If
                        lblforrb.AutoSize = True
                        Dim radiobuton As New Windows.Forms.RadioButton

                        radiobuton.Location = New Point(10 + Me.Label1.Size.Width + 20, counterx)
                        radiobuton.Width = 200
                        radiobuton.Name = "cm_" & DBMotoareds.Tables(0).Rows.Item(i)("ID")
                        radiobuton.Tag = "forpage_" & DBMotoareds.Tables(0).Rows.Item(i)("NrPag")
                        counterx = counterx + radiobuton.Height + 5
                        TabPage1.Controls.Add(lblforrb)
                        TabPage1.Controls.Add(radiobuton)
                        mytooltip.SetToolTip(radiobuton, captiontext)

                        Me.NrofComponents = Me.NrofComponents + 1
                End Select

            Next

            ' The Register button is moved into TabPage1 under the last row and centered on
            ' DirectPnl's width. For example, a width of 400 and a button of 90 give x = 200 − 45
            ' = 155. Int truncates the halves.
            Me.Button.Parent = Me.TabPage1
            Me.Button.Text = "Register"
            Me.Button.Name = "register"
            Me.Button.Location = New Point(Int(Me.DirectPnl.Size.Width / 2) - Int(Me.Button.Size.Width / 2), counterx + 5)

            Me.Button.FlatStyle = FlatStyle.Flat
            Me.Button.ImageList = Me.cnbIMG
            Me.Button.ImageIndex = 8
            Me.Button.TextAlign = ContentAlignment.MiddleRight
            Me.Button.ImageAlign = ContentAlignment.MiddleLeft
            Me.Button.Visible = True

        Catch exp As Exception
            Dim errp As ErrReport
            errp = New ErrReport(exp)
            errp.ShowDialog(Me)
            If errp.getResult() = DialogResult.Yes Then
                Me.senderr(errp.GetQuerry)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Removes every "||-|" from the option text, splits what is left on "|", and adds each piece
    ''' except the first. For example, "x|Red|Green" gives Red and Green, and any text before the
    ''' first "|" is never an option. A Nothing value throws at Replace.
    ''' </summary>
    Private Sub popcb(ByVal val As String, ByVal cb As ComboBox)
        Try
            Dim i As Integer
            val = val.Replace("||-|", "")
            Dim xarr() As String = val.Split("|".ToCharArray)

            For i = 1 To xarr.Length - 1
                cb.Items.Add(xarr(i))
            Next

            ' A DropDownList cannot hold free text, so the first option is preselected to give the
            ' page a value.
            If cb.Items.Count > 0 Then cb.SelectedIndex = 0

        Catch exp As Exception
            Dim errp As ErrReport
            errp = New ErrReport(exp)
            errp.ShowDialog(Me)
            If errp.getResult() = DialogResult.Yes Then
                Me.senderr(errp.GetQuerry)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Update exchange: sends "13_" with the stored last-update value. On "16_Updates|" it reads
    ''' the new last-update value, answers "12_|", and then writes every line to update.txt until
    ''' "14_Finish|". It then applies the file with updatemdb and stores the new value. Every exit
    ''' path re-enables Button15.
    ''' </summary>
    Private Function receive_file() As String
        Try
            ' The value is reread from user.cfg on each call, so a run that failed before
            ' WriteLastUpdate asks again from the same point.
            Cfgedit.Read(Application.StartupPath & "\user.cfg", "/last update", Me.LastUpDate)

            Me.TcpClient1.Socket.WriteLn("13_" & Me.LastUpDate & "|")


            ' An empty line is how a timed-out read shows up, and each branch below treats it as a
            ' lost connection.
            Dim tempbuff As String = Me.TcpClient1.Socket.ReadLn(vbLf, Me.defaultTimeout, -1)

            ' This reply is compared exactly, including case, unlike the finish line below.
            If tempbuff = "16_Updates|" Then

                Try


                    ' LastUpDate takes the server's new value now, but it reaches user.cfg only
                    ' after updatemdb succeeds.
                    Me.LastUpDate = Me.TcpClient1.Socket.ReadLn(vbLf, Me.defaultTimeout, -1)

                    Me.AutSt.Text = "Receiving..."
                    ' DoEvents lets the status label repaint before the blocking reads that
                    ' follow.
                    Application.DoEvents()

                    ' File.OpenWrite does not truncate an existing file, so the old file is
                    ' deleted first to keep a shorter update from leaving old lines at its end.
                    If File.Exists(Application.StartupPath & "\update.txt") Then
                        File.Delete(Application.StartupPath & "\update.txt")
                    End If

                    Me.fl = File.OpenWrite(Application.StartupPath & "\update.txt")
                    Me.wr = New StreamWriter(Me.fl)



                    ' The server is asked for the data only after the file is open and ready.
                    Me.TcpClient1.Socket.WriteLn("12_|")

                    Dim tm As String
                    tm = Me.TcpClient1.Socket.ReadLn(vbLf, Me.defaultTimeout, -1)

                    If tm.Length = 0 Then
                        Me.AutSt.Text = "Connection lost..."
                        MsgBox("Connection lost. Timeout expired!")
                        Me.Button15.Enabled = True
                        Me.wr.Close()
                        Exit Function
                    End If

                    ' The finish line is compared ignoring case and is never written. The file
                    ' holds every line received before it, in order.
                    While Not tm.ToLower.Equals("14_Finish|".ToLower)


                        Me.wr.WriteLine(tm)

                        Try
                            tm = Me.TcpClient1.Socket.ReadLn(vbLf, Me.defaultTimeout, -1)
                        Catch ex As Exception
                            tm = ""
                        End Try


                        If tm.Length = 0 Then
                            Me.AutSt.Text = "Connection lost..."
                            MsgBox("Connection lost. Timeout expired!")
                            Me.Button15.Enabled = True
                            Me.wr.Close()
                            Exit Function
                        End If
                    End While
                    ' The writer must be closed before updatemdb reads the file, or its last
                    ' buffered lines would be missing.
                    Me.wr.Close()
                    Me.fl.Close()


                    Me.AutSt.Text = "Update finished."

                    Me.updatemdb()

                    WriteLastUpdate(Me.LastUpDate)

                    Me.Button15.Enabled = True


                    ' The file is removed only after a successful run. The failure exits leave it
                    ' on disk.
                    If File.Exists(Application.StartupPath & "\update.txt") Then
                        File.Delete(Application.StartupPath & "\update.txt")
                    End If

                Catch ox As IO.IOException
                    Me.AutSt.Text = "Connection lost..."
                    Me.stopbt = False

                    MsgBox("Connection lost. " & ox.Message)
                    Me.Button15.Enabled = True


                Catch oy As NullReferenceException
                    Me.AutSt.Text = "Connection lost..."
                    MsgBox("Connection lost. " & oy.Message)
                    Me.Button15.Enabled = True
                Catch oz As Indy.Sockets.IndyException.EIdException
                    Me.AutSt.Text = "Connection lost..."
                    MsgBox("Connection lost. " & oz.Message)
                    Me.Button15.Enabled = True
                Catch exp As Exception
                    Dim errp As ErrReport
                    errp = New ErrReport(exp)
                    errp.ShowDialog(Me)
                    If errp.getResult() = DialogResult.Yes Then
                        Me.senderr(errp.GetQuerry)
                    End If
                End Try
            ElseIf tempbuff.Length = 0 Then
                Me.AutSt.Text = "Connection lost."
                MsgBox("Connection lost. Timeout expired!")
                Me.Button15.Enabled = True
                Exit Function
            Else

                Me.AutSt.Text = "No Updates available."
                Me.Button15.Enabled = True

            End If

        Catch exp As Exception
            Dim errp As ErrReport
            errp = New ErrReport(exp)
            errp.ShowDialog(Me)
            If errp.getResult() = DialogResult.Yes Then
                Me.senderr(errp.GetQuerry)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Applies update.txt to the engine database, one statement a line, in order.
    ''' </summary>
    Private Sub updatemdb()
        ' Each line of update.txt is executed as one statement, in file order. The first failing
        ' statement stops the rest, the statements already run stay applied, and the exception
        ' goes on to receive_file's handlers, so WriteLastUpdate is skipped.
        Dim statements() As String = File.ReadAllLines(Application.StartupPath & "\update.txt")
        Dim i As Integer
        ' nbofupd shows the total count and curentTB shows the 1-based number of the statement
        ' being run.
        Me.nbofupd.Text = statements.Length
        Me.DBMotoare.ConnectionString = DBMotoareConnStr
        ' Opened once so that all statements share one connection, and Finally closes it whether
        ' or not a statement fails.
        Me.DBMotoare.Open()
        Try
            For i = 0 To statements.Length - 1
                Me.curentTB.Text = i + 1
                Application.DoEvents()
                Dim DBMotoareCmd As New OleDbCommand(statements(i), Me.DBMotoare)
                DBMotoareCmd.ExecuteNonQuery()
            Next
        Finally
            Me.DBMotoare.Close()
        End Try
        ' bgtmED holds the start time as "h:m:s:ms", and the difference from now is shown in the
        ' same form without padding. For example, a start of "10:15:30:250" at 10:17:05.500 shows
        ' "0:1:35:250".
        Dim begin() As String = Me.bgtmED.Text.Split(":")
        Dim elapsed As TimeSpan = Now.TimeOfDay - New TimeSpan(0, begin(0), begin(1), begin(2), begin(3))
        Me.ElapsedTB.Text = elapsed.Hours.ToString & ":" & elapsed.Minutes.ToString & ":" & elapsed.Seconds.ToString & ":" & elapsed.Milliseconds.ToString
    End Sub

    ''' <summary>
    ''' Returns True at once while autentificat is set, without contacting the server. Otherwise it
    ''' connects and sends "7_" with the stored user and password hash, and only a reply of
    ''' "12_ACK|" sets the flag and returns True.
    ''' </summary>
    Private Function Autentificare() As Boolean


        Try
            Dim cevaprimit As String
            If Me.autentificat = False Then



                Try

                    Me.AutSt.Text = "Conecting..."

                    Application.DoEvents()
                    ServerConnect()
                    Me.TcpClient1.Socket.WriteLn("7_" & Me.ConUser & " " & Me.md5(Me.ConPass) & "|")
                    ' The reply is lowercased, so each case below is lowercased too and the match
                    ' ignores case.
                    cevaprimit = Me.TcpClient1.Socket.ReadLn(vbLf, defaultTimeout, -1).ToLower

                    Select Case cevaprimit

                        Case "12_ACK|".ToLower

                            Me.AutSt.Text = "Authentification successfull."
                            Me.autentificat = True
                            Return True
                        Case "13_!ACK|".ToLower

                            Me.AutSt.Text = "Authentification failed."
                            Me.autentificat = False
                            Return False

                        ' An empty reply is a timed-out read, the only case that also shows a
                        ' message box.
                        Case ""

                            Me.AutSt.Text = "Connection error."
                            MsgBox("Connection lost. Timeout expired!")
                            Me.autentificat = False
                            Return False

                        Case Else
                            Me.AutSt.Text = "Connection error."
                            Me.autentificat = False
                            Return False
                    End Select

                Catch ey As Indy.Sockets.IndyException.EIdException
                    Me.AutSt.Text = "Connection failed."
                    Me.autentificat = False

                    Return Me.autentificat

                Catch exp As Exception
                    Dim errp As ErrReport
                    errp = New ErrReport(exp)
                    errp.ShowDialog(Me)
                    If errp.getResult() = DialogResult.Yes Then
                        Me.senderr(errp.GetQuerry)
                    End If
                    Return False
                End Try
            Else
                Me.autentificat = True
                Return True
            End If
        Catch exp As Exception
            Dim errp As ErrReport
            errp = New ErrReport(exp)
            errp.ShowDialog(Me)
            If errp.getResult() = DialogResult.Yes Then
                Me.senderr(errp.GetQuerry)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Signs in with the connection panel's user and password, as Autentificare does with the
    ''' stored ones, but always asks the server.
    ''' </summary>
    Private Function auth() As Boolean
        ' Unlike Autentificare, it never reads or sets autentificat. Exceptions other than Indy
        ' ones reach the caller.
        Try
            ServerConnect()
            Me.TcpClient1.Socket.WriteLn("7_" & Me.usertext.Text & " " & Me.md5(Me.passtext.Text) & "|")
            Return Me.TcpClient1.Socket.ReadLn(vbLf, defaultTimeout, -1).ToLower = "12_ACK|".ToLower
        Catch ey As Indy.Sockets.IndyException.EIdException
            Me.AutSt.Text = "Connection failed."
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends an error report to the server.
    ''' </summary>
    Private Sub senderr(ByVal querry As String)
        ' Sends the report as one "15_" line and reads no reply. GetQuerry has already turned line
        ' breaks into spaces, so the report cannot split the line.
        Try
            ServerConnect()
            Me.TcpClient1.Socket.WriteLn("15_" & querry & "|")
        Catch ey As Indy.Sockets.IndyException.EIdException
            Me.AutSt.Text = "Connection failed."
        End Try
    End Sub

    ''' <summary>
    ''' Connects TcpClient1 to the server of the settings unless it is connected.
    ''' </summary>
    Private Sub ServerConnect()
        ' Port and Host are set only when not connected, so changed settings take effect on the
        ' next connect.
        If Me.TcpClient1.Connected = False Then
            Me.TcpClient1.Port = Me.serverport
            Me.TcpClient1.Host = Me.serverIP
            Me.TcpClient1.Connect()
        End If
    End Sub

    ''' <summary>
    ''' The password goes to the server as the lowercase hex MD5 of its text.
    ''' </summary>
    Private Function md5(ByVal text As String) As String
        ' Hashes the UTF-8 bytes of the text, and "x2" writes each byte as two lowercase hex
        ' digits. For example, byte 10 becomes "0a", and the 16-byte hash gives 32 characters.
        Dim hash() As Byte = New MD5CryptoServiceProvider().ComputeHash(Encoding.UTF8.GetBytes(text))
        Dim hex As New StringBuilder
        For Each b As Byte In hash
            hex.Append(b.ToString("x2"))
        Next
        Return hex.ToString
    End Function

End Class
End Namespace
