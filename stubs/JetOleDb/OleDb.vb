' Stand-in for the Access (Jet 4.0) OLE DB provider (System.Data.OleDb over Microsoft.Jet.OLEDB.4.0) that 010_pjtConvert's
' WinVis conversion reads its legacy database through. The database file is a DataSet XML file (its tables with their
' schema); the connection loads its tables into an SQLite database in memory (Mono.Data.Sqlite) and runs the program's
' Access SQL there, turned into SQLite's: the [<database file>].[table] prefixes go (one database), #date# literals become
' text dates, positional ? parameters take the parameters in order, Jet's WITH DISALLOW NULL goes. Only the members the
' conversion calls.
Imports System.Collections.Generic
Imports System.Data.Common
Imports System.Linq
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Enum OleDbType
        [Date] = 7
    End Enum

    Public NotInheritable Class OleDbConnection
        Inherits DbConnection

        Private _connectionString As String = ""
        Private _dataSource As String = ""
        Private _db As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return _connectionString
            End Get
            Set(value As String)
                _connectionString = value
                Dim builder As New DbConnectionStringBuilder With {.ConnectionString = value}
                _dataSource = If(builder.ContainsKey("Data Source"), CStr(builder("Data Source")), "")
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return _dataSource
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return _dataSource
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                ' This is always a fixed text, even while the connection is closed; the real
                ' OleDbConnection reports the provider's version and throws when the connection is
                ' not open.
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return If(_db Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Friend ReadOnly Property Db As SqliteConnection
            Get
                Return _db
            End Get
        End Property

        ''' <summary>Loads the database file's tables into SQLite.</summary>
        Public Overrides Sub Open()
            ' A second Open on an open connection does nothing here, whereas the real
            ' OleDbConnection throws InvalidOperationException.
            If _db IsNot Nothing Then Return
            If Not IO.File.Exists(_dataSource) Then Throw New OleDbException("Could not find file '" & _dataSource & "'.")
            Dim source As New DataSet
            source.ReadXml(_dataSource, XmlReadMode.ReadSchema)
            _db = New SqliteConnection("Data Source=:memory:")
            _db.Open()
            For Each table As DataTable In source.Tables
                Dim columns = table.Columns.Cast(Of DataColumn).ToList()
                Using create = _db.CreateCommand()
                    create.CommandText = "CREATE TABLE [" & table.TableName & "] (" & String.Join(", ", columns.Select(Function(c) "[" & c.ColumnName & "] " & SqliteType(c.DataType))) & ")"
                    create.ExecuteNonQuery()
                End Using
                For Each row As DataRow In table.Rows
                    Using insert = _db.CreateCommand()
                        insert.CommandText = "INSERT INTO [" & table.TableName & "] VALUES (" & String.Join(", ", columns.Select(Function(c, i) "@p" & i)) & ")"
                        For i = 0 To columns.Count - 1
                            insert.Parameters.Add(New SqliteParameter("@p" & i, row(i)))
                        Next
                        insert.ExecuteNonQuery()
                    End Using
                Next
            Next
        End Sub

        Private Shared Function SqliteType(type As Type) As String
            Select Case Type.GetTypeCode(type)
                Case TypeCode.Byte, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.Boolean : Return "INTEGER"
                Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal : Return "REAL"
                Case TypeCode.DateTime : Return "DATETIME"
                Case TypeCode.String : Return "TEXT"
                Case Else : Return "BLOB"
            End Select
        End Function

        Public Overrides Sub Close()
            If _db Is Nothing Then Return
            _db.Close()
            _db = Nothing
        End Sub

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Return _db.BeginTransaction(isolationLevel)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function

        ''' <summary>The program's Access SQL as SQLite runs it.</summary>
        Friend Function ToSqlite(sql As String) As String
            If _dataSource <> "" Then sql = sql.Replace("[" & _dataSource & "].", "")
            sql = Regex.Replace(sql, "\s*WITH\s+DISALLOW\s+NULL", "", RegexOptions.IgnoreCase)
            ' Outside quoted text: #date# literals and ? parameters.
            Dim parts = Regex.Split(sql, "('(?:[^']|'')*')")
            Dim number As Integer = 0
            For i = 0 To parts.Length - 1 Step 2
                parts(i) = Regex.Replace(parts(i), "#([^#]+)#", Function(m) "'" & CDate(m.Groups(1).Value).ToString("yyyy-MM-dd HH:mm:ss") & "'")
                parts(i) = Regex.Replace(parts(i), "\?", Function(m)
                                                             number += 1
                                                             Return "@p" & (number - 1)
                                                         End Function)
            Next
            Return String.Concat(parts)
        End Function
    End Class

    Public Class OleDbException
        Inherits DbException

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>The parameters in their order (Access binds by position, so several may share a name such as "?").</summary>
    Public NotInheritable Class OleDbParameterCollection
        Friend ReadOnly Items As New List(Of SqliteParameter)

        Public Function Add(name As String, type As OleDbType) As SqliteParameter
            Dim parameter As New SqliteParameter(name, If(type = OleDbType.Date, DbType.DateTime, DbType.Object))
            Items.Add(parameter)
            Return parameter
        End Function

        Public Function AddWithValue(name As String, value As Object) As SqliteParameter
            Dim parameter As New SqliteParameter(name, value)
            Items.Add(parameter)
            Return parameter
        End Function

        Public Sub AddRange(values As Array)
            Items.AddRange(values.Cast(Of SqliteParameter))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
    End Class

    Public NotInheritable Class OleDbCommand
        Inherits DbCommand

        Private ReadOnly _parameters As New OleDbParameterCollection()
        Private _connection As OleDbConnection

        Public Sub New()
        End Sub

        Public Sub New(commandText As String, connection As OleDbConnection)
            Me.CommandText = commandText
            _connection = connection
        End Sub

        Public Overrides Property CommandText As String
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property UpdatedRowSource As UpdateRowSource
        Public Overrides Property DesignTimeVisible As Boolean

        Public Shadows Property Connection As OleDbConnection
            Get
                Return _connection
            End Get
            Set(value As OleDbConnection)
                _connection = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return _connection
            End Get
            Set(value As DbConnection)
                _connection = CType(value, OleDbConnection)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                ' Reading the parameters through the DbCommand base throws here; the real
                ' OleDbCommand returns its parameter collection.
                Throw New NotSupportedException("Parameters")
            End Get
        End Property

        Protected Overrides Property DbTransaction As DbTransaction

        ''' <summary>The SQLite command for this text: the parameters are named in their order (Access binds by position).</summary>
        Private Function Prepared() As SqliteCommand
            If _connection Is Nothing OrElse _connection.State <> ConnectionState.Open Then Throw New InvalidOperationException("The connection is not open.")
            Dim command As New SqliteCommand(_connection.ToSqlite(CommandText), _connection.Db)
            For i = 0 To _parameters.Count - 1
                Dim given = _parameters.Items(i)
                command.Parameters.Add(New SqliteParameter("@p" & i, given.DbType) With {.Value = If(given.Value, DBNull.Value)})
            Next
            Return command
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Return Prepared().ExecuteNonQuery()
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Return Prepared().ExecuteScalar()
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            ' CloseConnection is dropped, so closing the reader leaves the connection open, unlike
            ' the real command, which closes the connection together with the reader.
            Return Prepared().ExecuteReader(behavior And Not CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' This does nothing; the real command attempts to cancel a running statement.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>
        ''' This does nothing, unlike the real command, which prepares the statement on the open
        ''' connection.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            ' This gives a SqliteParameter, where the real command creates an OleDbParameter.
            Return New SqliteParameter()
        End Function
    End Class

    Public NotInheritable Class OleDbDataAdapter
        Inherits DbDataAdapter

        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            MyBase.SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Shadows Property SelectCommand As OleDbCommand
            Get
                Return CType(MyBase.SelectCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.SelectCommand = value
            End Set
        End Property
    End Class

End Namespace
