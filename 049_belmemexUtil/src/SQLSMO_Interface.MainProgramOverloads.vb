Imports System.Data.SqlClient

Namespace belmemex.util

    ''' <summary>
    ''' The forms of the SQLSMO_Interface calls the main program (016) makes: attach status as a
    ''' flag, attach-file check with status code, column change, script run and server facts.
    ''' </summary>
    Partial Public Class SQLSMO_Interface

        ''' <summary>attached tells whether the database is attached; False only when the server could not be asked.</summary>
        Public Function IsDBAttached(ByVal database As String, ByRef attached As Boolean, Optional ByVal show_errors As Boolean = False, Optional ByRef last_error As Exception = Nothing) As Boolean
            Try
                Dim table As DataTable = Nothing
                attached = IsDBAttached(database, table)
                Return True
            Catch ex As Exception
                last_error = ex
                attached = False
                If show_errors Then InformUser.ProgramError(ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Whether the data file can be attached to this server: 0 yes, -2 no server, -3 the file cannot
        ''' be used. server_version names this server; the file's own version cannot be read before it
        ''' is attached, so mdf_version is given as the server's.
        ''' </summary>
        Public Function isDBFValidForSQLAttachment(ByVal data_file As String, ByRef mdf_version As String, ByRef server_version As String) As Integer
            Try
                If _connection Is Nothing Then Return -2
                If Not isDBFValidForSQLAttachment(data_file) Then Return -3
                Using command As New SqlCommand("select cast(SERVERPROPERTY('ProductVersion') as varchar(128))", _connection)
                    server_version = CStr(command.ExecuteScalar())
                End Using
                mdf_version = server_version
                Return 0
            Catch ex As Exception
                Debug.DisplayError(ex, "isDBFValidForSQLAttachment")
                Return -3
            End Try
        End Function

        ''' <summary>Attaches the data file and its log file (001's queue).</summary>
        Public Function attachDB(ByVal database As String, ByVal data_file As String, ByVal log_file As String, ByVal show_errors As Boolean, ByRef last_error As Exception) As Boolean
            Dim error_text As String = ""
            Dim result = attachDB(database, data_file, log_file, error_text)
            If Not result Then
                last_error = New Exception(error_text)
                If show_errors Then InformUser.ProgramError(error_text)
            End If
            Return result
        End Function

        ''' <summary>Attaches the data file alone (the server makes a new log file).</summary>
        Public Function attachDB(ByVal database As String, ByVal data_file As String, ByVal with_log As Boolean, ByRef last_error As Exception) As Boolean
            Dim error_text As String = ""
            Dim result = attachDB(database, data_file, "", error_text)
            If Not result Then last_error = New Exception(error_text)
            Return result
        End Function

        ''' <summary>Adds (action 0) or changes (action 1) a column of a table: type(size), NULL or NOT NULL. A failure's reason is added to log (001 and 011 keep their trace there).</summary>
        Public Function modify_db(ByVal database As String, ByVal action As Integer, ByVal table_name As String, ByVal column_name As String, ByVal type As String, ByVal size As Integer, ByVal nullable As Boolean, Optional ByRef log As String = "") As Boolean
            Dim definition = Quote(column_name) & " " & type & If(size > 0, "(" & size & ")", "") & If(nullable, " NULL", " NOT NULL")
            Dim error_text As String = ""
            Dim result = SMOScriptExecute(database, "ALTER TABLE " & Quote(table_name) & If(action = 0, " ADD ", " ALTER COLUMN ") & definition, error_text)
            If Not result Then log &= error_text & Environment.NewLine
            Return result
        End Function

        ''' <summary>Runs a script; show_errors shows a failure to the user.</summary>
        Public Function SMOScriptExecute(ByVal database As String, ByVal script As String, ByVal show_errors As Boolean, ByVal split_batches As Boolean) As Boolean
            Dim error_text As String = ""
            Dim result = SMOScriptExecute(database, script, error_text)
            If Not result AndAlso show_errors Then InformUser.ProgramError(error_text)
            Return result
        End Function

        ''' <summary>Runs a script and fills result with the tables its batches return (001, 011: "select * from db_info").</summary>
        Public Function SMOScriptExecute(ByVal database As String, ByVal script As String, ByVal show_errors As Boolean, ByVal split_batches As Boolean, ByRef result As DataSet) As Boolean
            Try
                If result Is Nothing Then result = New DataSet
                If database <> "" Then _connection.ChangeDatabase(database)
                Dim batches = If(split_batches, Text.RegularExpressions.Regex.Split(script, "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.IgnoreCase), {script})
                For Each batch In batches
                    If batch.Trim = "" Then Continue For
                    Using command As New SqlCommand(batch, _connection), adapter As New SqlDataAdapter(command)
                        command.CommandTimeout = If(_token IsNot Nothing AndAlso _token.Timeout > 0, _token.Timeout, 30)
                        adapter.Fill(result)
                    End Using
                Next
                Return True
            Catch ex As Exception
                If show_errors Then InformUser.ProgramError(ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>Server facts into the arguments: version, product level, server name, edition, engine edition, collation, instance.</summary>
        Public Sub RDMS_Info(ByRef version As String, ByRef product_level As String, ByRef server_name As String, ByRef edition As String, ByRef engine_edition As String, ByRef collation As String, ByRef instance_name As String)
            Using command As New SqlCommand("select cast(SERVERPROPERTY('ProductVersion') as varchar(128)), cast(SERVERPROPERTY('ProductLevel') as varchar(128)), cast(@@SERVERNAME as varchar(128)), cast(SERVERPROPERTY('Edition') as varchar(128)), cast(SERVERPROPERTY('EngineEdition') as varchar(128)), cast(SERVERPROPERTY('Collation') as varchar(128)), cast(SERVERPROPERTY('InstanceName') as varchar(128))", _connection)
                Using reader = command.ExecuteReader()
                    If reader.Read() Then
                        version = If(reader.IsDBNull(0), "", reader.GetString(0))
                        product_level = If(reader.IsDBNull(1), "", reader.GetString(1))
                        server_name = If(reader.IsDBNull(2), "", reader.GetString(2))
                        edition = If(reader.IsDBNull(3), "", reader.GetString(3))
                        engine_edition = If(reader.IsDBNull(4), "", reader.GetString(4))
                        collation = If(reader.IsDBNull(5), "", reader.GetString(5))
                        instance_name = If(reader.IsDBNull(6), "", reader.GetString(6))
                    End If
                End Using
            End Using
        End Sub

        ''' <summary>isDBFValidForSQLAttachment with the configuration tool's error argument (the status as DBFStatus).</summary>
        Public Function isDBFValidForSQLAttachment(ByVal data_file As String, ByRef mdf_version As String, ByRef server_version As String, ByRef last_error As Exception) As Integer
            Return isDBFValidForSQLAttachment(data_file, mdf_version, server_version)
        End Function

        ''' <summary>Whether the server of the token answers (initialize must have run).</summary>
        Public Function testConnection() As Boolean
            Try
                If _connection Is Nothing Then Return False
                Using command As New SqlCommand("select 1", _connection)
                    command.ExecuteScalar()
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>The name (label) of the site the database holds; "" when it holds none.</summary>
        Public Function siteLabel(ByVal database As String) As String
            Using command As New SqlCommand("select top 1 user_tag_ident from " & Quote(database) & ".dbo.site", _connection)
                Dim value = command.ExecuteScalar()
                Return If(value Is Nothing OrElse IsDBNull(value), "", CStr(value))
            End Using
        End Function

        ''' <summary>Ends every other connection to the database (single user and back).</summary>
        Public Sub KillAllConnections(ByVal database As String)
            Execute("ALTER DATABASE " & Quote(database) & " SET SINGLE_USER WITH ROLLBACK IMMEDIATE")
            Execute("ALTER DATABASE " & Quote(database) & " SET MULTI_USER")
        End Sub

        ''' <summary>The parts of text between the separator (a service's path split at its file name).</summary>
        Public Shared Sub tokenizer(ByVal text As String, ByVal separator As String, ByRef parts() As String)
            parts = If(text, "").Split(New String() {separator}, StringSplitOptions.None)
        End Sub

        ''' <summary>
        ''' Runs the select on the server and database of environment ("login:password:server:database", as the installer
        ''' builds it from mcegold.dbc) with an SQL log-in, and fills result. A failure is thrown to the caller.
        ''' </summary>
        Public Sub query(ByRef result As DataSet, ByVal sql As String, ByVal environment As String)
            Dim parts = environment.Split(":"c)
            Dim builder As New SqlConnectionStringBuilder()
            builder.UserID = parts(0)
            builder.Password = String.Join(":", parts, 1, parts.Length - 3)
            builder.DataSource = parts(parts.Length - 2)
            builder.InitialCatalog = parts(parts.Length - 1)
            If result Is Nothing Then result = New DataSet
            Using adapter As New SqlDataAdapter(sql, builder.ConnectionString)
                adapter.Fill(result)
            End Using
        End Sub

    End Class

    ''' <summary>isDBFValidForSQLAttachment's answers: the file cannot be read, no server, older, same, newer; Unknown is never answered.</summary>
    Public Enum DBFStatus
        Error_Getting_Version = -3
        [Default] = -2
        Older_Version = -1
        Matching_Version = 0
        Newer_Version = 1
        Unknown = 2
    End Enum

End Namespace
