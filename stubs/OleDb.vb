' Stand-in for System.Data.OleDb and the Jet/Access engine behind it: Mono has no OLE DB and this
' machine no Jet. Only the OleDb classes and members that the program calls are here; they hand on
' to SQLite through Mono.Data.Sqlite. The connection string's Data Source names the database file,
' and SQLite's errors reach the program as OleDbException.

Namespace System.Data.OleDb

    ''' <summary>
    ''' The real OleDbException derives from DbException through ExternalException, so a Catch for
    ''' either of those catches it there but not this one, which derives from Exception directly.
    ''' </summary>
    Public Class OleDbException
        Inherits Exception
        Friend Sub New(ByVal inner As Mono.Data.Sqlite.SqliteException)
            MyBase.New(inner.Message, inner)
        End Sub

        Friend Shared Function Run(Of T)(ByVal work As Func(Of T)) As T
            Try
                Return work()
            Catch ex As Mono.Data.Sqlite.SqliteException
                Throw New OleDbException(ex)
            End Try
        End Function
    End Class

    Public Class OleDbConnection
        Inherits ComponentModel.Component
        Friend ReadOnly Sqlite As New Mono.Data.Sqlite.SqliteConnection
        Friend ReadOnly Readers As New Collections.Generic.List(Of OleDbDataReader)
        Private text As String

        Public Property ConnectionString() As String
            Get
                Return text
            End Get
            Set(ByVal value As String)
                text = value
                Dim parts As New Common.DbConnectionStringBuilder
                parts.ConnectionString = value
                ' Only the Data Source keyword is passed on; Provider and every other keyword are
                ' dropped, whereas the real class hands them to the OLE DB provider.
                Sqlite.ConnectionString = "Data Source=" & CStr(parts("Data Source"))
            End Set
        End Property

        Public Sub Open()
            Sqlite.Open()
        End Sub

        ''' <summary>As with OLE DB, closing the connection closes its open readers.</summary>
        Public Sub Close()
            Readers.ForEach(Sub(reader) reader.Close())
            Readers.Clear()
            Sqlite.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Inherits ComponentModel.Component
        Friend ReadOnly Sqlite As New Mono.Data.Sqlite.SqliteCommand
        Private owner As OleDbConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Property CommandText() As String
            Get
                Return Sqlite.CommandText
            End Get
            Set(ByVal value As String)
                Sqlite.CommandText = value
            End Set
        End Property

        Public Property Connection() As OleDbConnection
            Get
                Return owner
            End Get
            Set(ByVal value As OleDbConnection)
                owner = value
                ' Assigning Nothing throws NullReferenceException here because value.Sqlite is
                ' read, while the real property accepts Nothing.
                Sqlite.Connection = value.Sqlite
            End Set
        End Property

        Public Function ExecuteReader() As OleDbDataReader
            Dim reader As New OleDbDataReader(OleDbException.Run(Function() Sqlite.ExecuteReader()))
            owner.Readers.Add(reader)
            Return reader
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return OleDbException.Run(Function() Sqlite.ExecuteNonQuery())
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly rows As Mono.Data.Sqlite.SqliteDataReader

        Friend Sub New(ByVal reader As Mono.Data.Sqlite.SqliteDataReader)
            rows = reader
        End Sub

        Public Function Read() As Boolean
            Return rows.Read()
        End Function

        Public Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return rows.IsDBNull(ordinal)
        End Function

        Public Function GetString(ByVal ordinal As Integer) As String
            Return rows.GetString(ordinal)
        End Function

        Public Sub Close()
            rows.Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Inherits ComponentModel.Component
        Friend ReadOnly Sqlite As New Mono.Data.Sqlite.SqliteDataAdapter
        Public Property SelectCommand() As OleDbCommand

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Sqlite.SelectCommand = SelectCommand.Sqlite
            Return OleDbException.Run(Function() Sqlite.Fill(dataSet))
        End Function

        Public Function Update(ByVal dataSet As DataSet) As Integer
            Return OleDbException.Run(Function() Sqlite.Update(dataSet))
        End Function
    End Class

    ''' <summary>Makes the adapter's insert, update and delete commands from its select command.</summary>
    Public Class OleDbCommandBuilder
        Private ReadOnly builder As Mono.Data.Sqlite.SqliteCommandBuilder

        Public Sub New(ByVal adapter As OleDbDataAdapter)
            builder = New Mono.Data.Sqlite.SqliteCommandBuilder(adapter.Sqlite)
        End Sub
    End Class
End Namespace
