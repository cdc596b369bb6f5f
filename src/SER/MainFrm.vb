' Declares the state of the application's main Windows Forms window. This covers designer-created
' controls (buttons, panels, list views, two embedded web browsers), OLE DB connections, commands,
' adapters and data sets, and two Indy TCP clients. Plain fields hold file streams, undo buffers,
' layout sizes, navigation text and a System.Net.Sockets connection. The shared Main starts the
' application by running a new MainFrm on a single-threaded apartment thread, and Dispose releases
' the designer component container before the base form. Because the class is Partial, other
' declarations of SER.MainFrm merge with these fields and share them, and each plain field holds
' its type default (Nothing, 0, False, or an empty Size or Point) until code assigns it.
Imports System.IO
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Net.Sockets
Imports Microsoft.Win32
Imports System.Security.Permissions
Imports mshtml


Namespace SER
Partial Public Class MainFrm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Friend makes these controls reachable from anywhere in the assembly, and WithEvents lets any
    ''' method in MainFrm attach to their events through a Handles clause. Reassigning one of these
    ''' fields moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button7 As System.Windows.Forms.Button
    ''' <summary>
    ''' ActiveX wrapper around the browser control, so the thread running the form must be an STA
    ''' thread (see Main).
    ''' </summary>
    Friend WithEvents AxWebBrowser1 As AxSHDocVw.AxWebBrowser
    Friend WithEvents browserPnl As System.Windows.Forms.Panel
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents finishbut As System.Windows.Forms.Button
    Friend WithEvents RtCB As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Indy TCP client, a different library from the System.Net.Sockets TcpClient declared further
    ''' down.
    ''' </summary>
    Friend WithEvents TcpClient2 As Indy.Sockets.IndyTCPClient.TCPClient
    Friend WithEvents Button18 As System.Windows.Forms.Button
    ''' <summary>
    ''' The four OleDb commands on these lines are separate objects; nothing here ties them to an
    ''' adapter or connection, so any pairing must be set where they are configured.
    ''' </summary>
    Friend WithEvents OleDbSelectCommand1 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbInsertCommand1 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbUpdateCommand1 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbDeleteCommand1 As System.Data.OleDb.OleDbCommand
    Friend WithEvents firstPage As System.Windows.Forms.ColumnHeader
    Friend WithEvents RichTextBox2 As System.Windows.Forms.RichTextBox
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents configPnl As System.Windows.Forms.Panel
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents okprbut As System.Windows.Forms.Button
    Friend WithEvents usercombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents sitecombo As System.Windows.Forms.ComboBox
    Friend WithEvents prselpan As System.Windows.Forms.Panel
    Friend WithEvents untcb As System.Windows.Forms.CheckBox
    Friend WithEvents consetbut As System.Windows.Forms.Button
    Friend WithEvents conpan As System.Windows.Forms.Panel
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents DirectPnl As System.Windows.Forms.Panel
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents AxWebBrowser2 As AxSHDocVw.AxWebBrowser
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents UpdatePnl As System.Windows.Forms.Panel
    Friend WithEvents AutSt As System.Windows.Forms.TextBox
    Friend WithEvents EngAdapter As System.Data.OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Declared WithEvents with the mshtml interop type so that events raised by a loaded HTML
    ''' document can be handled in this class once a document is assigned.
    ''' </summary>
    Friend WithEvents htdoc As mshtml.HTMLDocument
    Friend WithEvents OleDbCommand1 As System.Data.OleDb.OleDbCommand
    Friend WithEvents choicePnl As System.Windows.Forms.Panel
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents okcbut As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OleDbCommand2 As System.Data.OleDb.OleDbCommand
    Friend WithEvents regPnl As System.Windows.Forms.Panel
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents OleDbCommand3 As System.Data.OleDb.OleDbCommand
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents OleDbCommand4 As System.Data.OleDb.OleDbCommand
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents CompAdapter As System.Data.OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Connection object used for the DBMotoare data; its connection text can come from
    ''' DBMotoareConnStr below, which starts as Nothing.
    ''' </summary>
    Friend WithEvents DBMotoare As System.Data.OleDb.OleDbConnection
    Friend WithEvents cfgpan As System.Windows.Forms.Panel
    Friend WithEvents OleDbDeleteCommand2 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbInsertCommand2 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbSelectCommand2 As System.Data.OleDb.OleDbCommand
    Friend WithEvents DBMotoareAdapter As System.Data.OleDb.OleDbDataAdapter
    Friend WithEvents testbut As System.Windows.Forms.Button
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents Button25 As System.Windows.Forms.Button
    Friend WithEvents usertext As System.Windows.Forms.TextBox
    Friend WithEvents OleDbUpdateCommand2 As System.Data.OleDb.OleDbCommand
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents passtext As System.Windows.Forms.TextBox
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents Button28 As System.Windows.Forms.Button
    Friend WithEvents OleDbConnection1 As System.Data.OleDb.OleDbConnection
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList
    Friend WithEvents OleDbConnection2 As System.Data.OleDb.OleDbConnection
    Friend WithEvents ID As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' Typed data set of class SER.DataSet4, unlike DataSet1 and DBMotoareDS, which are untyped
    ''' System.Data.DataSet instances.
    ''' </summary>
    Friend WithEvents DataSet41 As SER.DataSet4
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Description As System.Windows.Forms.ColumnHeader
    Friend WithEvents cnbIMG As System.Windows.Forms.ImageList
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TabPage1 As System.Windows.Forms.Panel
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents nbofupd As System.Windows.Forms.TextBox
    Friend WithEvents curentTB As System.Windows.Forms.TextBox
    Friend WithEvents ElapsedTB As System.Windows.Forms.TextBox
    Friend WithEvents bgtmED As System.Windows.Forms.TextBox
    Friend WithEvents endtmTB As System.Windows.Forms.TextBox
    Friend WithEvents chpan As System.Windows.Forms.Panel
    Friend WithEvents DBMotoareDS As System.Data.DataSet
    Friend WithEvents Label150 As System.Windows.Forms.Label
    Friend WithEvents Label200 As System.Windows.Forms.Label
    Friend WithEvents siteradio As System.Windows.Forms.RadioButton
    Friend WithEvents userradio As System.Windows.Forms.RadioButton
    Friend WithEvents nextbut As System.Windows.Forms.Button
    Friend WithEvents helpImg As System.Windows.Forms.ImageList
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents HelpPnl As System.Windows.Forms.Panel
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents MotoareLv As System.Windows.Forms.ListView
    Friend WithEvents listpan As System.Windows.Forms.Panel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents DataSet1 As System.Data.DataSet
    Friend WithEvents undobut As System.Windows.Forms.Button
    Friend WithEvents listv As System.Windows.Forms.ListView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents delbut As System.Windows.Forms.Button
    Friend WithEvents modbut As System.Windows.Forms.Button
    Friend WithEvents addbut As System.Windows.Forms.Button
    Friend WithEvents back2but As System.Windows.Forms.Button
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cfgHelpPnl As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TcpClient1 As Indy.Sockets.IndyTCPClient.TCPClient
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' A button field named just Button, which shadows the type name inside this class, so the full
    ''' System.Windows.Forms.Button name is needed to mean the type.
    ''' </summary>
    Friend WithEvents Button As System.Windows.Forms.Button

    ''' <summary>
    ''' WinForms and ActiveX controls such as AxWebBrowser require a single-threaded apartment;
    ''' without this attribute, creating the browser controls throws a ThreadStateException.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        ' Blocks until the form closes, then Main returns and the process ends.
        Application.Run(New MainFrm)
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call, not during finalization, so managed
        ' components are released only then.
        If disposing Then
            ' The Nothing check avoids a NullReferenceException when no component container was
            ' ever assigned.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs whether or not disposing is True, so the base form always releases its own handle
        ' and child controls.
        MyBase.Dispose(disposing)
    End Sub

#End Region
    ''' <summary>
    ''' Form-level so a stream opened in one handler can be written by another. Dispose above only
    ''' disposes components, so these are closed only where code explicitly does so.
    ''' </summary>
    Dim fl As FileStream
    Dim wr As StreamWriter
    Dim dbpath As String

#Region "globals"
    Public sitetype As Boolean 'true = supplier false = user
    ''' <summary>
    ''' Shared means one row for all MainFrm instances rather than one per window. It is Nothing
    ''' until first assigned.
    ''' </summary>
    Public Shared temprow As DataRow 'holds changed and new row until database addition
    ''' <summary>
    ''' Both names are Integer arrays and stay Nothing until sized with ReDim, so reading them
    ''' before that throws.
    ''' </summary>
    Dim sbuffer(), ubuffer() As Integer 'used as buffer for restore in event of an undo operation
    Dim sBMP As Bitmap ' holds icons of all the sites and their state (black, yellow, red, green) and bitmaps
    Dim bBMP As Bitmap ' holds yellow, red, green, white, mask and merged images
    Dim cBMP As Bitmap ' data loaded from database, so as not to have to reload from disk every time
    Dim scounter As Integer ' holds number of sites loaded
    ''' <summary>
    ''' Integer counter starting at 0.
    ''' </summary>
    Dim ucounter As Integer
#End Region

#Region "Database access globals"
    Dim ds As DataSet
    Dim DbCon As OleDbConnection
    ''' <summary>
    ''' In VB.NET a single As clause types every name in the list, so both adapters are
    ''' OleDbDataAdapter.
    ''' </summary>
    Dim SProfAdapter, UProfAdapter As OleDbDataAdapter
    Dim dr As OleDbDataReader
    ''' <summary>
    ''' Both are Integer arrays that are Nothing until allocated.
    ''' </summary>
    Private userlist(), sitelist() As Integer  'array used to store the point number of users/sites that the user changes and to send back to spiroreader
    Private settingspath As String ' holds the fully qualified path of the spiro settings.cfg file
    ''' <summary>
    ''' Starts False, so the form counts as unauthenticated until code sets it True.
    ''' </summary>
    Private autentificat As Boolean 'True if user has submitted proper credentials
    ''' <summary>
    ''' Stays 0 until assigned.
    ''' </summary>
    Private defaultTimeout As Integer

    ''' <summary>
    ''' Both are Strings starting as Nothing, so string operations on them need a value first.
    ''' </summary>
    Dim SprofileID, UprofileID As String 'holds the profileID of the current display
    Dim LastUpDate As String
    Dim ConUser, ConPass As String
#End Region
#Region "Auto Sizing"
    ''' <summary>
    ''' Size is a value type, so each of these starts at width 0 and height 0 until captured.
    ''' </summary>
    Dim frmsizeChoice, choiceSize, lv1size, browserpnlsize As Size
    Dim rPanelSize, lPanelSize As Size
    ''' <summary>
    ''' Point starts at (0, 0).
    ''' </summary>
    Dim rPanelLocation, choiceLocation, lPanelLocation As Point

#End Region
#Region "Navigation"
    ''' <summary>
    ''' All three are Strings starting as Nothing.
    ''' </summary>
    Dim oldSBText, curentUrl, firstp As String
    Dim NrMotSelected As Integer
    ''' <summary>
    ''' Both are Strings under the single As clause.
    ''' </summary>
    Dim IDMorCurrent, guide As String
    Dim nrMotCurrent As Integer
#End Region

#Region "TcpClient1 send note to Spiro"

    Private serverIP As String
    Private serverport As Integer
    Private enginename As String
    ''' <summary>
    ''' Socket client from System.Net.Sockets, separate from the two Indy clients above. Together
    ''' with serverIP and serverport, it holds what a connection needs, and all start empty (Nothing
    ''' or 0).
    ''' </summary>
    Private client As TcpClient
    ''' <summary>
    ''' Starts as Nothing and holds the stream used for reads and writes on a connection once one is
    ''' opened.
    ''' </summary>
    Private stream As NetworkStream
    ''' <summary>
    ''' NrOfPages and CurentPage both start at 0.
    ''' </summary>
    Private NrOfPages As Integer
    Private CurentPage As Integer

#End Region
#Region "TcpClient2 Test site click"

    Dim NrofComponents As Integer
    ''' <summary>
    ''' Boolean starting False.
    ''' </summary>
    Dim stopbt As Boolean
#End Region
#Region "MotoareFiltrare Database"
    Dim DBMotoareConnStr As String
#End Region
#Region "DBMotoare Access"
    ''' <summary>
    ''' Integer starting at 0.
    ''' </summary>
    Dim lind As Integer
    ''' <summary>
    ''' String array that is Nothing until assigned or sized.
    ''' </summary>
    Dim row() As String
#End Region
End Class
End Namespace
