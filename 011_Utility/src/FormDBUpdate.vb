' Runs a database upgrade from a form: formInitialize stores the connection token, the target
' version and the UI path, and the update button then calls runUpdateSequence on the UI thread.
' That sequence tests the connection and checks the login's rights, using one query for SQL 2000
' and another for later servers. It then reads db_info through SQLSMO_Interface to set
' _currentDBVersion, compares that with _activeDBVersion, and passes the structure, user-rights,
' integration and reference steps to clsDBUpdate. testVersions then judges the result. _dsDBInfo,
' _currentDBVersion and the _runningProcess and _stopProcess flags are shared across these steps.
' Application.DoEvents keeps the cancel and close buttons responsive while the long synchronous
' run is in progress.
Imports belmemex.util
Imports System.Data.SqlClient

Public Class FormDBUpdate
    ''' <summary>
    ''' updateDetailStatusLabel uses this to queue itself onto the thread that owns the label.
    ''' </summary>
    Delegate Sub updateDetailStatusLabelCallback(ByVal newString As String)
    ''' <summary>
    ''' True from the start of runUpdateSequence until its shared reset. closeBtn_Click and
    ''' cancelBtn_Click read it to decide whether to block, stop or close.
    ''' </summary>
    Private _runningProcess As Boolean = False
    Private _connectToken As ConnectionToken
    Private _uiFullPath As String = ""
    ''' <summary>
    ''' Three dot-separated parts, read from db_info by getCurrentDBVersion. It must be set before
    ''' compareDBVersions or testVersions runs, because an empty string splits into one part and
    ''' indexing a second part throws.
    ''' </summary>
    Private _currentDBVersion As String = ""
    ''' <summary>
    ''' The target version given to formInitialize, expected as three dot-separated parts such as
    ''' "1012.3.4".
    ''' </summary>
    Private _activeDBVersion As String
    ''' <summary>
    ''' The db_info contents as read by getDBInfo. It is Nothing when that read failed.
    ''' </summary>
    Private _dsDBInfo As DataSet
    Private _objDBUpdate As clsDBUpdate
    ''' <summary>
    ''' Set by cancelBtn_Click. runUpdateSequence polls it only between steps, so a step already
    ''' under way runs to its end before the stop takes effect.
    ''' </summary>
    Public _stopProcess As Boolean = False

    ''' <summary>
    ''' Must run before the form is used, because every later method reads _connectToken and
    ''' _activeDBVersion. The cancel button is hidden at the update button's position, so during a
    ''' run the two appear to swap in place.
    ''' </summary>
    Public Sub formInitialize(ByVal local_connection_token As ConnectionToken,
                              ByVal intended_db_version As String, ByVal ui_full_path As String)
        _connectToken = local_connection_token
        _activeDBVersion = intended_db_version
        _uiFullPath = ui_full_path
        cancelBtn.Visible = False
        cancelBtn.Location = updateDBBtn.Location
        ' Appends " - " and the target version to whatever caption the designer set.
        Me.Text = Me.Text & " - " & intended_db_version

        CenterToParent()
    End Sub

    Private Sub closeBtn_Click(ByVal sender As System.Object,
                               ByVal e As System.EventArgs) Handles closeBtn.Click
        ' Closing is refused while a run is active, so the user has to go through cancelBtn
        ' instead.
        If _runningProcess Then
            MessageBox.Show(MultiLang.TranslateFormat("An update is currently running.{0}Please cancel the update before closing the form",
                                                        Environment.NewLine), MultiLang.Translate("Update Running"))
            Exit Sub
        End If
        Me.Close()
    End Sub

    Private Sub updateDBBtn_Click(ByVal sender As System.Object,
                                  ByVal e As System.EventArgs) Handles updateDBBtn.Click

        Dim result As DialogResult

        result = MessageBox.Show(MultiLang.TranslateFormat("NOTE: Prior to running the update, please {0}make a backup of the database.{0}Do you wish to continue with the update?",
                                                           Environment.NewLine), MultiLang.Translate("Update Database?"), MessageBoxButtons.YesNo,
                                                           MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        ' The default button is No (Button2), so pressing Enter does not start an update.
        ' cancelBtn stays visible only for the synchronous call below, and clicks on it get
        ' through because of the DoEvents calls inside the sequence.
        If result = Windows.Forms.DialogResult.Yes Then
            'run updateDB method
            cancelBtn.Visible = True
            runUpdateSequence()
            cancelBtn.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' All three buttons share these two handlers to show a hand cursor while hovered.
    ''' </summary>
    Private Sub pbBack_MouseEnter(sender As Object, e As EventArgs) Handles cancelBtn.MouseEnter, closeBtn.MouseEnter, updateDBBtn.MouseEnter
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub pbBack_MouseLeave(sender As Object, e As EventArgs) Handles cancelBtn.MouseLeave, closeBtn.MouseLeave, updateDBBtn.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' When called off the UI thread, BeginInvoke queues this same method on the label's thread and
    ''' returns before the text changes. The queued call then takes the direct branch.
    ''' </summary>
    Public Sub updateDetailStatusLabel(ByVal value As String)
        If detailStatusLabel.InvokeRequired Then
            Dim b As New updateDetailStatusLabelCallback(AddressOf updateDetailStatusLabel)
            detailStatusLabel.BeginInvoke(b, New Object() {value})
        Else
            detailStatusLabel.Text = value
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs the whole upgrade in steps. Each early stop jumps to the label, which skips the
    ''' remaining steps and falls into the form reset. The update counts as successful only when
    ''' testVersions finds all three version parts matching, and in that case the form closes
    ''' itself.
    ''' </summary>
    Private Sub runUpdateSequence()
        Dim result As Boolean
        Dim dbInfoTableChange As Boolean
        Dim referencesChanged As Boolean
        Dim updateSuccessful As Boolean = False

        'set up the environment for the update process
        updateDBBtn.Visible = False
        closeBtn.Enabled = False
        detailStatusLabel.Text = "..."
        detailStatusLabel.Visible = True
        ' The flags are reset here so that a cancel from an earlier run does not stop this one at
        ' once.
        _stopProcess = False
        _runningProcess = True

        statusLabel.Text = MultiLang.Translate("Status: Testing server")
        Application.DoEvents()
        'check that the server is up and able to be connected to.
        If testServerConnection() Then
            'check to see if the needed user rights are available to the 
            '  userID selected (db_owner) via the this routine
            If getSQLVersion() = "2000" Then
                result = testSQL2000ConnectionRights()
            Else
                result = testConnectionRights()
            End If
            ' A failed rights check is not fatal: the user can choose to go on anyway.
            If result = False Then
                Dim result2 As DialogResult
                result2 = MessageBox.Show(MultiLang.TranslateFormat("This account may not have the necessary rights needed to update this database.{0}Updates may not be able to be completed successfully.{0}Do you wish to continue with the update?",
                                                                    Environment.NewLine), MultiLang.Translate("Insufficient Rights"), MessageBoxButtons.YesNo)

                If result2 = Windows.Forms.DialogResult.No Then
                    statusLabel.Text = MultiLang.Translate("Status: Update cancelled")
                    Application.DoEvents()
                    GoTo 222
                End If

            End If
            Try
                'check if dbinfo table is in DB. If yes, get appropriate info from it
                If getCurrentDBVersion() = False Then
                    statusLabel.Text = MultiLang.Translate("The selected database's version is not supported by this update.")
                    Application.DoEvents()
                    MessageBox.Show(MultiLang.TranslateFormat("The selected database's version is not supported by this update.{0}Please contact BelmeMex tech support",
                                                              Environment.NewLine), "Database Update Error")
                    GoTo 222
                End If

                If _dsDBInfo Is Nothing Then
                    statusLabel.Text = MultiLang.TranslateFormat("Status: Could not retrieve information from the server.{0}" &
                                                                 "Please ensure this userID has sufficient rights.",
                                                                 Environment.NewLine)
                    Application.DoEvents()
                    Exit Sub

                End If
                ' Only a result of 1 (current older than target) lets the update go ahead; 0 and
                ' -1 both stop with a message.
                Dim dbVerCompare As Integer = compareDBVersions()
                If dbVerCompare = 0 Then

                    MessageBox.Show(MultiLang.Translate("Database is up to date. No update is necessary."), MultiLang.Translate("Status"),
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    statusLabel.Text = MultiLang.Translate("Status: Database is up to date. No update is necessary.")
                    Application.DoEvents()
                    GoTo 222
                ElseIf dbVerCompare = -1 Then

                    MessageBox.Show(MultiLang.Translate("Database is newer than this update version allows. Please contact Tech Support."), MultiLang.Translate("Status"),
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    statusLabel.Text = MultiLang.Translate("Status: Database newer than this version.")
                    GoTo 222
                End If

                'now do the update(s)
                Dim backupOption As Integer = True
                Dim referencesChecked As Boolean = False
                If backupDBCB.Checked = False Then
                    backupOption = False
                Else
                    backupOption = 2 'bothDB
                End If
                ' clsDBUpdate receives this form, the backup choice, the UI path and the same
                ' connection token used for the checks above.
                _objDBUpdate = New clsDBUpdate(Me, backupOption, _uiFullPath, _connectToken)
                statusLabel.Text = MultiLang.Translate("Status: Checking Scripts")
                Application.DoEvents()
                ' Stops before any change is made when the scripts for the target version are not
                ' found.
                If _objDBUpdate.doesUpdateVersionExistInScripts(_activeDBVersion) = False Then
                    statusLabel.Text = MultiLang.Translate("Status: Missing scripts necessary for this update")
                    Application.DoEvents()
                    GoTo 222
                End If
                statusLabel.Text = MultiLang.Translate("Status: Updating tables")
                Application.DoEvents()
                ' A result of -1 skips the whole post-structure block, but testVersions still runs
                ' afterwards. dbInfoTableChange is read after the call, and referencesChecked is
                ' passed on to checkReferencesUpdateRoutine.
                If _objDBUpdate.checkDBStructure(_dsDBInfo, AppMode.DBInfoOpen, _activeDBVersion, dbInfoTableChange, referencesChecked, statusLabel,
                                                 currentStructureLabel, currentUpdateLabel, currentInsertLabel) <> -1 Then
                    If _stopProcess Then
                        GoTo 222
                    End If
                    If dbInfoTableChange Then 'dbInfoTableChange means the structure of a table changed (db currently less than update structure)
                        ' Takes db_version from the first row of the dataset that checkDBStructure
                        ' received and saves it back to db_info. When no table changed,
                        ' _currentDBVersion keeps the value read by getCurrentDBVersion.
                        _currentDBVersion = _dsDBInfo.Tables(0).Rows(0).Item("db_version")
                        'setDBInfoDBVersion saves the dbVersion to the db_info table
                        _objDBUpdate.setDBInfoDBVersion(_currentDBVersion)

                        statusLabel.Text = MultiLang.Translate("Status: Table update successful")
                        Application.DoEvents()
                    Else
                        statusLabel.Text = MultiLang.Translate("Status: No changes needed for tables")
                        Application.DoEvents()
                    End If
                    'check integrity rights defs
                    statusLabel.Text = MultiLang.Translate("Status: Testing User Rights")
                    Application.DoEvents()
                    _objDBUpdate.checkUserRightsDef(_dsDBInfo, False)

                    'add in the integration info
                    _objDBUpdate.appendDBInfoIntegrationInfo()

                    statusLabel.Text = MultiLang.Translate("Status: Testing references")
                    Application.DoEvents()
                    ' Gets both the current and the target version. When it reports a change,
                    ' _currentDBVersion as it stands after the call is saved to db_info and copied
                    ' into the first dataset row, keeping the two in step.
                    referencesChanged = _objDBUpdate.checkReferencesUpdateRoutine(_currentDBVersion, _activeDBVersion, referencesChecked, statusLabel, detailStatusLabel, False, False, currentUpdateLabel, currentInsertLabel)
                    If _stopProcess Then
                        GoTo 222
                    End If
                    If referencesChanged Then
                        _objDBUpdate.setDBInfoDBVersion(_currentDBVersion)
                        _dsDBInfo.Tables(0).Rows(0).Item("db_version") = _currentDBVersion
                        statusLabel.Text = MultiLang.Translate("Status: References updated")
                        Application.DoEvents()
                    Else
                        statusLabel.Text = MultiLang.Translate("Status: No references update needed")
                        Application.DoEvents()
                    End If
                    If _stopProcess Then
                        GoTo 222
                    End If
                End If
                ' testVersions writes the final status text, and its True result is what makes the
                ' form close at the end.
                If testVersions() Then
                    updateSuccessful = True
                End If
                ' Depends on the status text that testVersions writes when only the update or
                ' insert part still differs.
                If statusLabel.Text.ToLower.Contains("run the database update again") Then
                    updateDBBtn.Visible = True
                End If

            Catch ex As Exception
                ' Any exception from the steps above is reported with its message, and control
                ' then falls through to the form reset.
                statusLabel.Text = MultiLang.Translate("An error occurred while updating the database")
                Application.DoEvents()
                MessageBox.Show(MultiLang.TranslateFormat("An error occurred during the database update - {0}{1}{0}{0}" &
                                                            "Please ensure that : {0} - the server is connected{0} - your user account has the rights to update/alter the database",
                                Environment.NewLine, ex.Message), MultiLang.Translate("Database Update Error"))
            End Try
222:
        Else
            ' Reached only when the connection test failed.
            statusLabel.Text = MultiLang.Translate("Status: Could not connect to server")
            updateDBBtn.Enabled = True
            Application.DoEvents()
        End If

        ' Shared reset, reached from label 222 and from a failed connection test. The Exit Sub
        ' above (no db_info) skips it.
        _runningProcess = False

        'put the form back into initial state
        updateDBBtn.Visible = True
        detailStatusLabel.Visible = False
        closeBtn.Enabled = True
        ' A stop request replaces whatever status the last step wrote.
        If _stopProcess Then
            statusLabel.Text = MultiLang.Translate("Status: Database Update Stopped")
        End If
        ' Closing happens only after the reset, so the flags are already cleared.
        If updateSuccessful Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Compares each of the first three parts of the target and current versions as text, not as
    ''' numbers, and builds one status line per part that differs. Example: target "1012.3.4" and
    ''' current "1012.2.4" flag only the update part, so the user is told to run the update again. A
    ''' differing first part instead asks the user to reattach the backup. getCurrentDBVersion pads
    ''' db_version so that it has at least three parts.
    ''' </summary>
    Public Function testVersions() As Boolean
        Dim activeVerAry As String() = _activeDBVersion.Split(".")
        Dim currentVerAry As String() = _currentDBVersion.Split(".")
        Dim statMsg As String = ""
        Dim updateDbContinue As Boolean = False
        Dim updateSuccessful As Boolean = False
        ' Only a difference in the first part sets updateDbContinue, which picks the
        ' backup-reattach advice over rerunning.
        If activeVerAry(0) <> currentVerAry(0) Then
            updateDbContinue = True
            statMsg = statMsg & "- The DB Version is not up to date" & Environment.NewLine
        End If
        If activeVerAry(1) <> currentVerAry(1) Then
            statMsg = statMsg & "- The DB Update is not up to date" & Environment.NewLine
        End If
        If activeVerAry(2) <> currentVerAry(2) Then
            statMsg = statMsg & "- The DB Insert is not up to date" & Environment.NewLine
        End If
        If statMsg = "" Then
            statusLabel.Text = MultiLang.Translate("Status : Database update complete")
            Application.DoEvents()
            updateSuccessful = True
        Else
            statusLabel.Text = MultiLang.TranslateFormat("Status : Database update was not successful:{0}{1}",
                                                         Environment.NewLine, statMsg)
            If updateDbContinue Then
                statusLabel.Text = statusLabel.Text & Environment.NewLine() & MultiLang.Translate("Please reattach the backup database and run the process again.")
            Else
                statusLabel.Text = statusLabel.Text & Environment.NewLine() & MultiLang.Translate("Please run the database update again.")
            End If
            Application.DoEvents()
        End If
        Return updateSuccessful
    End Function

    ''' <summary>
    ''' Returns 0 when all three parts match, 1 when the target is greater, otherwise -1. Parts
    ''' compare as numbers, and the first differing part decides: target "1010.5.0" against
    ''' current "1011.1.0" gives -1.
    ''' </summary>
    Public Function compareDBVersions() As Integer
        Dim activeVerAry As String() = _activeDBVersion.Split(".")
        Dim currentVerAry As String() = _currentDBVersion.Split(".")
        Dim result As Integer = 0
        ' 1: current db is older than target db version, -1: newer, 0: identical
        For i As Integer = 0 To 2
            ' Val reads the leading number, so "-1" gives -1 and "" gives 0. Example: target
            ' "1012.0.0" against padded current "1012.-1.-1" gives 0, then Sign(0 - (-1)) = 1, so
            ' the update proceeds.
            result = Math.Sign(Val(activeVerAry(i)) - Val(currentVerAry(i)))
            If result <> 0 Then Exit For
        Next
        Return result
    End Function
    ''' <summary>
    ''' Opens an SQLSMO_Interface session and reads db_info. It checks version_id, makes sure
    ''' db_version exists as a varchar(12) column, reads the table again without decoding, pads
    ''' db_version to at least three parts and stores it in _currentDBVersion. It returns False when
    ''' the table cannot be read or version_id is below 1002. Every other failure shows the
    ''' accumulated log text in a message box and is rethrown to runUpdateSequence.
    ''' </summary>
    Public Function getCurrentDBVersion(Optional ByVal log_error As Boolean = False) As Boolean

        Dim versionFound As Boolean = False
        Dim updateNeeded As Boolean
        Dim logStr As String = ""
        Dim dbName As String = ""
        Dim sqlSmo As SQLSMO_Interface = Nothing

        Try
            _dsDBInfo = New DataSet()
            logStr = logStr & "b4 SQLSMO_Interface" & Environment.NewLine
            sqlSmo = New SQLSMO_Interface

            updateNeeded = False
            logStr = logStr & "b4 initialize" & Environment.NewLine
            ' logStr is passed to initialize and collects progress notes, which are shown only if
            ' an exception occurs.
            sqlSmo.initialize(_connectToken, True, logStr)
            logStr = logStr & "_connectionToken = " & _connectToken.Database & Environment.NewLine

            _dsDBInfo = getDBInfo(sqlSmo)
            If _dsDBInfo Is Nothing Then
                logStr = logStr & "dsdbInfo = nothing" & Environment.NewLine
                Return False
            End If
            Dim dsR As DataRow()
            'This deletes any problematic rows in the db_info table
            dsR = _dsDBInfo.Tables("db_info").Select("version_id='-1' or version_id='0'")
            For Each checkRow As DataRow In dsR
                _dsDBInfo.Tables("db_info").Rows.Remove(checkRow)
                _dsDBInfo.AcceptChanges()
            Next
            ' If every row was removed, Rows(0) throws, and the Catch shows the log and rethrows.
            logStr = logStr & "version_id = " & _dsDBInfo.Tables("db_info").Rows(0).Item("version_id") & Environment.NewLine
            ' Databases with a version_id below 1002 are reported to the caller as unsupported.
            If CInt(_dsDBInfo.Tables("db_info").Rows(0).Item("version_id")) < 1002 Then
                Return False
            End If
            dbName = _connectToken.Database
            If Not _dsDBInfo.Tables("db_info").Columns.Contains("db_version") Then
                'for systems between 1005-1007 which should not have appended db_version but did not check
                'the db_info column sometimes 'db_version') was entered without appropriate length
                logStr = logStr & "does not contain db_version" & Environment.NewLine
                logStr = logStr & "dbName = " & dbName & Environment.NewLine
                ' The column is missing, so modify_db is called with 0 to create db_version as
                ' varchar of length 12.
                sqlSmo.modify_db(dbName, 0,
                                 "db_info", "db_version", "varchar", 12, True, logStr)
                updateNeeded = True
            Else
                logStr = logStr & "contains db_version" & Environment.NewLine
                ' A type name such as "System.Int32" contains "int", so an integer-typed
                ' db_version is changed to varchar(12) with mode 1.
                If _dsDBInfo.Tables(0).Columns("db_version").DataType.FullName.ToLower.Contains("int") Then
                    logStr = logStr & "db_version type = int" & Environment.NewLine
                    'incorrectly set up the the db_info table
                    sqlSmo.modify_db(dbName, 1,
                                     "db_info", "db_version", "varchar", 12, True, logStr)
                    updateNeeded = True
                End If
            End If
            ' This second read replaces the dataset, so rows with a version_id of -1 or 0 are
            ' dropped again below. data_value is left as stored, not decoded.
            _dsDBInfo = getDBInfo(sqlSmo, False)
            sqlSmo.closeConnection()
            ' Clearing the reference stops the Finally block from closing the connection a second
            ' time on the normal path.
            sqlSmo = Nothing

            If Not _dsDBInfo Is Nothing Then
                For Each checkRow As DataRow In _dsDBInfo.Tables("db_info").Select("version_id='-1' or version_id='0'")
                    _dsDBInfo.Tables("db_info").Rows.Remove(checkRow)
                Next
                logStr = logStr & "NEW dsdbInfo = " & _dsDBInfo.GetXml() & Environment.NewLine
                'added the following 'if' and 'else' statements to ensure that the version number contains three 
                '  parts (each separated by '.'). Not sure why these are omitted/different on some databases
                If _dsDBInfo.Tables(0).Rows(0).Item("db_version") Is DBNull.Value Then
                    _dsDBInfo.Tables(0).Rows(0).Item("db_version") = _dsDBInfo.Tables(0).Rows(0).Item("version_id") & ".-1.-1"

                ElseIf _dsDBInfo.Tables(0).Rows(0).Item("db_version").ToString = "" Then
                    _dsDBInfo.Tables(0).Rows(0).Item("db_version") = _dsDBInfo.Tables(0).Rows(0).Item("version_id") & ".-1.-1"

                ElseIf _dsDBInfo.Tables(0).Rows(0).Item("db_version").ToString.Split(".").Length <> 3 Then
                    Try
                        ' If this assignment fails, the error is logged and the unpadded value is
                        ' kept.
                        _dsDBInfo.Tables(0).Rows(0).Item("db_version") = _dsDBInfo.Tables(0).Rows(0).Item("db_version") & ".-1.-1"
                    Catch ex1 As Exception
                        logStr = logStr & "ex1 = " & ex1.Message & Environment.NewLine
                    End Try
                End If
                ' Converts the Object value to String implicitly, which Option Strict Off allows.
                _currentDBVersion = _dsDBInfo.Tables(0).Rows(0).Item("db_version")
                logStr = logStr & "_currentDBVersion = " & _currentDBVersion & Environment.NewLine
                versionFound = True
            Else
                logStr = logStr & "Could not retrieve dbInfo table" & Environment.NewLine
                Throw New Exception("Could not retrieve database table" & Environment.NewLine & "Account may not have sufficient rights to alter database.")
            End If
            Return versionFound
        Catch ex2 As Exception
            logStr = logStr & "ex2 = " & ex2.Message & Environment.NewLine
            MessageBox.Show("log EX = " & logStr)
            Throw ex2
        Finally
            ' Closes the session only when an exception left it open.
            If Not sqlSmo Is Nothing Then
                sqlSmo.closeConnection()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Runs "select * from db_info" through SMOScriptExecute and names the first result table
    ''' "db_info" so callers can look it up by name. By default it decodes data_value. Any exception
    ''' returns Nothing instead of a partial dataset.
    ''' </summary>
    Public Function getDBInfo(ByRef server_smo As SQLSMO_Interface,
                              Optional ByVal convert_data_val As Boolean = True) As DataSet

        Dim dbInfoDs As New DataSet
        'if anything happens that would be indicative of an error, 
        '    return nothing since the db_info table should always be conatined in the db to be altered
        Try
            server_smo.SMOScriptExecute(_connectToken.Database, "select * from db_info", Nothing, True, dbInfoDs)

            dbInfoDs.Tables(0).TableName = "db_info"
            ' Both operands of And are always evaluated. Decoding happens only when the column
            ' exists and convert_data_val is True.
            If dbInfoDs.Tables(0).Columns.Contains("data_value") And convert_data_val Then
                decryptDataColumn(dbInfoDs, "data_value")
            End If
        Catch ex As Exception
            dbInfoDs = Nothing
        End Try
        Return dbInfoDs
    End Function
    'Decrypts the column containing an #XML based string, e.g., db_info 'data_value' column
    '  appends the data_value_temp column to table
    ' Places the decrypted XML string into the temp location and removes the original data_value
    '  column and renamed the temp column.
    Private Sub decryptDataColumn(ByRef incoming_dataset As DataSet, ByVal column_name As String,
                                  Optional ByVal table_name As String = "")

        ' Uses the first table when table_name is empty or not found in the dataset.
        Dim aEncode As New System.Text.ASCIIEncoding
        Dim eString As String
        Dim t_col_name As String = column_name & "_temp"

        Dim datatbl1 As New DataTable
        Dim data1 As Byte()
        Try
            If Not General.isValidDataset(incoming_dataset) Then
                Exit Sub
            End If

            If table_name = "" Then
                datatbl1 = incoming_dataset.Tables(0)
            Else
                If incoming_dataset.Tables.Contains(table_name) Then
                    datatbl1 = incoming_dataset.Tables(table_name)
                Else
                    datatbl1 = incoming_dataset.Tables(0)
                End If
            End If

            If Not datatbl1.Columns.Contains(column_name) Then
                'the table does not contain the requested column
                Exit Sub
            End If
            'add a temp column to contain the decoded message
            If Not datatbl1.Columns.Contains(t_col_name) Then
                ' Columns.Add with only a name creates a String-typed column.
                datatbl1.Columns.Add(t_col_name)
            End If

            eString = ""
            'cycle through each row of the temp column and convert the Byte value to an XML string
            '   if the XML string is returned properly, transfer that value to the temp column
            For Each aRow As DataRow In datatbl1.Rows
                ' Null or empty cells are skipped, so their temp value stays DBNull.
                If aRow.Item(column_name) Is DBNull.Value Then
                    Continue For
                End If
                If aRow.Item(column_name).ToString.Length <= 0 Then
                    Continue For
                End If
                Try
                    ' TypeName returns "Byte()" for a byte array. Any other value is treated as
                    ' Base64 text and converted to bytes.
                    If TypeName(aRow.Item(column_name)) <> "Byte()" Then
                        data1 = System.Convert.FromBase64String(aRow.Item(column_name).ToString)
                    Else
                        data1 = aRow.Item(column_name)
                    End If
                    If data1.Length > 0 Then
                        ' The temp cell is filled only when getEncodedXMLFile reports success.
                        ' Rows that fail end up DBNull after the rename below.
                        If General.getEncodedXMLFile(data1, eString) Then
                            aRow.Item(t_col_name) = eString
                        End If
                    End If
                Catch ex As Exception

                End Try

            Next

            'get rid of the old data_value containing column and name 
            '   the data_value_temp column to data_value
            datatbl1.Columns.Remove(column_name)
            ' The temp column takes over the original name, so callers keep reading the same
            ' column name, now holding the decoded text.
            datatbl1.Columns(t_col_name).ColumnName = column_name
            incoming_dataset.AcceptChanges()
        Catch ex As Exception
            Debug.DisplayError(ex, "Error pdo 18234")
        End Try

    End Sub

    'Reads the role memberships and permissions of the current login.
    'A userid with db_owner rights should be more than satisfactory
    Private Function testConnectionRights() As Boolean

        Dim dataSet As New DataSet
        Dim logStr As String = ""

        Dim rDBOwner As Boolean = False
        Try
            ' runRightsTest replaces the dataset and rethrows any error, which the Catch here
            ' turns into False.
            runRightsTest(dataSet)
            If dataSet Is Nothing Then
                logStr = logStr & "Could not obtain dataset" & Environment.NewLine
                testConnectionRights = False
                Exit Function
            End If

            ' check to see if the userId belongs to the db_owner role. If yes,
            '  then the userId has at least db_owner (if not sysadmin) rights
            If dataSet.Tables(0).Rows.Count > 0 Then
                If dataSet.Tables(0).Rows(0).Item("assignedGroup") Is DBNull.Value Then
                ElseIf dataSet.Tables(0).Select("assignedGroup='db_owner' and state_desc='grant'").Length > 0 Then
                    rDBOwner = True
                End If
            End If

        Catch ex As Exception
            rDBOwner = False
        End Try
        testConnectionRights = rDBOwner
    End Function
    ''' <summary>
    ''' Lists the login's database principal, permissions and role memberships for the master
    ''' database and the target database. It joins sys.database_principals to syslogins,
    ''' database_permissions and database_role_members. The result is filled into a table named
    ''' "rights". Errors are rethrown after the connection is closed.
    ''' </summary>
    Private Function runRightsTest(ByRef rights_dataset As DataSet) As Boolean

        Dim sqlCon As New SqlClient.SqlConnection
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim sqlDa As New SqlClient.SqlDataAdapter
        Dim mainStr As String
        Dim userID As String

        Dim success As Boolean = False
        Try

            rights_dataset = New DataSet
            If _connectToken.connectMode = ConnectionToken.connectionType.sqlConnect Then
                userID = _connectToken.Login
            Else
                userID = System.Security.Principal.WindowsIdentity.GetCurrent.Name.ToString
            End If
            mainStr = "SELECT logins.dbname, logins.loginname, pp.name, " _
                  & " p.name AS assignedGroup, logins.denylogin, " _
                  & "logins.hasaccess, logins.sysadmin, logins.dbcreator, " _
                  & "dp.class_desc, " _
                  & " dp.permission_name, dp.state_desc, " _
                  & "pp.type, pp.type_desc, pp.default_schema_name " _
                  & "FROM sys.database_principals AS pp " _
                  & " left JOIN sys.syslogins AS logins ON pp.sid = logins.sid " _
                  & " left JOIN sys.database_permissions AS dp ON pp.principal_id = dp.grantee_principal_id " _
                  & "left JOIN sys.database_role_members roles ON roles.member_principal_id = pp.principal_id " _
                  & "left JOIN sys.database_principals p ON roles.role_principal_id = p.principal_id " _
                  & "where logins.loginname=@loginName and (logins.dbname='master' or logins.dbname=@dbName)"
            sqlCon.ConnectionString = _connectToken.GetSqlAuthenticationConnectionString()
            sqlCon.Open()
            sqlCmd.Connection = sqlCon
            sqlCmd.CommandText = mainStr
            ' A Nothing value is sent as an empty string parameter.
            sqlCmd.Parameters.AddWithValue("@loginName", If(userID, ""))
            sqlCmd.Parameters.AddWithValue("@dbName", If(_connectToken.Database, ""))
            sqlDa.SelectCommand = sqlCmd
            sqlDa.Fill(rights_dataset, "rights")
            success = True
        Catch ex As Exception
            Throw ex
        Finally
            If sqlCon.State = ConnectionState.Open Then
                sqlCon.Close()
            End If
        End Try
        Return success

    End Function

    ''' <summary>
    ''' True when any row has assignedGroup db_owner or dbo. Otherwise both db_datareader and
    ''' db_datawriter must each appear exactly once. Example: a row for db_datareader alone passes
    ''' the first check, the missing db_datawriter then sets False, and the GoTo exits the loop. An
    ''' error from runSQL2000RightsTest gives False.
    ''' </summary>
    Private Function testSQL2000ConnectionRights() As Boolean

        Dim dataSet As DataSet
        Dim requiredRolesArray As String() = {"db_datareader", "db_datawriter"}
        Dim rDBOwner As Boolean = False

        Try
            dataSet = New DataSet
            runSQL2000RightsTest(dataSet)
            If dataSet Is Nothing Then
                testSQL2000ConnectionRights = False
                Exit Function
            End If

            ' check to see if the userId is a db_owner or dbo. If not,
            '  the userId needs both the reader and the writer role
            If dataSet.Tables(0).Rows.Count > 0 Then
                If dataSet.Tables(0).Rows(0).Item("assignedGroup") Is DBNull.Value Then
                Else
                    Dim dbRow As DataRow()
                    dbRow = dataSet.Tables(0).Select("assignedGroup='db_owner' or assignedGroup='dbo'")
                    If dbRow.Length = 0 Then
                        'this means that the user is not a db_owner or dbo
                        For i As Integer = 0 To requiredRolesArray.Length - 1
                            dbRow = dataSet.Tables(0).Select("assignedGroup='" & requiredRolesArray(i) & "'")
                            If dbRow.Length = 1 Then
                                rDBOwner = True
                            Else
                                rDBOwner = False
                                GoTo 222
                            End If
                        Next
                    Else
                        rDBOwner = True
                    End If
                End If
            End If

        Catch ex As Exception
            rDBOwner = False
        End Try
222:
        testSQL2000ConnectionRights = rDBOwner
    End Function

    ''' <summary>
    ''' For the login "sa" (any case), it reads sysxlogins joined to sysusers against the master
    ''' database. For other logins, it reads sysmembers in the target database, limited to four
    ''' fixed roles. The token's Database is restored to the saved name in Finally.
    ''' </summary>
    Private Function runSQL2000RightsTest(ByRef rights_dataset As DataSet) As Boolean

        Dim sqlCon As New SqlClient.SqlConnection
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim sqlDa As New SqlClient.SqlDataAdapter
        Dim mainStr As String
        Dim userID As String
        Dim success As Boolean = False
        Dim cToken As ConnectionToken = _connectToken
        Dim originalDatabase As String = _connectToken.Database
        Try

            rights_dataset = New DataSet
            If _connectToken.connectMode = ConnectionToken.connectionType.sqlConnect Then
                userID = _connectToken.Login
            Else
                userID = System.Security.Principal.WindowsIdentity.GetCurrent.Name.ToString
            End If
            If userID.ToLower = "sa" Then
                mainStr = "SELECT sysxlogins.name as user_name, sysusers.name as assignedGroup " _
                    & "FROM sysxlogins left join sysusers on sysusers.sid=sysxlogins.sid " _
                    & "where sysxlogins.name=@userID"
                ' Only the sa query points the token at master. The Finally block below puts the
                ' original database back even on error.
                cToken.Database = "master"
            Else
                mainStr = "SELECT USER_NAME(memberuid) as user_name, " _
                    & "USER_NAME(groupuid) as assignedGroup " _
                    & "FROM sysmembers " _
                    & "WHERE USER_NAME(groupuid) IN " _
                    & "('db_owner', 'db_accessadmin', 'db_datareader','db_datawriter') " _
                    & "and  USER_NAME(memberuid) IN (@userID)"
            End If

            sqlCon.ConnectionString = cToken.GetSqlAuthenticationConnectionString()
            sqlCon.Open()
            sqlCmd.Connection = sqlCon
            sqlCmd.CommandText = mainStr
            sqlCmd.Parameters.AddWithValue("@userID", userID)
            sqlDa.SelectCommand = sqlCmd
            sqlDa.Fill(rights_dataset, "rights")
            success = True
        Catch ex As Exception
            Throw ex
        Finally
            If sqlCon.State = ConnectionState.Open Then
                sqlCon.Close()
            End If
            cToken.Database = originalDatabase
        End Try
        Return success

    End Function
    ''' <summary>
    ''' Starts as "2000" and becomes "2005" when the server text read by RDMS_Info does not contain
    ''' "2000". runUpdateSequence treats every value other than "2000" as the newer query path.
    ''' </summary>
    Private Function getSQLVersion() As String
        Dim resultStr As String = "2000"
        Dim resultStr2 As String = ""
        Dim sqlSmo As New SQLSMO_Interface

        Try

            sqlSmo.initialize(_connectToken, False, "-1")
            sqlSmo.RDMS_Info(resultStr2, "0", "0", "0", "0", "0", "0")
            If Not resultStr2.Contains("2000") Then
                resultStr = "2005"
            End If
        Catch ex As Exception
            resultStr = False
        Finally
            sqlSmo.closeConnection()
        End Try
        Return resultStr

    End Function

    ''' <summary>
    ''' Simply tests for connectivity to the database.
    ''' If an error occurs during connection, the error text is shown
    ''' and the function will return false.
    ''' </summary>
    Public Function testServerConnection() As Boolean

        Dim result As Boolean = False
        ' Opens and closes at once with the same connection string the later steps use, so success
        ' only proves that a login is possible.
        Dim sqlCon As New System.Data.SqlClient.SqlConnection
        Dim sMsg As String
        Try


            sqlCon.ConnectionString = _connectToken.GetSqlAuthenticationConnectionString()
            sqlCon.Open()
            sqlCon.Close()
            result = True
        Catch ex As Exception
            ' InStr returns a position, and any non-zero position counts as True, which selects
            ' the shorter "Cannot locate server" message.
            If InStr(ex.Message, "Error Locating") Then
                sMsg = MultiLang.Translate("Cannot locate server")
            Else
                sMsg = MultiLang.TranslateFormat("Error connecting to database. Please check the entered information.{0}{1}", Environment.NewLine, ex.Message)
            End If
            MessageBox.Show(sMsg, MultiLang.Translate("Connection Status"), MessageBoxButtons.OK)
            result = False
        End Try
        testServerConnection = result
    End Function

    ''' <summary>
    ''' While a run is active, this only sets _stopProcess. runUpdateSequence acts on it at its next
    ''' check. When no run is active, the button simply closes the form.
    ''' </summary>
    Private Sub cancelBtn_Click(sender As Object, e As EventArgs) Handles cancelBtn.Click
        If _runningProcess Then
            If MessageBox.Show("The database update process is still running. Do you wish to stop it?", "Database update", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                _stopProcess = True
                statusLabel.Text = "Status: Stopping Process"
            End If
        Else
            Me.Close()
        End If
    End Sub
End Class
