' Shared helpers for a database conversion tool: running SQL and OLE DB commands, formatting
' strings and dates for sync, and creating a new SQL Server database from template files. To
' create one, GetInitialDatabaseLocation gets a destination base name.
' CopyAndAttachInitialDatabaseFiles then copies the template .mdf and .ldf that
' getDatasyncDefaultDBPath locates, grants the Users group rights on the copies, and detaches any
' database already using the target name. It attaches the copies and opens a connection through
' MakeSQLConnection. GetConversionDatabase picks the source Jet database and accepts it only at
' one schema version.
Imports belmemex
Imports belmemex.util
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Runtime.InteropServices

''' <summary>
''' Every member is Shared and the class keeps no fields; the only outside state it reads is
''' mGlobal_TZ for time conversion and mGlobal_ConvType for dialog wording.
''' </summary>
Public Class clsUtil
    ''' <summary>
    ''' A failed command does not throw to the caller: the error text and the SQL that caused it are
    ''' appended to error_tracking_string, so several calls can build up one log that the caller
    ''' inspects afterwards.
    ''' </summary>
    Public Shared Sub ExecuteNonQuery(ByRef db_connection As SqlConnection, ByVal sql_cmd As String, Optional ByRef error_tracking_string As String = "")
        Try
            Dim query As SqlClient.SqlCommand = New SqlClient.SqlCommand
            query.Connection = db_connection
            query.CommandText = sql_cmd
            query.ExecuteNonQuery()

        Catch EX As Exception
            error_tracking_string += "EX - ExecuteNonQuery - " & EX.Message & Environment.NewLine & " - QUERY - " & sql_cmd & Environment.NewLine
        End Try
    End Sub

    ''' <summary>
    ''' Any exception from the OLE DB command is caught and discarded, so the caller gets no sign of
    ''' success or failure.
    ''' </summary>
    Public Shared Sub ExecuteOleNonQuery(ByRef db_connection As OleDb.OleDbConnection, ByVal query As String)
        Try
            Dim ole_cmd As New OleDb.OleDbCommand
            ole_cmd.Connection = db_connection
            ole_cmd.CommandText = query

            ole_cmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a SQL string literal, e.g. O'Neil
    ''' becomes O''Neil; a DBNull gives an empty string.
    ''' </summary>
    Public Shared Function ReplaceApostrophe(ByVal inString As Object) As String
        Try
            If IsDBNull(inString) Then
                Return ""
            End If
            If inString.IndexOf("'") <> -1 Then
                Dim b As Boolean = False
            End If
            ' The call is late-bound on Object, so a value without a String-style Replace method
            ' lands in the Catch and comes back unchanged.
            Return inString.Replace("'", "''")
        Catch ex As Exception
            Return inString
        End Try
    End Function

    Public Shared Function Trim(ByVal StringToTrim As String) As String
        If IsDBNull(StringToTrim) = True Then
            Return ""
        Else
            Return StringToTrim.Trim
        End If
    End Function
    ''' <summary>
    ''' Overload resolution picks this version when the argument is typed DBNull, so a database null
    ''' becomes an empty string without reaching String.Trim.
    ''' </summary>
    Public Shared Function Trim(ByVal StringToTrim As DBNull) As String
        Return ""
    End Function

    ''' <summary>
    ''' The folder holding the running executable; every template database path below is worked out
    ''' from here.
    ''' </summary>
    Public Shared Function GetPath() As String
        Return System.Windows.Forms.Application.StartupPath
    End Function

    'Returns application path for datasync \db\default folder
    Public Shared Function getDatasyncDefaultDBPath() As String
        ' The walk upward starts from the executable folder, and that folder itself is never
        ' tested, because the loop climbs one level before the first check.
        Dim default_db_path As String = GetPath()

        Dim last_folder As String = "mcegold"
        Dim is_compdata As Boolean = False

        ' "C:\x\recon\tools\bin" climbs to "C:\x\recon" and yields
        ' "C:\x\recon\DataSync\bin\db\default". "C:\y\mcegold\app" yields
        ' "C:\y\mcegold\DataSync\db\default".
        If default_db_path.EndsWith("bin") Then
            is_compdata = True
            last_folder = "recon" 'redevelop.. when building in Recon Designator.. there is a seperate mcegold folder in compdata.. bin folder parent is redevelop
        End If

        Do
            ' If no ancestor ends with last_folder, GetParent returns Nothing at the drive root
            ' and FullName throws; areDefaultDatabasesAvailable catches that and reports False.
            ' The match is on the path's ending, so any folder whose name merely ends with
            ' last_folder also stops the climb.
            default_db_path = System.IO.Directory.GetParent(default_db_path).FullName
        Loop While (Not default_db_path.ToLower.EndsWith(last_folder))

        default_db_path = System.IO.Path.Combine(default_db_path, "DataSync")
        If is_compdata Then
            default_db_path = System.IO.Path.Combine(default_db_path, "bin")
        End If
        default_db_path = System.IO.Path.Combine(default_db_path, "db" & System.IO.Path.DirectorySeparatorChar & "default")

        Return default_db_path
    End Function

    'gets the system .mdf and .ldf files
    Public Shared Sub getDatasyncDefaultDBFilePaths(ByRef return_default_mdf_full_path As String, _
                                                      ByRef return_default_ldf_full_path As String)
        Dim default_db_path As String = getDatasyncDefaultDBPath()

        ' Both files share the folder and the base name "default";
        ' CopyAndAttachInitialDatabaseFiles copies this pair.
        return_default_mdf_full_path = System.IO.Path.Combine(default_db_path, "default.mdf")
        return_default_ldf_full_path = System.IO.Path.Combine(default_db_path, "default.ldf")

    End Sub

    ''' <summary>
    ''' True only when both template files exist; a path that cannot be resolved counts as
    ''' unavailable rather than raising an error.
    ''' </summary>
    Public Shared Function areDefaultDatabasesAvailable() As Boolean
        Dim is_available As Boolean = False

        Dim mdf_path As String = ""
        Dim ldf_path As String = ""

        Try
            getDatasyncDefaultDBFilePaths(mdf_path, ldf_path)

            If System.IO.File.Exists(mdf_path) _
                    And System.IO.File.Exists(ldf_path) _
                Then
                is_available = True
            End If
        Catch ex As Exception
            is_available = False
        End Try

        Return is_available
    End Function
    'Purpose : The purpose is to have a common function that can be called by all db access technologies (Sql/Analysis server/etc). They need to call this function to get GMT time
    '          We should not put the time conversion code in 100 places..Incase later we find a bug in the conversion procedure..Its better to find in one place 
    '          instead of searching in entire code
    'Outputs: Will return date time in GMT
    Public Shared Function GetNowGMT() As String
        ' Uses the machine's own current time zone, unlike ConvertToGMTAndFormat, which converts
        ' with the zone held in mGlobal_TZ.
        Dim tz As TimeZone = TimeZone.CurrentTimeZone
        Dim ConversionToGMTFormat As Date = tz.ToUniversalTime(Now)
        ' The sortable "s" pattern has no fractional seconds, so nine zeros are appended to reach
        ' the fixed-width form the sync data uses.
        Dim strDate As String = ConversionToGMTFormat.ToString("s") & ".000000000"
        Return strDate

    End Function
    'purpose : data sync(Like upload and download) doesnt pass value in local time..It expects the data in GMT..All the functions in Data sync modules 
    '          pass the value to UTC format using this function
    Public Shared Function ConvertToGMTAndFormat(ByVal dt As System.DateTime) As String
        ' TimeZoneInfo.ConvertTimeToUtc treats dt as a time in mGlobal_TZ; it throws if dt's Kind
        ' disagrees with that zone, e.g. a Local-kind value paired with a non-local zone.
        Dim ConversionToGMTFormat As Date = TimeZoneInfo.ConvertTimeToUtc(dt, mGlobal_TZ)
        Dim strDate As String = ConversionToGMTFormat.ToString("s") & ".000000000"
        Return strDate
    End Function

    ''' <summary>The fractions FormatDate is asked for by name: none for plain dates, the sync test's type (6) for its events.</summary>
    Public Enum DateFormats
        yyyyMMdd = 0
        PRECEDENCE = 6
    End Enum

    ''' <summary>
    ''' The nine-digit fraction carries TestTypeID, not real sub-second time: TestTypeID 6
    ''' (DateFormats.PRECEDENCE) ends the string with ".000000006", and the default 0 gives
    ''' ".000000000", the same shape as GetNowGMT.
    ''' </summary>
    Public Shared Function FormatDate(ByVal PassedDateTime As DateTime, Optional ByVal TestTypeID As Integer = 0) As String

        Return PassedDateTime.ToString("s") & "." & Format(TestTypeID, "000000000")

    End Function
    ''' <summary>
    ''' The default pattern uses a 24-hour clock and no fraction; any other .NET DateTime format
    ''' string can be passed instead.
    ''' </summary>
    Public Shared Function FormatDateForReturnFromQuery(ByVal dt As DateTime, Optional ByVal FormatString As String = "yyyy-MM-dd HH:mm:ss") As String
        Return dt.ToString(FormatString)
    End Function

    Public Shared Function FormatDateForRandom(ByVal Expresion As Object, ByVal format As String) As String
        ' Expresion is converted to DateTime under late binding, so a value that is neither a date
        ' nor a parseable date string throws to the caller.
        Dim tempdate As DateTime = Expresion
        Return tempdate.ToString(format)
    End Function

    Public Shared Function ConvertToGMT(ByVal dt As DateTime, Optional ByVal tz As TimeZone = Nothing) As String
        ' Converts with the zone in mGlobal_TZ, the same conversion as ConvertToGMTAndFormat but
        ' without the fraction suffix.
        Return TimeZoneInfo.ConvertTimeToUtc(dt, mGlobal_TZ)
    End Function


    ''' <summary>
    ''' Returns True only when the user picks a file and its VerTable reports version 5.09. A
    ''' cancelled dialog, a wrong version, or any error while opening or reading the file returns
    ''' False.
    ''' </summary>
    Public Shared Function GetConversionDatabase(ByVal InitialDirectory As String, ByVal FileTypeName As String, _
                                                 ByVal FileExtension As String, ByRef dbPath_and_name As String, _
                                                 ByRef Form As System.Windows.Forms.Form) As Boolean
        Dim dialog_result As DialogResult
        Dim selection_dialog As OpenFileDialog = New OpenFileDialog

        Dim filter_string As String = ""

        Try

            Dim return_bool As Boolean = False

            ' Builds the standard dialog filter "Name files (*.ext)|*.ext" so only files with the
            ' given extension are listed.
            filter_string = FileTypeName & " files (*." & FileExtension & ")|*." & FileExtension
            selection_dialog.InitialDirectory = InitialDirectory
            selection_dialog.Title = "Select a " & FileTypeName & " File"
            selection_dialog.Filter = filter_string
            selection_dialog.CheckFileExists = True
            selection_dialog.Multiselect = False

            dialog_result = selection_dialog.ShowDialog(Form)

            If dialog_result = DialogResult.OK Then
                If selection_dialog.FileName <> "" Then
                    ' dbPath_and_name is written before the version check, so the caller's
                    ' variable holds the chosen path even when the function later returns False.
                    dbPath_and_name = selection_dialog.FileName

                    Dim dBDialog As OpenFileDialog = New OpenFileDialog
                    Dim dSet As DataSet = New DataSet("Emax_Cal")
                    Dim emaxCalTable As DataSet
                    Dim tempstring As String

                    Using dBConnection As OleDb.OleDbConnection = New OleDb.OleDbConnection()
                    ' The file is opened through the Jet 4.0 OLE DB provider; the Using block
                    ' closes the connection whether the check passes or fails.
                    dBConnection.ConnectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbPath_and_name
                    dBConnection.Open()

                    ' The table name is qualified with the database file path in brackets, so the
                    ' query reads VerTable from that specific file.
                    tempstring = "Select * from" & " [" & dbPath_and_name & "]" & ".[VerTable]"
                    Dim adapter As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(tempstring, dBConnection)
                    emaxCalTable = New DataSet()
                    adapter.Fill(emaxCalTable, "Ver_Table")
                    ' Reads DBVer from the first row only; an empty VerTable throws here and the
                    ' Catch turns that into a False return.
                    Dim WinvisVersion As String = emaxCalTable.Tables("Ver_Table").Rows(0).Item("DBVer")

                    ' The stored text is converted to Double, so a value such as "5.09" passes and
                    ' any other version shows the upgrade message.
                    If CDbl(WinvisVersion) = 5.09 Then
                        dbPath_and_name = selection_dialog.FileName
                        return_bool = True
                    Else
                        MessageBox.Show(MultiLang.TranslateFormat("You are currently at Winvis version {0}{1}Please upgrade your database to version 5.09 before converting.", WinvisVersion, Chr(13)), _
                                        MultiLang.Translate("Wrong WinVis Version"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        return_bool = False
                    End If
                    End Using
                End If
            End If

            Return return_bool
        Catch EX As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Keeps asking until the user picks a name whose .mdf and .ldf do not both exist, or cancels
    ''' and confirms. The chosen base name, without extension and lowercased, goes back in
    ''' dbPath_and_name.
    ''' </summary>
    Public Shared Function GetInitialDatabaseLocation(ByVal InitialDirectory As String, ByVal FileTypeName As String, _
                                                 ByVal FileExtension As String, ByRef dbPath_and_name As String) As Boolean
        Dim dialog_msg_string As String
        Dim dialog_title_string As String
        Dim message_result As DialogResult
        Dim selection_dialog As SaveFileDialog = New SaveFileDialog
        Dim dialog_result As DialogResult

        Dim filter_string As String = ""
        Dim mdf_file_path As String
        Dim ldf_file_path As String
        Dim mdf_file_exists As Boolean
        Dim ldf_file_exists As Boolean

        Try
            Dim return_bool As Boolean = False

            filter_string = FileTypeName & " files (*." & FileExtension & ")|*." & FileExtension
            selection_dialog.InitialDirectory = InitialDirectory
            selection_dialog.Title = MultiLang.Translate("Please Select Location For Your New MCEGold Database")
            selection_dialog.Filter = filter_string
            selection_dialog.FileName = "belmemex_db"
            ' The overwrite prompt is off because the loop below checks for existing .mdf and .ldf
            ' files itself and rejects them.
            selection_dialog.OverwritePrompt = False

            Do
                dialog_result = selection_dialog.ShowDialog()
                If dialog_result <> Windows.Forms.DialogResult.OK Then
                    ' The cancel warning says "creation" when a new empty database is being made
                    ' and "conversion" otherwise.
                    If mGlobal_ConvType = mGlobal.ConvType.Newdb Then
                        dialog_msg_string = MultiLang.TranslateFormat("If you do not select a location for the new database, creation will cancel.{0}Are you sure you want to cancel?", Environment.NewLine)
                    Else
                        dialog_msg_string = MultiLang.TranslateFormat("If you do not select a location for the new database, conversion will cancel.{0}Are you sure you want to cancel?", Environment.NewLine)
                    End If
                    If MessageBox.Show(dialog_msg_string, MultiLang.Translate("Database Selection Location"), _
                                       MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                        return_bool = False
                        ' Confirming the cancel leaves the loop at once; answering No falls
                        ' through, and the loop condition shows the dialog again.
                        Exit Do
                    End If
                Else
                    ' StripExtension also lowercases the path, e.g. C:\Data\New.MDF with
                    ' FileExtension "mdf" becomes c:\data\new, giving c:\data\new.mdf and
                    ' c:\data\new.ldf.
                    dbPath_and_name = StripExtension(selection_dialog.FileName, "." & FileExtension)
                    mdf_file_path = dbPath_and_name & ".mdf"
                    ldf_file_path = dbPath_and_name & ".ldf"
                    mdf_file_exists = DoesFileExist(mdf_file_path)
                    ldf_file_exists = DoesFileExist(ldf_file_path)

                    ' Either file already existing is enough to reject the name; the three
                    ' branches differ only in the title naming which file clashes.
                    If mdf_file_exists And ldf_file_exists Then
                        dialog_msg_string = MultiLang.Translate("File with this name already exists, please select a different name.")
                        dialog_title_string = MultiLang.Translate("File Already Exists")
                        message_result = MessageBox.Show(dialog_msg_string, dialog_title_string, _
                                                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ElseIf mdf_file_exists Then
                        dialog_msg_string = MultiLang.Translate("File with this name already exists, please select a different name.")
                        dialog_title_string = MultiLang.Translate("MDF File Already Exists")
                        message_result = MessageBox.Show(dialog_msg_string, dialog_title_string, _
                                                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ElseIf ldf_file_exists Then
                        dialog_msg_string = MultiLang.Translate("File with this name already exists, please select a different name.")
                        dialog_title_string = MultiLang.Translate("LDF File Already Exists")
                        message_result = MessageBox.Show(dialog_msg_string, dialog_title_string, _
                                                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        'old user entered values were good
                    End If
                End If
            Loop While (dialog_result <> Windows.Forms.DialogResult.OK And message_result <> DialogResult.Yes) Or mdf_file_exists Or ldf_file_exists

            ' Success needs an OK dialog and neither file present; the confirmed-cancel path
            ' reaches here with a non-OK result and returns False.
            If dialog_result = Windows.Forms.DialogResult.OK And Not mdf_file_exists And Not ldf_file_exists Then
                return_bool = True
            Else
                return_bool = False
            End If

            Return return_bool
        Catch EX As Exception
            Cursor.Current = Cursors.Default
            MessageBox.Show(MultiLang.Translate("Error setting up location for new database - ") & EX.Message, MultiLang.Translate("Create Initial Database"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates the new database by copying the template files and attaching them under
    ''' connect_token.Database, then returns an open connection in sql_connection. The caller's
    ''' return_message decides error handling: left as Nothing, an exception is shown in a message
    ''' box. A passed string instead receives the exception text and the detach and attach failure
    ''' texts.
    ''' </summary>
    Public Shared Function CopyAndAttachInitialDatabaseFiles(ByVal connect_token As util.ConnectionToken, _
                                                               ByRef sql_connection As SqlClient.SqlConnection, _
                                                               ByRef dest_db_path_and_name As String, _
                                                               ByRef tracking_string As String, _
                                                               Optional ByRef return_message As String = Nothing _
                                                               ) As Boolean
        Dim return_bool As Boolean = True
        Try
            ' The wait cursor is set back to the default on every return path below, including the
            ' Catch.
            Cursor.Current = Cursors.WaitCursor

            Dim db_connected As Boolean
            Dim dest_mdf_path As String = dest_db_path_and_name & ".mdf"
            Dim dest_ldf_path As String = dest_db_path_and_name & ".ldf"
            Dim default_mdf_path As String = ""
            Dim default_ldf_path As String = ""
            Dim is_attached As Boolean

            getDatasyncDefaultDBFilePaths(default_mdf_path, default_ldf_path)

            ' A failed copy throws, and the run stops before any existing database is detached. The
            ' file rights are set where the file system has them; a failure there is only tracked.
            tracking_string += "Copying MDF - " & default_mdf_path & Environment.NewLine
            ' Copies overwrite, so the destination name must already have been cleared by
            ' GetInitialDatabaseLocation if existing files are to be kept.
            System.IO.File.Copy(default_mdf_path, dest_mdf_path, True)
            SetUsersGroupToFileAndFullControl(dest_mdf_path, tracking_string)

            tracking_string += "Copying LDF - " & default_ldf_path & Environment.NewLine
            System.IO.File.Copy(default_ldf_path, dest_ldf_path, True)
            SetUsersGroupToFileAndFullControl(dest_ldf_path, tracking_string)


            ' This call's result only says whether the check ran; is_attached says whether a
            ' database with the target name is already attached.
            db_connected = checkDBAttached(connect_token, connect_token.Database, is_attached, return_message)
            If Not db_connected Then
                Cursor.Current = Cursors.Default()
                Return False
            End If
            If is_attached Then
                ' An attached database of the same name is detached first, since attaching the new
                ' files under an existing name cannot succeed.
                db_connected = detachDB(connect_token, connect_token.Database)
                If Not db_connected Then
                    Cursor.Current = Cursors.Default()
                    If Not return_message Is Nothing Then
                        return_message = MultiLang.TranslateFormat("The database failed to detach.{0}Please detach the database from the Utility program{0}and run the database conversion again.", Environment.NewLine)
                    End If
                    Return False
                End If
            End If

            ' The copied files are attached under the same name taken from the token, so the
            ' connection opened next reaches the new database.
            db_connected = attachDB(connect_token, connect_token.Database, dest_mdf_path, dest_ldf_path)
            If Not db_connected Then
                Cursor.Current = Cursors.Default()
                If Not return_message Is Nothing Then
                    return_message = MultiLang.TranslateFormat("The database failed to attach.{0}Please attach the new database from the Utility program.{0}New file Path : {1}", Environment.NewLine, dest_mdf_path)
                End If
                Return False
            End If


            ' The connection string comes from the same token; on failure MakeSQLConnection has
            ' already shown its own message, so none is set here.
            db_connected = MakeSQLConnection(connect_token.GetSqlAuthenticationConnectionString, sql_connection)
            If Not db_connected Then
                Cursor.Current = Cursors.Default()
                Return False
            End If

            Cursor.Current = Cursors.Default
            Return True
        Catch EX As Exception
            Cursor.Current = Cursors.Default
            If return_message Is Nothing Then
                MessageBox.Show(MultiLang.Translate("Error setting up new database - ") & EX.Message, MultiLang.Translate("Create Initial Database"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                return_message = EX.Message
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The copy overwrites any existing destination, then the source file's access rules are
    ''' applied to it. Errors are appended to tracking_string and reported as False.
    ''' </summary>
    Public Shared Function CopyFileAndRights(ByVal original_file_path As String, ByVal destination_file_path As String, ByRef tracking_string As String) As Boolean
        Dim return_bool As Boolean = False
        Dim file_rights As System.Security.AccessControl.FileSecurity
        Try
            System.IO.File.Copy(original_file_path, destination_file_path, True)

            Dim original_file_info As New System.IO.FileInfo(original_file_path)
            Dim copied_file_info As New System.IO.FileInfo(destination_file_path)
            file_rights = original_file_info.GetAccessControl()
            ' Protecting the rules while preserving inheritance turns the inherited entries into
            ' explicit ones, so the copy keeps the source's rights instead of inheriting from its
            ' new folder.
            file_rights.SetAccessRuleProtection(True, True)
            copied_file_info.SetAccessControl(file_rights)

            return_bool = True
        Catch ex As Exception
            tracking_string += "EX - CopyFileAndRights - " & ex.Message & Environment.NewLine
            return_bool = False
        End Try

        Return return_bool
    End Function
    ''' <summary>
    ''' The result is that of the rights change, so a successful copy whose rights could not be set
    ''' still returns False.
    ''' </summary>
    Public Shared Function CopyFileAndSetUsersGroupToFileAndFullControl(ByVal original_file_path As String, ByVal destination_file_path As String, ByRef tracking_string As String) As Boolean
        Dim return_bool As Boolean = False
        Try
            System.IO.File.Copy(original_file_path, destination_file_path, True)

            return_bool = SetUsersGroupToFileAndFullControl(destination_file_path, tracking_string)
        Catch ex As Exception
            tracking_string += "EX - CopyFileAndSetUsersGroupToFileAndFullPControl - " & ex.Message & Environment.NewLine
            return_bool = False
        End Try

        Return return_bool
    End Function
    ''' <summary>
    ''' Adds an Allow FullControl rule for the built-in local Users group to the file's existing
    ''' access list; rules already on the file stay in place.
    ''' </summary>
    Public Shared Function SetUsersGroupToFileAndFullControl(ByVal file_path As String, ByRef tracking_string As String) As Boolean
        Dim return_bool As Boolean = False

        Try
            ' The group is named by its well-known SID, so it resolves the same way regardless of
            ' the Windows display language.
            Dim users_group As New System.Security.Principal.SecurityIdentifier(Security.Principal.WellKnownSidType.BuiltinUsersSid, Nothing)
            Dim users_fileInfo As New System.IO.FileInfo(file_path)
            Dim users_fileSecurity As System.Security.AccessControl.FileSecurity = users_fileInfo.GetAccessControl()

            Dim users_FSAccessRule As New System.Security.AccessControl.FileSystemAccessRule(users_group, System.Security.AccessControl.FileSystemRights.FullControl, Security.AccessControl.AccessControlType.Allow)
            users_fileSecurity.AddAccessRule(users_FSAccessRule)
            users_fileInfo.SetAccessControl(users_fileSecurity)

            return_bool = True
        Catch ex As Exception
            tracking_string += "EX - SetUsersGroupToFileAndFullPControl - " & ex.Message & Environment.NewLine
            return_bool = False
        End Try

        Return return_bool
    End Function

    Private Shared Function StripExtension(ByVal FileName As String, ByVal extension As String) As String
        ' The name is lowercased and trimmed whether or not the extension is present, so callers
        ' always get a lowercase path back.
        Dim new_file_name As String = FileName.ToLower.Trim
        Dim ext As String = extension.ToLower.Trim
        If (new_file_name.EndsWith(ext)) Then
            ' LastIndexOf finds the suffix that EndsWith just matched, so only the final extension
            ' is removed, e.g. a.mdf.mdf becomes a.mdf.
            Dim indxOf As Integer = new_file_name.LastIndexOf(ext)
            new_file_name = new_file_name.Substring(0, indxOf)
        End If
        Return new_file_name
    End Function

    Public Shared Function DoesFileExist(ByVal FileName As String) As Boolean
        ' File.Exists returns False, without throwing, for an empty or invalid path or one the
        ' process cannot read.
        Return System.IO.File.Exists(FileName)
    End Function

    ''' <summary>
    ''' True only when the folder was newly created; an existing folder and a failed creation both
    ''' return False.
    ''' </summary>
    Public Shared Function CreateNewFolder(ByVal FullPath As String) As Boolean
        Try
            Dim di As New IO.DirectoryInfo(FullPath)
            If Not di.Exists Then
                di.Create()
                Return True
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Each call opens its own SMO session from the token, attaches the two files under dbname and
    ''' closes the session. An exception is shown in a message box and returns False.
    ''' </summary>
    Public Shared Function attachDB(ByVal connectToken As util.ConnectionToken, ByVal dbname As String,
                                    ByVal mdffile As String, ByVal ldffile As String) As Boolean

        Dim boolSuccess As Boolean = True
        Dim boolDB_attached As Boolean
        Dim smo As New util.SQLSMO_Interface


        Try

            ' make the connection
            smo.initialize(connectToken)

            boolDB_attached = smo.attachDB(dbname, mdffile, ldffile)

            If (boolDB_attached = False) Then
                boolSuccess = False
            End If

            'close connection
            smo.closeConnection()

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error attaching database: ") & ex.Message, MultiLang.Translate("Attach DB"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            boolSuccess = False
        End Try

        Return boolSuccess
    End Function
    ''' <summary>
    ''' Same session pattern as attachDB, detaching dbname; any exception is shown in a message box
    ''' and returns False.
    ''' </summary>
    Public Shared Function detachDB(ByVal connectToken As util.ConnectionToken, ByVal dbname As String) As Boolean

        Dim boolSuccess As Boolean = True
        Dim boolDB_detached As Boolean
        Dim smo As New util.SQLSMO_Interface


        Try

            ' make the connection
            smo.initialize(connectToken)

            boolDB_detached = smo.detachDB(dbname, True)

            If (boolDB_detached = False) Then
                boolSuccess = False
            End If

            'close connection
            smo.closeConnection()

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error attaching database: ") & ex.Message, MultiLang.Translate("Detach DB"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            boolSuccess = False
        End Try

        Return boolSuccess
    End Function
    ''' <summary>
    ''' The return value reports whether the lookup could be run; the answer itself comes back in
    ''' IsAttached.
    ''' </summary>
    Public Shared Function checkDBAttached(ByVal connectToken As util.ConnectionToken, ByVal dbname As String,
                                    ByRef IsAttached As Boolean, Optional ByRef errorStr As String = Nothing) As Boolean

        Dim boolSuccess As Boolean = True
        Dim smo As New util.SQLSMO_Interface
        ' IsAttached is cleared before the lookup, so a failed check never leaves the caller's
        ' earlier value in place.
        IsAttached = False
        Try

            ' make the connection
            smo.initialize(connectToken)

            smo.IsDBAttached(dbname, IsAttached)

            'close connection
            smo.closeConnection()

        Catch ex As Exception
            ' The error text is written only when the caller passed a non-Nothing string, the same
            ' convention as return_message in CopyAndAttachInitialDatabaseFiles.
            If Not errorStr Is Nothing Then
                errorStr = MultiLang.Translate("Error searching for database: ") & ex.Message
            End If

            boolSuccess = False
        End Try

        Return boolSuccess
    End Function

    ''' <summary>
    ''' clsconvert.MakeConnection fills sql_connection; both a False result and an exception show
    ''' the same message and return False.
    ''' </summary>
    Public Shared Function MakeSQLConnection(ByVal SQL_connection_string As String, ByRef sql_connection As System.Data.SqlClient.SqlConnection) As Boolean
        Dim mSqlConverter As New clsconvert

        Try
            Cursor.Current = Cursors.WaitCursor

            mSqlConverter = New clsconvert

            If mSqlConverter.MakeConnection(SQL_connection_string, sql_connection) Then
                Return True
            Else
                MessageBox.Show(MultiLang.Translate("Unable to make connection."), MultiLang.Translate("Connection Failed"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Unable to make connection."), MultiLang.Translate("Connection Failed"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            ' Finally resets the cursor on every path, including the two early returns inside the
            ' Try.
            Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' A DBNull gives an empty string; any other value is converted to String under late binding,
    ''' so Nothing comes back as Nothing.
    ''' </summary>
    Public Shared Function GetStringValue(var) As String
        If var Is DBNull.Value Then
            Return ""
        Else
            Return var
        End If
    End Function

    ''' <summary>
    ''' Returns the hexadecimal text of inputDec, left-padded with zeros to at least MinLength
    ''' digits, e.g. "255" with MinLength "4" gives "00FF". Any conversion failure returns "0".
    ''' </summary>
    Public Shared Function convertDecimalToHex(ByVal inputDec As String, Optional ByVal MinLength As String = "1") As String
        Dim tempstring As String
        Try

            ' The width is capped at 16; this only limits padding, and a longer hex value is not
            ' shortened.
            If CDbl(MinLength) > 16 Then
                MinLength = 16
            End If

            tempstring = Hex(inputDec)

            While tempstring.Length < CDbl(MinLength)
                tempstring = "0" & tempstring
            End While

            Return tempstring
        Catch ex As Exception
            Return "0"
        End Try
    End Function



End Class
