Imports System.ComponentModel
Imports System.Windows.Forms.AxHost
Imports Microsoft.Win32
Imports System.Net.Mail
Imports System.Data.OleDb


Namespace SER
Partial Public Class MainFrm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Every panel opens in one of the two areas that the designer lays out.
        frmsizeChoice = Me.Size
        lPanelLocation = HelpPnl.Location
        lPanelSize = HelpPnl.Size
        rPanelLocation = choicePnl.Location
        rPanelSize = choicePnl.Size
        settingspath = Application.StartupPath & "\user.cfg"
        DBMotoareConnStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & System.IO.Path.Combine(Application.StartupPath, "Motoare.mdb")
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.choicePnl = New System.Windows.Forms.Panel
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.configPnl = New System.Windows.Forms.Panel
        Me.Button18 = New System.Windows.Forms.Button
        Me.Button19 = New System.Windows.Forms.Button
        Me.consetbut = New System.Windows.Forms.Button
        Me.Button21 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.HelpPnl = New System.Windows.Forms.Panel
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.cfgHelpPnl = New System.Windows.Forms.Panel
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.cfgpan = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Button22 = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Button25 = New System.Windows.Forms.Button
        Me.Button24 = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.conpan = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.usertext = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.passtext = New System.Windows.Forms.TextBox
        Me.testbut = New System.Windows.Forms.Button
        Me.okcbut = New System.Windows.Forms.Button
        Me.prselpan = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.usercombo = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.sitecombo = New System.Windows.Forms.ComboBox
        Me.untcb = New System.Windows.Forms.CheckBox
        Me.okprbut = New System.Windows.Forms.Button
        Me.chpan = New System.Windows.Forms.Panel
        Me.Label10 = New System.Windows.Forms.Label
        Me.siteradio = New System.Windows.Forms.RadioButton
        Me.userradio = New System.Windows.Forms.RadioButton
        Me.nextbut = New System.Windows.Forms.Button
        Me.listpan = New System.Windows.Forms.Panel
        Me.listv = New System.Windows.Forms.ListView
        Me.addbut = New System.Windows.Forms.Button
        Me.modbut = New System.Windows.Forms.Button
        Me.delbut = New System.Windows.Forms.Button
        Me.undobut = New System.Windows.Forms.Button
        Me.finishbut = New System.Windows.Forms.Button
        Me.back2but = New System.Windows.Forms.Button
        Me.UpdatePnl = New System.Windows.Forms.Panel
        Me.Label12 = New System.Windows.Forms.Label
        Me.AutSt = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.nbofupd = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.curentTB = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.bgtmED = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.endtmTB = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.ElapsedTB = New System.Windows.Forms.TextBox
        Me.Button15 = New System.Windows.Forms.Button
        Me.Button17 = New System.Windows.Forms.Button
        Me.regPnl = New System.Windows.Forms.Panel
        Me.Label18 = New System.Windows.Forms.Label
        Me.RtCB = New System.Windows.Forms.ComboBox
        Me.MotoareLv = New System.Windows.Forms.ListView
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.Button4 = New System.Windows.Forms.Button
        Me.browserPnl = New System.Windows.Forms.Panel
        Me.RichTextBox2 = New System.Windows.Forms.RichTextBox
        Me.AxWebBrowser1 = New AxSHDocVw.AxWebBrowser
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.DirectPnl = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage1 = New System.Windows.Forms.Panel
        Me.AxWebBrowser2 = New AxSHDocVw.AxWebBrowser
        Me.Button13 = New System.Windows.Forms.Button
        Me.Button12 = New System.Windows.Forms.Button
        Me.Button11 = New System.Windows.Forms.Button
        Me.Button = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ID = New System.Windows.Forms.ColumnHeader
        Me.firstPage = New System.Windows.Forms.ColumnHeader
        Me.Description = New System.Windows.Forms.ColumnHeader
        Me.DBMotoare = New System.Data.OleDb.OleDbConnection
        Me.DBMotoareAdapter = New System.Data.OleDb.OleDbDataAdapter
        Me.OleDbSelectCommand2 = New System.Data.OleDb.OleDbCommand
        Me.DBMotoareDS = New System.Data.DataSet
        Me.DataSet1 = New System.Data.DataSet
        Me.TcpClient1 = New Indy.Sockets.IndyTCPClient.TCPClient
        Me.cnbIMG = New System.Windows.Forms.ImageList(Me.components)
        'The buttons' icons are missing art: blank placeholders stand in their places.
        For icon As Integer = 0 To 8
            Me.cnbIMG.Images.Add(New System.Drawing.Bitmap(16, 16))
        Next
        Me.SuspendLayout()
        '
        'DBMotoareAdapter
        '
        Me.DBMotoareAdapter.SelectCommand = Me.OleDbSelectCommand2
        Me.OleDbSelectCommand2.Connection = Me.DBMotoare
        '
        'choicePnl
        '
        Me.choicePnl.Location = New System.Drawing.Point(595, 10)
        Me.choicePnl.Name = "choicePnl"
        Me.choicePnl.Size = New System.Drawing.Size(140, 410)
        Me.choicePnl.Visible = False
        Me.choicePnl.Controls.AddRange(New System.Windows.Forms.Control() {Me.Button2, Me.Button8, Me.Button3, Me.Button1})
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(5, 10)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(130, 30)
        Me.Button2.Text = "Update"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(5, 50)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(130, 30)
        Me.Button8.Text = "Register"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(5, 90)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(130, 30)
        Me.Button3.Text = "Configuration"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(5, 130)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(130, 30)
        Me.Button1.Text = "Exit"
        '
        'configPnl
        '
        Me.configPnl.Location = New System.Drawing.Point(595, 10)
        Me.configPnl.Name = "configPnl"
        Me.configPnl.Size = New System.Drawing.Size(140, 410)
        Me.configPnl.Visible = False
        Me.configPnl.Controls.AddRange(New System.Windows.Forms.Control() {Me.Button18, Me.Button19, Me.consetbut, Me.Button21, Me.Button6})
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(5, 10)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(130, 30)
        Me.Button18.Text = "Profile selection"
        '
        'Button19
        '
        Me.Button19.Location = New System.Drawing.Point(5, 50)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(130, 30)
        Me.Button19.Text = "Profile administrator"
        '
        'consetbut
        '
        Me.consetbut.Location = New System.Drawing.Point(5, 90)
        Me.consetbut.Name = "consetbut"
        Me.consetbut.Size = New System.Drawing.Size(130, 30)
        Me.consetbut.Text = "Connection settings"
        '
        'Button21
        '
        Me.Button21.Location = New System.Drawing.Point(5, 130)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(130, 30)
        Me.Button21.Text = "Back"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(5, 170)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(130, 30)
        Me.Button6.Text = "Exit"
        '
        'HelpPnl
        '
        Me.HelpPnl.Location = New System.Drawing.Point(10, 10)
        Me.HelpPnl.Name = "HelpPnl"
        Me.HelpPnl.Size = New System.Drawing.Size(575, 410)
        Me.HelpPnl.Visible = False
        Me.HelpPnl.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label23, Me.Label22, Me.Label24})
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(10, 10)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(555, 125)
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(10, 140)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(555, 125)
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(10, 270)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(555, 125)
        '
        'cfgHelpPnl
        '
        Me.cfgHelpPnl.Location = New System.Drawing.Point(10, 10)
        Me.cfgHelpPnl.Name = "cfgHelpPnl"
        Me.cfgHelpPnl.Size = New System.Drawing.Size(575, 410)
        Me.cfgHelpPnl.Visible = False
        Me.cfgHelpPnl.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label25, Me.Label26, Me.Label27, Me.Label28})
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(10, 10)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(555, 95)
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(10, 110)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(555, 95)
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(10, 210)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(555, 95)
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(10, 310)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(555, 95)
        '
        'cfgpan
        '
        Me.cfgpan.Location = New System.Drawing.Point(10, 10)
        Me.cfgpan.Name = "cfgpan"
        Me.cfgpan.Size = New System.Drawing.Size(575, 410)
        Me.cfgpan.Visible = False
        Me.cfgpan.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label2, Me.TextBox2, Me.Label3, Me.TextBox3, Me.Button22, Me.GroupBox2, Me.Button25, Me.Button24})
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 20)
        Me.Label2.Text = "User"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(120, 20)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(200, 20)
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 20)
        Me.Label3.Text = "Password"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(120, 50)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(200, 20)
        Me.TextBox3.PasswordChar = "*"c
        '
        'Button22
        '
        Me.Button22.Location = New System.Drawing.Point(120, 80)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(130, 30)
        Me.Button22.Text = "Show advanced"
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(10, 120)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(330, 85)
        Me.GroupBox2.Text = "Advanced"
        Me.GroupBox2.Visible = False
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label4, Me.TextBox5, Me.Label5, Me.TextBox4})
        '
        'Button25
        '
        Me.Button25.Location = New System.Drawing.Point(120, 220)
        Me.Button25.Name = "Button25"
        Me.Button25.Size = New System.Drawing.Size(100, 30)
        Me.Button25.Text = "OK"
        '
        'Button24
        '
        Me.Button24.Location = New System.Drawing.Point(230, 220)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(100, 30)
        Me.Button24.Text = "Exit"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(10, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 20)
        Me.Label4.Text = "Server IP"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(110, 20)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(200, 20)
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(10, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 20)
        Me.Label5.Text = "Port"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(110, 50)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(80, 20)
        '
        'conpan
        '
        Me.conpan.Location = New System.Drawing.Point(10, 10)
        Me.conpan.Name = "conpan"
        Me.conpan.Size = New System.Drawing.Size(575, 410)
        Me.conpan.Visible = False
        Me.conpan.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label6, Me.usertext, Me.Label7, Me.passtext, Me.testbut, Me.okcbut})
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(10, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 20)
        Me.Label6.Text = "User"
        '
        'usertext
        '
        Me.usertext.Location = New System.Drawing.Point(120, 20)
        Me.usertext.Name = "usertext"
        Me.usertext.Size = New System.Drawing.Size(200, 20)
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(10, 50)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 20)
        Me.Label7.Text = "Password"
        '
        'passtext
        '
        Me.passtext.Location = New System.Drawing.Point(120, 50)
        Me.passtext.Name = "passtext"
        Me.passtext.Size = New System.Drawing.Size(200, 20)
        Me.passtext.PasswordChar = "*"c
        '
        'testbut
        '
        Me.testbut.Location = New System.Drawing.Point(120, 90)
        Me.testbut.Name = "testbut"
        Me.testbut.Size = New System.Drawing.Size(100, 30)
        Me.testbut.Text = "Test"
        '
        'okcbut
        '
        Me.okcbut.Location = New System.Drawing.Point(230, 90)
        Me.okcbut.Name = "okcbut"
        Me.okcbut.Size = New System.Drawing.Size(100, 30)
        Me.okcbut.Text = "OK"
        '
        'prselpan
        '
        Me.prselpan.Location = New System.Drawing.Point(10, 10)
        Me.prselpan.Name = "prselpan"
        Me.prselpan.Size = New System.Drawing.Size(575, 410)
        Me.prselpan.Visible = False
        Me.prselpan.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label8, Me.usercombo, Me.Label9, Me.sitecombo, Me.untcb, Me.okprbut})
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(10, 20)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 20)
        Me.Label8.Text = "User profile"
        '
        'usercombo
        '
        Me.usercombo.Location = New System.Drawing.Point(120, 20)
        Me.usercombo.Name = "usercombo"
        Me.usercombo.Size = New System.Drawing.Size(250, 21)
        Me.usercombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(10, 50)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(100, 20)
        Me.Label9.Text = "Site profile"
        '
        'sitecombo
        '
        Me.sitecombo.Location = New System.Drawing.Point(120, 50)
        Me.sitecombo.Name = "sitecombo"
        Me.sitecombo.Size = New System.Drawing.Size(250, 21)
        Me.sitecombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'untcb
        '
        Me.untcb.Location = New System.Drawing.Point(120, 80)
        Me.untcb.Name = "untcb"
        Me.untcb.Size = New System.Drawing.Size(200, 20)
        Me.untcb.Text = "Save as default"
        '
        'okprbut
        '
        Me.okprbut.Location = New System.Drawing.Point(120, 110)
        Me.okprbut.Name = "okprbut"
        Me.okprbut.Size = New System.Drawing.Size(100, 30)
        Me.okprbut.Text = "OK"
        '
        'chpan
        '
        Me.chpan.Location = New System.Drawing.Point(10, 10)
        Me.chpan.Name = "chpan"
        Me.chpan.Size = New System.Drawing.Size(575, 410)
        Me.chpan.Visible = False
        Me.chpan.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label10, Me.siteradio, Me.userradio, Me.nextbut})
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(10, 20)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(200, 20)
        Me.Label10.Text = "Profile type"
        '
        'siteradio
        '
        Me.siteradio.Location = New System.Drawing.Point(20, 50)
        Me.siteradio.Name = "siteradio"
        Me.siteradio.Size = New System.Drawing.Size(200, 20)
        Me.siteradio.Text = "Site profiles"
        Me.siteradio.Checked = True
        '
        'userradio
        '
        Me.userradio.Location = New System.Drawing.Point(20, 75)
        Me.userradio.Name = "userradio"
        Me.userradio.Size = New System.Drawing.Size(200, 20)
        Me.userradio.Text = "User profiles"
        '
        'nextbut
        '
        Me.nextbut.Location = New System.Drawing.Point(20, 110)
        Me.nextbut.Name = "nextbut"
        Me.nextbut.Size = New System.Drawing.Size(100, 30)
        Me.nextbut.Text = "Next"
        '
        'listpan
        '
        Me.listpan.Location = New System.Drawing.Point(10, 10)
        Me.listpan.Name = "listpan"
        Me.listpan.Size = New System.Drawing.Size(575, 410)
        Me.listpan.Visible = False
        Me.listpan.Controls.AddRange(New System.Windows.Forms.Control() {Me.listv, Me.addbut, Me.modbut, Me.delbut, Me.undobut, Me.finishbut, Me.back2but})
        '
        'listv
        '
        Me.listv.Location = New System.Drawing.Point(10, 10)
        Me.listv.Name = "listv"
        Me.listv.Size = New System.Drawing.Size(555, 330)
        Me.listv.View = System.Windows.Forms.View.Details
        Me.listv.FullRowSelect = True
        Me.listv.MultiSelect = False
        Me.listv.HideSelection = False
        Me.listv.Columns.Add("ID", 50)
        Me.listv.Columns.Add(Me.Description)
        '
        'addbut
        '
        Me.addbut.Location = New System.Drawing.Point(10, 350)
        Me.addbut.Name = "addbut"
        Me.addbut.Size = New System.Drawing.Size(65, 25)
        Me.addbut.Text = "Add"
        '
        'modbut
        '
        Me.modbut.Location = New System.Drawing.Point(80, 350)
        Me.modbut.Name = "modbut"
        Me.modbut.Size = New System.Drawing.Size(65, 25)
        Me.modbut.Text = "Modify"
        '
        'delbut
        '
        Me.delbut.Location = New System.Drawing.Point(150, 350)
        Me.delbut.Name = "delbut"
        Me.delbut.Size = New System.Drawing.Size(65, 25)
        Me.delbut.Text = "Delete"
        '
        'undobut
        '
        Me.undobut.Location = New System.Drawing.Point(220, 350)
        Me.undobut.Name = "undobut"
        Me.undobut.Size = New System.Drawing.Size(65, 25)
        Me.undobut.Text = "Undo"
        '
        'finishbut
        '
        Me.finishbut.Location = New System.Drawing.Point(290, 350)
        Me.finishbut.Name = "finishbut"
        Me.finishbut.Size = New System.Drawing.Size(65, 25)
        Me.finishbut.Text = "Finish"
        '
        'back2but
        '
        Me.back2but.Location = New System.Drawing.Point(360, 350)
        Me.back2but.Name = "back2but"
        Me.back2but.Size = New System.Drawing.Size(65, 25)
        Me.back2but.Text = "Back"
        '
        'UpdatePnl
        '
        Me.UpdatePnl.Location = New System.Drawing.Point(10, 10)
        Me.UpdatePnl.Name = "UpdatePnl"
        Me.UpdatePnl.Size = New System.Drawing.Size(575, 410)
        Me.UpdatePnl.Visible = False
        Me.UpdatePnl.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label12, Me.AutSt, Me.Label13, Me.nbofupd, Me.Label14, Me.curentTB, Me.Label15, Me.bgtmED, Me.Label16, Me.endtmTB, Me.Label17, Me.ElapsedTB, Me.Button15, Me.Button17})
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(10, 20)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(100, 20)
        Me.Label12.Text = "Status"
        '
        'AutSt
        '
        Me.AutSt.Location = New System.Drawing.Point(120, 20)
        Me.AutSt.Name = "AutSt"
        Me.AutSt.Size = New System.Drawing.Size(250, 20)
        Me.AutSt.ReadOnly = True
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(10, 50)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(100, 20)
        Me.Label13.Text = "Updates"
        '
        'nbofupd
        '
        Me.nbofupd.Location = New System.Drawing.Point(120, 50)
        Me.nbofupd.Name = "nbofupd"
        Me.nbofupd.Size = New System.Drawing.Size(100, 20)
        Me.nbofupd.ReadOnly = True
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(10, 80)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(100, 20)
        Me.Label14.Text = "Current update"
        '
        'curentTB
        '
        Me.curentTB.Location = New System.Drawing.Point(120, 80)
        Me.curentTB.Name = "curentTB"
        Me.curentTB.Size = New System.Drawing.Size(100, 20)
        Me.curentTB.ReadOnly = True
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(10, 110)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(100, 20)
        Me.Label15.Text = "Begin time"
        '
        'bgtmED
        '
        Me.bgtmED.Location = New System.Drawing.Point(120, 110)
        Me.bgtmED.Name = "bgtmED"
        Me.bgtmED.Size = New System.Drawing.Size(100, 20)
        Me.bgtmED.ReadOnly = True
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(10, 140)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(100, 20)
        Me.Label16.Text = "End time"
        '
        'endtmTB
        '
        Me.endtmTB.Location = New System.Drawing.Point(120, 140)
        Me.endtmTB.Name = "endtmTB"
        Me.endtmTB.Size = New System.Drawing.Size(100, 20)
        Me.endtmTB.ReadOnly = True
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(10, 170)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(100, 20)
        Me.Label17.Text = "Elapsed time"
        '
        'ElapsedTB
        '
        Me.ElapsedTB.Location = New System.Drawing.Point(120, 170)
        Me.ElapsedTB.Name = "ElapsedTB"
        Me.ElapsedTB.Size = New System.Drawing.Size(100, 20)
        Me.ElapsedTB.ReadOnly = True
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(120, 210)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(100, 30)
        Me.Button15.Text = "Start"
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(230, 210)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(100, 30)
        Me.Button17.Text = "Stop"
        '
        'regPnl
        '
        Me.regPnl.Location = New System.Drawing.Point(10, 10)
        Me.regPnl.Name = "regPnl"
        Me.regPnl.Size = New System.Drawing.Size(575, 410)
        Me.regPnl.Visible = False
        Me.regPnl.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label18, Me.RtCB, Me.MotoareLv, Me.RichTextBox1, Me.Button4})
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(10, 10)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(100, 20)
        Me.Label18.Text = "Registration type"
        '
        'RtCB
        '
        Me.RtCB.Location = New System.Drawing.Point(120, 10)
        Me.RtCB.Name = "RtCB"
        Me.RtCB.Size = New System.Drawing.Size(150, 21)
        Me.RtCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RtCB.Items.AddRange(New Object() {"Browser", "Direct"})
        '
        'MotoareLv
        '
        Me.MotoareLv.Location = New System.Drawing.Point(10, 40)
        Me.MotoareLv.Name = "MotoareLv"
        Me.MotoareLv.Size = New System.Drawing.Size(555, 220)
        Me.MotoareLv.View = System.Windows.Forms.View.Details
        Me.MotoareLv.CheckBoxes = True
        Me.MotoareLv.FullRowSelect = True
        Me.MotoareLv.MultiSelect = False
        Me.MotoareLv.HideSelection = False
        Me.MotoareLv.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ID, Me.firstPage})
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Location = New System.Drawing.Point(10, 265)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(555, 100)
        Me.RichTextBox1.ReadOnly = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(465, 372)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(100, 28)
        Me.Button4.Text = "Register"
        '
        'browserPnl
        '
        Me.browserPnl.Location = New System.Drawing.Point(10, 10)
        Me.browserPnl.Name = "browserPnl"
        Me.browserPnl.Size = New System.Drawing.Size(575, 410)
        Me.browserPnl.Visible = False
        Me.browserPnl.Controls.AddRange(New System.Windows.Forms.Control() {Me.RichTextBox2, Me.AxWebBrowser1, Me.Button7, Me.Button9})
        '
        'RichTextBox2
        '
        Me.RichTextBox2.Location = New System.Drawing.Point(5, 5)
        Me.RichTextBox2.Name = "RichTextBox2"
        Me.RichTextBox2.Size = New System.Drawing.Size(565, 100)
        Me.RichTextBox2.ReadOnly = True
        '
        'AxWebBrowser1
        '
        Me.AxWebBrowser1.Location = New System.Drawing.Point(5, 110)
        Me.AxWebBrowser1.Name = "AxWebBrowser1"
        Me.AxWebBrowser1.Size = New System.Drawing.Size(565, 260)
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(470, 380)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(100, 30)
        Me.Button7.Text = "Next"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(360, 380)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(100, 30)
        Me.Button9.Text = "Finish"
        '
        'DirectPnl
        '
        Me.DirectPnl.Location = New System.Drawing.Point(10, 10)
        Me.DirectPnl.Name = "DirectPnl"
        Me.DirectPnl.Size = New System.Drawing.Size(575, 410)
        Me.DirectPnl.Visible = False
        Me.DirectPnl.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.TabPage1, Me.AxWebBrowser2, Me.Button13, Me.Button12, Me.Button11, Me.Button})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 20)
        Me.Label1.Text = "Fields"
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(0, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(575, 250)
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'AxWebBrowser2
        '
        Me.AxWebBrowser2.Location = New System.Drawing.Point(5, 280)
        Me.AxWebBrowser2.Name = "AxWebBrowser2"
        Me.AxWebBrowser2.Size = New System.Drawing.Size(565, 90)
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(5, 375)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(100, 30)
        Me.Button13.Text = "Back"
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(470, 375)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(100, 30)
        Me.Button12.Text = "Next"
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(360, 375)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(100, 30)
        Me.Button11.Text = "Finish"
        '
        'Button
        '
        Me.Button.Location = New System.Drawing.Point(10, 10)
        Me.Button.Name = "Button"
        Me.Button.Size = New System.Drawing.Size(100, 30)
        Me.Button.Text = "Register"
        Me.ColumnHeader1.Text = "Engine"
        Me.ColumnHeader1.Width = 200
        Me.ID.Text = "ID"
        Me.ID.Width = 50
        Me.firstPage.Text = "First page"
        Me.firstPage.Width = 200
        Me.Description.Text = "Description"
        Me.Description.Width = 200
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(0, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(744, 22)
        Me.Label11.Text = ""
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Bottom
        '
        'MainFrm
        '
        Me.ClientSize = New System.Drawing.Size(744, 445)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.choicePnl, Me.configPnl, Me.HelpPnl, Me.cfgHelpPnl, Me.cfgpan, Me.conpan, Me.prselpan, Me.chpan, Me.listpan, Me.UpdatePnl, Me.regPnl, Me.browserPnl, Me.DirectPnl, Me.Label11})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "MainFrm"
        Me.Text = "SER"
        Me.ResumeLayout(False)
    End Sub

#End Region


End Class
End Namespace
