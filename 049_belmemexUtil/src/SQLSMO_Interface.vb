Imports System.Data.SqlClient

Namespace belmemex.util

    ''' <summary>
    ''' Server-level database work through SqlClient: attach, detach, checks, scripts and plain
    ''' selects against the server of a connection token. initialize must run first.
    ''' </summary>
    Partial Public Class SQLSMO_Interface

        Private _token As ConnectionToken
        Private _connection As SqlConnection

        ''' <summary>The default sa password of the bundled MCEGold_EE instance, from the setting MCEGoldEEDefaultPassword.</summary>
        Public Shared Function getMCEGoldEEDefaultPassword(ByVal server As String) As String
            Dim value = Configuration.ConfigurationManager.AppSettings("MCEGoldEEDefaultPassword")
            Return If(value, "")
        End Function

        ''' <summary>Connects to the token's server (master database when use_master). False with the reason in error_text.</summary>
        Public Function initialize(ByVal token As ConnectionToken, Optional ByVal use_master As Boolean = True, Optional ByRef error_text As String = "") As Boolean
            closeConnection()
            _token = token
            Try
                Dim builder As New SqlConnectionStringBuilder(token.GetSqlAuthenticationConnectionString())
                If use_master Then builder.InitialCatalog = "master"
                _connection = New SqlConnection(builder.ConnectionString)
                _connection.Open()
                error_text = ""
                Return True
            Catch ex As Exception
                error_text = ex.Message
                _connection = Nothing
                ' The server object this stands for connects to the server alone: where the token's database is not
                ' there (not attached yet), the connection is made on master, and the calls name their database.
                If Not use_master Then Return initialize(token, True, error_text)
                Return False
            End Try
        End Function

        Public Sub closeConnection()
            If _connection IsNot Nothing Then
                _connection.Close()
                _connection = Nothing
            End If
        End Sub

        Private Function Execute(ByVal sql As String, ParamArray parameters() As SqlParameter) As Integer
            Using command As New SqlCommand(sql, _connection)
                command.CommandTimeout = If(_token IsNot Nothing AndAlso _token.Timeout > 0, _token.Timeout, 30)
                command.Parameters.AddRange(parameters)
                Return command.ExecuteNonQuery()
            End Using
        End Function

        Private Shared Function Quote(ByVal name As String) As String
            Return "[" & name.Replace("]", "]]") & "]"
        End Function

        ''' <summary>Runs the select against the database and fills result (a table named after the database).</summary>
        Public Function runSQLSelect(ByVal database As String, ByVal sql As String, ByRef result As DataSet) As Boolean
            Try
                If result Is Nothing Then result = New DataSet
                _connection.ChangeDatabase(database)
                Using adapter As New SqlDataAdapter(sql, _connection)
                    adapter.Fill(result)
                End Using
                Return True
            Catch ex As Exception
                Debug.DisplayError(ex, "runSQLSelect")
                Return False
            End Try
        End Function

        ''' <summary>Runs a script: its batches (split on lines holding only GO) one after another.</summary>
        Public Function SMOScriptExecute(ByVal database As String, ByVal script As String, Optional ByRef error_text As String = "") As Boolean
            Try
                If database <> "" Then _connection.ChangeDatabase(database)
                For Each batch In Text.RegularExpressions.Regex.Split(script, "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.IgnoreCase)
                    If batch.Trim <> "" Then Execute(batch)
                Next
                error_text = ""
                Return True
            Catch ex As Exception
                error_text = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Runs a change statement (sql) in the database.</summary>
        Public Function modify_db(ByVal database As String, ByVal sql As String) As Boolean
            Return SMOScriptExecute(database, sql)
        End Function

        ''' <summary>Fills result with the attached database of that name (table databases: name, physical_name); True when attached.</summary>
        Public Function IsDBAttached(ByVal database As String, Optional ByRef result As DataTable = Nothing) As Boolean
            result = New DataTable("databases")
            Using command As New SqlCommand("select d.name, f.physical_name from sys.databases d inner join sys.master_files f on f.database_id = d.database_id and f.type = 0 where d.name = @name", _connection)
                command.Parameters.AddWithValue("@name", database)
                Using adapter As New SqlDataAdapter(command)
                    adapter.Fill(result)
                End Using
            End Using
            Return result.Rows.Count > 0
        End Function

        ''' <summary>The data file of an attached database; "" when it is not attached.</summary>
        Public Function databasePath(ByVal database As String) As String
            Dim table As DataTable = Nothing
            If IsDBAttached(database, table) Then Return table.Rows(0)("physical_name").ToString
            Return ""
        End Function

        ''' <summary>Attaches the data file (and its log when given) as the database.</summary>
        Public Function attachDB(ByVal database As String, ByVal data_file As String, Optional ByVal log_file As String = "", Optional ByRef error_text As String = "") As Boolean
            Try
                Dim sql = "CREATE DATABASE " & Quote(database) & " ON (FILENAME = @data)"
                Dim parameters As New List(Of SqlParameter) From {New SqlParameter("@data", data_file)}
                If log_file <> "" Then
                    sql &= ", (FILENAME = @log)"
                    parameters.Add(New SqlParameter("@log", log_file))
                End If
                Execute(sql & " FOR ATTACH", parameters.ToArray)
                error_text = ""
                Return True
            Catch ex As Exception
                error_text = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Detaches the database (closing its connections first).</summary>
        Public Function detachDB(ByVal database As String, Optional ByRef error_text As String = "") As Boolean
            Try
                _connection.ChangeDatabase("master")
                Execute("ALTER DATABASE " & Quote(database) & " SET SINGLE_USER WITH ROLLBACK IMMEDIATE")
                Execute("EXEC sp_detach_db @dbname", New SqlParameter("@dbname", database))
                error_text = ""
                Return True
            Catch ex As Exception
                error_text = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>True when the file exists and is a SQL Server data file (.mdf) not in use by an attached database.</summary>
        Public Function isDBFValidForSQLAttachment(ByVal data_file As String) As Boolean
            If Not File.Exists(data_file) OrElse Not Path.GetExtension(data_file).Equals(".mdf", StringComparison.OrdinalIgnoreCase) Then Return False
            Using command As New SqlCommand("select count(*) from sys.master_files where physical_name = @file", _connection)
                command.Parameters.AddWithValue("@file", data_file)
                Return CInt(command.ExecuteScalar()) = 0
            End Using
        End Function

        Public Function RDMS_Info() As DataSet
            Dim ds As New DataSet
            Using adapter As New SqlDataAdapter("select cast(SERVERPROPERTY('ProductVersion') as varchar(128)) as version, cast(SERVERPROPERTY('Edition') as varchar(128)) as edition, cast(SERVERPROPERTY('ProductLevel') as varchar(128)) as product_level, @@SERVERNAME as server_name", _connection)
                adapter.Fill(ds, "RDMS_Info")
            End Using
            Return ds
        End Function

        Public Function getDBCompatibilityLevel(ByVal database As String) As Integer
            Using command As New SqlCommand("select compatibility_level from sys.databases where name = @name", _connection)
                command.Parameters.AddWithValue("@name", database)
                Dim value = command.ExecuteScalar()
                If value Is Nothing Then Return -1
                Return CInt(value)
            End Using
        End Function

        Public Function setDBCompatibilityLevel(ByVal database As String, ByVal level As Integer) As Boolean
            Try
                Execute("ALTER DATABASE " & Quote(database) & " SET COMPATIBILITY_LEVEL = " & level)
                Return True
            Catch ex As Exception
                Debug.DisplayError(ex, "setDBCompatibilityLevel")
                Return False
            End Try
        End Function

    End Class

End Namespace
