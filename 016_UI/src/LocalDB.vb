''' <summary>
''' Checks, swaps and reads version data for a local SQL Server database, showing translated message
''' boxes when something fails. FieldTesterLocalDBIsAttached and DoesDatabaseHaveAssets each open a
''' SQLSMO_Interface from a ConnectionToken, run one check and close it again.
''' AttachDifferentDatabase first passes a chosen .mdf through AllowDBToBeAttached and only then
''' detaches the current database. It attaches the new file under the same database name and raises
''' its compatibility level through checkAndUpdateDBCompatibilityLevel. The ISN helpers read an
''' encoded XML file into a DataSet, take one column from the first AppInfo row and fall back to a
''' default on error, while GetDBVersionFromDBAsInt turns a dotted version stored in the database
''' into an integer.
''' </summary>
Public Class LocalDB

    ''' <summary>
    ''' Returns True only when the .mdf and .ldf files both exist in the derived folder, the server
    ''' connection works and the database named in connectToken is reported attached. The
    ''' missing-file and not-attached dialogs depend on showMessages, but the connection-error
    ''' dialog is shown whatever showMessages says.
    ''' </summary>
    Public Shared Function FieldTesterLocalDBIsAttached(ByVal connectToken As Global.belmemex.util.ConnectionToken,
                                                        ByVal basePath As String,
                                                        Optional ByVal showMessages As Boolean = True,
                                                        Optional ByVal developmentMode As Boolean = False) As Boolean
        Dim MCEGold_Data_Path As String = ""

        MCEGold_Data_Path = System.IO.Path.Combine(basePath, "DataSync")

        Dim MCEGold_FT_Folder As String = System.IO.Path.Combine("db", "MCEGold_FT")
        ' Example: basePath C:\App gives C:\App\DataSync\bin\db\<folder> in development mode and
        ' C:\App\DataSync\db\<folder> otherwise, so the extra bin level is the only difference.
        If developmentMode Then
            MCEGold_Data_Path = System.IO.Path.Combine(System.IO.Path.Combine(MCEGold_Data_Path, "bin"), MCEGold_FT_Folder)
        Else
            MCEGold_Data_Path = System.IO.Path.Combine(MCEGold_Data_Path, MCEGold_FT_Folder)
        End If

        Dim MDF As String = System.IO.Path.Combine(MCEGold_Data_Path, "belmemex_db_ft.mdf")
        Dim LDF As String = System.IO.Path.Combine(MCEGold_Data_Path, "belmemex_db_ft.ldf")

        ' VB And evaluates both File.Exists calls. Both files must be present, or the method
        ' reports missing files without touching the server.
        If System.IO.File.Exists(MDF) And System.IO.File.Exists(LDF) Then 'Folder database exists
            'check if database is attached
            'check if localDB instance has been initialized yet
            Dim sql_smo_interface_ft As New Global.belmemex.util.SQLSMO_Interface
            Dim dt_attached_ft As Boolean = True
            Dim initError As String = ""
            ' initialize reports connection problems through initError, and that text is checked
            ' by substring before any query is run.
            sql_smo_interface_ft.initialize(connectToken, False, initError)
            ' The match on "failed" ignores case. Only the login and connect-to-server texts get a
            ' specific message, and any text containing "failed" makes the method return False.
            If initError.ToLower().Contains("failed") Then
                Dim errorMessage As String = ""
                If initError.ToLower().Contains("login failed") Then
                    errorMessage = Global.belmemex.util.MultiLang.TranslateFormat("Failed to connect to local SQL server. INCORRECT LOGIN PASSWORD.{0}Please run the MCEGold Utility and make changes to the Local Server Information.{0}{0}If further assistance is needed please contact BelmeMex Tech Support.", Environment.NewLine)
                ElseIf initError.ToLower().Contains("failed to connect to server") Then
                    errorMessage = Global.belmemex.util.MultiLang.TranslateFormat("Failed to connect to local SQL server.{0}Please ensure that the local server is running.{0}{0}If further assistance is needed please contact BelmeMex Tech Support.", Environment.NewLine)
                End If
                MessageBox.Show(errorMessage, Global.belmemex.util.MultiLang.Translate("Local Connection Error"), MessageBoxButtons.OK)
                Return False
            End If

            ' The attached result comes back through the ByRef flag, which starts as True. The
            ' connection is closed before any dialog is shown.
            sql_smo_interface_ft.IsDBAttached(connectToken.Database, dt_attached_ft)
            sql_smo_interface_ft.closeConnection()

            If dt_attached_ft = False Then
                If showMessages = True Then
                    MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("Local database is not attached.{0}Please run the MCEGold Utility to attach the local database to run a datasync.", Environment.NewLine), Global.belmemex.util.MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
                Return False
            End If
            Return True
        Else 'Folder database doesn't exist
            If showMessages = True Then
                MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("No local database is attached.{0}There are missing database files. Please run the MCEGold Utility to attach the local database.", Environment.NewLine), Global.belmemex.util.MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' Counts the rows in the asset table and returns True for any non-zero count. A result with no
    ''' table or no row counts as zero, so the method returns False.
    ''' </summary>
    Public Shared Function DoesDatabaseHaveAssets(ByVal connectToken As Global.belmemex.util.ConnectionToken) As Boolean
        Dim dscheck As New DataSet
        Dim sql_smo_interface_by As New Global.belmemex.util.SQLSMO_Interface
        Dim sqlAsset = "select count(*) from asset"
        sql_smo_interface_by.initialize(connectToken, False)
        sql_smo_interface_by.runSQLSelect(connectToken.Database, sqlAsset, dscheck)
        sql_smo_interface_by.closeConnection()
        Dim numAssets As Integer = 0
        ' Guards against runSQLSelect leaving the DataSet without tables or rows. The count is
        ' read from the first cell of the first row.
        If dscheck.Tables.Count > 0 Then
            If dscheck.Tables(0).Rows.Count > 0 Then
                numAssets = CInt(dscheck.Tables(0).Rows(0).Item(0))
            End If
        End If
        If numAssets = 0 Then
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Replaces whatever is attached under connectionToken.Database with the file at fullPath. The
    ''' ByRef flags are set only on some paths: detachSuccessful only when a database was attached
    ''' and a detach was tried, and attachSuccessful only after the attach call succeeds, so callers
    ''' should set them first. Exceptions are caught and passed to Debug.DisplayError.
    ''' </summary>
    Public Shared Sub AttachDifferentDatabase(ByVal connectionToken As Global.belmemex.util.ConnectionToken,
                                       ByVal fullPath As String,
                                       ByRef detachSuccessful As Boolean,
                                       ByRef attachSuccessful As Boolean)
        Try
            Dim tabName As String = connectionToken.Database
            Dim sql_smo_interface As New Global.belmemex.util.SQLSMO_Interface
            'Check if DBF is valid before detaching
            Dim allowAttachment As Boolean = True
            Debug.WriteLine("b4 dbfValidVal - ")
            Dim serverversion As String = ""
            Dim mdfversion As String = ""
            ' The file is checked against the server before anything is detached, so a rejected
            ' file leaves the current database in place. A code of 0 skips AllowDBToBeAttached
            ' entirely.
            Dim dbfValidVal = sql_smo_interface.isDBFValidForSQLAttachment(fullPath, mdfversion, serverversion)
            Debug.WriteLine("dbfValidVal - " & dbfValidVal)
            If dbfValidVal <> 0 Then
                allowAttachment = AllowDBToBeAttached(dbfValidVal, mdfversion, serverversion)
            End If
            Debug.WriteLine("allowAttachment - " & allowAttachment)
            If allowAttachment Then
                Debug.WriteLine("b4 initialize")
                Dim initError As String = ""
                ' Here initialize is passed True, where the other methods pass False. initError is
                ' only written to the debug output and is not acted on.
                sql_smo_interface.initialize(connectionToken, True, initError)
                Debug.WriteLine("after initialize - " & initError)
                Dim _status As Boolean
                Dim detachStatus As Boolean
                ' A False return ends the method with both flags untouched. Otherwise _status
                ' tells whether a database is currently attached under that name.
                detachStatus = sql_smo_interface.IsDBAttached(tabName, _status)
                Debug.WriteLine("Response - " & detachStatus)
                If detachStatus = False Then
                    sql_smo_interface.closeConnection()
                    Exit Sub
                End If
                Debug.WriteLine("Response - " & _status)
                ' Detaching happens only when something is attached. A failed detach exits before
                ' any attach is tried.
                If _status Then
                    'detach database
                    detachStatus = sql_smo_interface.detachDB(tabName, True)
                    detachSuccessful = detachStatus
                    Debug.WriteLine("detachSuccessful - " & detachSuccessful)
                    If detachStatus = False Then
                        sql_smo_interface.closeConnection()
                        Exit Sub
                    End If
                End If
                Dim file_path As String = fullPath
                ' The log file is taken to sit beside the data file with the same base name, so
                ' D:\data\site.mdf gives D:\data\site.ldf. A path with no dot makes LastIndexOf
                ' return -1 and Substring throw, and the Catch handles that.
                Dim log_path As String = fullPath.Substring(0, fullPath.LastIndexOf(".")) & ".ldf"
                Dim attachStatus As Boolean
                ' When no log file is present beside the data file, the attachDB overload without
                ' a log path is used.
                If IO.File.Exists(log_path) Then
                    attachStatus = sql_smo_interface.attachDB(tabName, file_path, log_path)
                Else
                    attachStatus = sql_smo_interface.attachDB(tabName, file_path, False, New Exception())
                End If
                If attachStatus = False Then
                    sql_smo_interface.closeConnection()
                    Exit Sub
                End If
                ' attachSuccessful comes from this fresh attached check rather than from
                ' attachStatus. The compatibility update runs before closeConnection because it
                ' uses the same interface object.
                sql_smo_interface.IsDBAttached(tabName, _status)
                checkAndUpdateDBCompatibilityLevel(sql_smo_interface, tabName)
                sql_smo_interface.closeConnection()
                ' DoEvents lets pending window messages run before control returns to the caller.
                Windows.Forms.Application.DoEvents()
                attachSuccessful = _status
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub
    ''' <summary>
    ''' Raises the compatibility level to 90 when the current level is positive but lower. Example:
    ''' a level of 80 is set to 90 and read back, and the method returns True only if the new value
    ''' is at least 90. A level of 0 or less, one already at 90 or above, or any exception returns
    ''' False and changes nothing.
    ''' </summary>
    Private Shared Function checkAndUpdateDBCompatibilityLevel(ByRef localSRV As Global.belmemex.util.SQLSMO_Interface, ByVal databaseName As String) As Boolean
        Dim return_bool As Boolean = False

        Dim currentDatabaseCompatibilityLevel As Integer
        Dim acceptableDatabaseCompatibilityLevel As Integer = 90 'Change this value if we want to set a new database compatibility level

        Try
            currentDatabaseCompatibilityLevel = localSRV.getDBCompatibilityLevel(databaseName)
            If currentDatabaseCompatibilityLevel > 0 And currentDatabaseCompatibilityLevel < acceptableDatabaseCompatibilityLevel Then
                localSRV.setDBCompatibilityLevel(databaseName, acceptableDatabaseCompatibilityLevel)
                currentDatabaseCompatibilityLevel = localSRV.getDBCompatibilityLevel(databaseName)
                If currentDatabaseCompatibilityLevel >= acceptableDatabaseCompatibilityLevel Then
                    'the compatibility level was updated.
                    return_bool = True
                End If
            Else
                'No problem, database is acceptable.
            End If
        Catch ex As Exception
            return_bool = False
        End Try

        Return return_bool
    End Function

    ''' <summary>
    ''' Turns the status code from isDBFValidForSQLAttachment into an allow or deny answer. -1 asks
    ''' the user, and only a Yes answer allows the attach. -3, -2 and 1 show a message and deny it.
    ''' 0 and any code not listed keep the default of True.
    ''' </summary>
    Private Shared Function AllowDBToBeAttached(ByVal dbf_status_code As Integer,
                                    ByVal mdf_server_name As String, ByVal server_version_name As String) As Boolean
        Dim allow_an_mdf_to_be_attached As Boolean = True
        Try
            Select Case dbf_status_code
                Case Is = -3
                    System.Windows.Forms.MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("An error occurred while trying to gather the database information.{0}Database cannot be attached.", Environment.NewLine), Global.belmemex.util.MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    allow_an_mdf_to_be_attached = False
                Case Is = -2
                    MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("Could not detect an instance of 'MCEGold_EE'.{0}Database cannot be attached.", Environment.NewLine), Global.belmemex.util.MultiLang.Translate("Missing SQL Instance"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    allow_an_mdf_to_be_attached = False
                Case Is = -1
                    ' In this format string {0} is the line break, {1} the file's server version
                    ' and {2} the current server version.
                    If System.Windows.Forms.MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("The database file you have selected is from an older server version ({1}) than your existing server ({2}).{0}Attaching it will prevent the older SQL server from opening it.{0}Do you still want to continue?", Environment.NewLine, mdf_server_name, server_version_name), Global.belmemex.util.MultiLang.Translate("Older Database Files"), MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = DialogResult.Yes Then
                        allow_an_mdf_to_be_attached = True
                    Else
                        allow_an_mdf_to_be_attached = False
                    End If
                Case Is = 0
                    allow_an_mdf_to_be_attached = True
                Case Is = 1
                    ' This message has no line break, so the file version and the server version
                    ' use placeholders {0} and {1}.
                    System.Windows.Forms.MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("The database you have selected is a newer version ({0}) than your server ({1}) and cannot be attached.", mdf_server_name, server_version_name), Global.belmemex.util.MultiLang.Translate("Newer Database Files"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    allow_an_mdf_to_be_attached = False
            End Select
        Catch ex As Exception
            Debug.DisplayError(ex, "check DB/SQL allowance")
            System.Windows.Forms.MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("An error occurred while trying to gather the database information.{0}Database cannot be attached.", Environment.NewLine), Global.belmemex.util.MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            allow_an_mdf_to_be_attached = False
        End Try
        Return allow_an_mdf_to_be_attached
    End Function

    ''' <summary>
    ''' Returns db_version from the first AppInfo row of the ISN file. It returns dbVersion
    ''' unchanged in development mode, when the file is missing, when getEncodedXMLFile returns
    ''' False, when the column is absent or when reading throws.
    ''' </summary>
    Public Shared Function GetDBVersionFromISNFile(ByVal dbVersion As String, ByVal isnFilePath As String, ByVal developmentMode As Boolean) As String
        Dim ds_mcegold_info As New DataSet
        Dim msISN As New IO.MemoryStream
        Dim version_number = dbVersion
        Try
            If Not developmentMode Then
                If IO.File.Exists(isnFilePath) Then
                    ' getEncodedXMLFile must return True before msISN is read as XML. Otherwise
                    ' the default value is returned.
                    If Global.belmemex.util.General.getEncodedXMLFile(isnFilePath, msISN) = True Then
                        ' msISN is binary - you use it as a stream or write the bytes out to file or whatever
                        ds_mcegold_info.ReadXml(msISN)
                        ' Tables("AppInfo") returns Nothing when that table is absent. The Columns
                        ' call then throws, and the Catch restores the default.
                        If ds_mcegold_info.Tables("AppInfo").Columns.Contains("db_version") Then
                            version_number = CStr(ds_mcegold_info.Tables("AppInfo").Rows(0).Item("db_version"))
                        End If
                        msISN.Close()
                        msISN.Dispose()
                    End If
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            version_number = dbVersion
        End Try

        Return version_number
    End Function

    ''' <summary>
    ''' Uses the same read path as GetDBVersionFromISNFile, with no development switch, for the
    ''' minimum_supported_mcegold_version column. An empty string means the file, the column or the
    ''' read was unavailable.
    ''' </summary>
    Public Shared Function getMinimumSupportedMCEGoldVersionFromISNFile(ByVal isnFilePath As String) As String
        Dim ds_mcegold_info As New DataSet
        Dim msISN As New IO.MemoryStream
        Dim version_number = ""
        Try
            If IO.File.Exists(isnFilePath) Then
                If Global.belmemex.util.General.getEncodedXMLFile(isnFilePath, msISN) = True Then
                    ' msISN is binary - you use it as a stream or write the bytes out to file or whatever
                    ds_mcegold_info.ReadXml(msISN)
                    If ds_mcegold_info.Tables("AppInfo").Columns.Contains("minimum_supported_mcegold_version") Then
                        version_number = CStr(ds_mcegold_info.Tables("AppInfo").Rows(0).Item("minimum_supported_mcegold_version"))
                    End If
                    msISN.Close()
                    msISN.Dispose()
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            version_number = ""
        End Try
        Return version_number
    End Function

    ''' <summary>
    ''' Reads required_server_version the same way and returns an empty string whenever the value
    ''' cannot be obtained.
    ''' </summary>
    Public Shared Function getRequiredServerVersionFromISNFile(ByVal isn_file_path As String) As String
        Dim ds_info As New DataSet
        Dim msISN As New IO.MemoryStream
        Dim version_number_rqd = ""
        Try
            If IO.File.Exists(isn_file_path) Then
                If Global.belmemex.util.General.getEncodedXMLFile(isn_file_path, msISN) = True Then
                    ' msISN is binary - you use it as a stream or write the bytes out to file or whatever
                    ds_info.ReadXml(msISN)
                    If ds_info.Tables("AppInfo").Columns.Contains("required_server_version") Then
                        version_number_rqd = CStr(ds_info.Tables("AppInfo").Rows(0).Item("required_server_version"))
                    End If

                    msISN.Close()
                    msISN.Dispose()
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            version_number_rqd = ""
        End Try
        Return version_number_rqd
    End Function

    ''' <summary>
    ''' PDOObj is late-bound, so getTableDataList is resolved at run time and must exist on the
    ''' object passed in. Returns -1 when no data set or no version row comes back.
    ''' </summary>
    Public Shared Function GetDBVersionFromDBAsInt(ByRef PDOObj As Object) As Integer
        Dim dbv As String = ""
        Dim bVersionChanged As Boolean = False

        Dim dsDB As New DataSet
        ' The call is late-bound. A Nothing result skips straight to the -1 string below.
        dsDB = CType(PDOObj.getTableDataList("db_info"), DataSet)

        If dsDB IsNot Nothing Then
            'delete db_version rows with a -1 version id
            Dim drDB() As DataRow = dsDB.Tables("db_info").Select("version_id='-1' or version_id='0'")
            For Each dr_db As DataRow In drDB
                dsDB.Tables("db_info").Rows.Remove(dr_db)
                dsDB.AcceptChanges()
            Next
            If dsDB.Tables("db_info").Rows.Count = 0 Then Return -1
            ' db_version is used only when the column exists and row 0 holds a non-null, non-empty
            ' value. Otherwise version_id is used as it stands.
            If dsDB.Tables("db_info").Columns.Contains("db_version") Then
                If dsDB.Tables(0).Rows(0).Item("db_version") Is System.DBNull.Value = False Then
                    If dsDB.Tables(0).Rows(0).Item("db_version").ToString <> "" Then
                        bVersionChanged = True
                    End If
                End If
            End If
            If bVersionChanged Then
                'dbv will be in x.x.x.x database version scheme
                Dim tmp() As String = dsDB.Tables(0).Rows(0).Item("db_version").ToString.Split("."c)
                ' The parts are joined in order with no separator, so every digit is kept and
                ' 5.10.2 becomes 5102.
                For i As Integer = 0 To tmp.Length - 1
                    dbv += tmp(i)
                Next
            Else
                'dbv will be in x.x database version scheme
                dbv = dsDB.Tables(0).Rows(0).Item("version_id").ToString
            End If
        Else
            ' CStr(-1) gives the string "-1", so a Nothing data set also converts to -1 at the
            ' end.
            dbv = CStr(-1)
        End If
        'At this point, we have a DBversion as a string that probably had points in it like 5.20 or 5.3.4
        'The "." has been removed such that 5.20 as a string has become 520 and 5.3.4 has become 534
        'Now the string is changed into an integer and returned.
        Return CInt(dbv)
    End Function


    ''' <summary>
    ''' Returns minimum_supported_db_version from the ISN file with its dots removed, so 5.3.4
    ''' becomes 534. It returns an empty string when the file, the column or the read is
    ''' unavailable.
    ''' </summary>
    Public Shared Function GetUnsupportedDBUpdates(ByVal activeselection As Global.belmemex.util.selection.ActiveSelection,
                                                   ByVal isnFilePath As String,
                                                   Optional getDBVersionAsInt As Boolean = False) As String
        Dim ds_mcegold_info As New DataSet
        Dim msISN As New IO.MemoryStream
        Dim version_number = ""
        Try
            If IO.File.Exists(isnFilePath) Then
                If Global.belmemex.util.General.getEncodedXMLFile(isnFilePath, msISN) = True Then
                    'Here we are looking for minimum_supported_db_version in the isn file
                    ds_mcegold_info.ReadXml(msISN)
                    If ds_mcegold_info.Tables("AppInfo").Columns.Contains("minimum_supported_db_version") Then
                        version_number = CStr(ds_mcegold_info.Tables("AppInfo").Rows(0).Item("minimum_supported_db_version"))
                        ' Joining the split parts gives the same dot-free form that
                        ' GetDBVersionFromDBAsInt builds, but here the result stays a string.
                        Dim tmp() As String = version_number.Split("."c)
                        version_number = ""
                        For i As Integer = 0 To tmp.Length - 1
                            version_number += tmp(i)
                        Next
                    End If
                    msISN.Close()
                    msISN.Dispose()
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            version_number = ""
        End Try
        Return version_number
    End Function
End Class
