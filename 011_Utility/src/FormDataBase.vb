' Manages the local SQL Server database from a form: it shows whether the configured database is
' attached and which version it holds, and lets the user attach an .mdf file, detach, back up,
' update, create a new database, or open the diagnostics and local editor forms. formInitialize is
' the hub. It opens a fresh SQLSMO_Interface from the connection token, reads the version from
' db_info, compares it with the version in Setup.isn and lays out the buttons, and most actions
' call it again to refresh. MainForm and MyParent must be set before any handler runs, because
' cursor changes and navigation go through them.
Option Explicit On

Imports System.IO
Imports belmemex.util

Public Class FormDataBase

    ''' <summary>
    ''' Set only by formInitialize, so that method must run before any button handler, since every
    ''' action reads the database name from this token.
    ''' </summary>
    Private _localConnectToken As ConnectionToken
    ''' <summary>
    ''' Replaced by a new instance on each formInitialize, after the old one is closed; Back and
    ''' CloseForm set it to Nothing when the application mode requires SMO.
    ''' </summary>
    Private _localSRV As New SQLSMO_Interface
    ''' <summary>
    ''' Version read from the attached database's db_info table, or "" when none was found.
    ''' </summary>
    Private _attachedDBVersion As String = ""
    ''' <summary>
    ''' Version read from Setup.isn; it keeps its last value (initially "") when that file cannot be
    ''' read.
    ''' </summary>
    Private _installedIntendedDBVersion As String = ""
    ''' <summary>
    ''' Both are typed Object, so calls such as MainForm.Cursor or MyParent.CloseForm are resolved
    ''' at run time, and a missing member fails only when reached.
    ''' </summary>
    Public MyParent As Object
    Public MainForm As Object

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Releases the SMO connection when the mode needs it, then hands navigation back to the parent
    ''' through ClassEvents before closing and disposing this form.
    ''' </summary>
    Public Sub Back()
        If installations.doesAppModeReqSMO(MainForm.applicationMode) Then
            _localSRV.closeConnection()
            _localSRV = Nothing
        End If

        ClassEvents.Back(MainForm, MyParent)
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Unlike Back, this asks the parent to close itself as well and clears both references, so no
    ''' handler may run on this instance afterwards.
    ''' </summary>
    Public Sub CloseForm()

        If installations.doesAppModeReqSMO(MainForm.applicationMode) Then
            _localSRV.closeConnection()
            _localSRV = Nothing
        End If

        MyParent.CloseForm()

        MyParent = Nothing
        MainForm = Nothing
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub rbConvertDB_Click(ByVal sender As Object, ByVal e As System.EventArgs)


        lblDBConvertDiscription.Text = MultiLang.Translate("Convert your WinVis database into an MCEGold database.")

    End Sub

    Private Sub rbInitialDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbInitialDB.Click

        lblDBConvertDiscription.Text = MultiLang.Translate("Create a new MCEGold database.")

    End Sub

    Private Sub btn_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles updateDBBtn.MouseLeave, updateDBBtn.Leave, convertDBBtn.MouseLeave, localEditorBtn.MouseLeave, diagnosticsBtn.MouseLeave, attachDBBtn.MouseLeave, detachDBBtn.MouseLeave, backupBtn.MouseLeave
        MainForm.Cursor = Cursors.Default
    End Sub

    Private Sub btn_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles convertDBBtn.MouseEnter, attachDBBtn.MouseEnter, backupBtn.MouseEnter, detachDBBtn.MouseEnter, diagnosticsBtn.MouseEnter, localEditorBtn.MouseEnter, updateDBBtn.MouseEnter
        MainForm.Cursor = Cursors.Hand
    End Sub

    ''' <summary>
    ''' Works out where the conversion executables live, then, when the new-database option is
    ''' chosen, creates the database and raises its compatibility level if it ended up attached. It
    ''' always refreshes the form at the end.
    ''' </summary>
    Private Sub pbConvertdb_Click(ByVal sender As Object, ByVal e As EventArgs) Handles convertDBBtn.Click
        Dim exec_path As String

        'convert the invite executable

        exec_path = MainForm.MyPath
        ' Case-insensitive check. For example, a MyPath of C:\App\UI\bin becomes C:\App\UI and
        ' then C:\App\UI\Conversion\bin; any other path is used as it is.
        If MainForm.MyPath.ToString.ToLower.EndsWith("bin") Then
            'we have to locate it based on nominal installation
            exec_path = Directory.GetParent(exec_path).FullName
            exec_path = Path.Combine(exec_path, "Conversion" & Path.DirectorySeparatorChar & "bin")
        End If

        If rbInitialDB.Checked = True Then
            ' Server and password come from MainForm's own token, while the attach check below
            ' uses this form's token.
            ClassEvents.CreatNewDatabase(MainForm.StartUpPath, exec_path, CStr(MainForm.localConnectToken.server), CStr(MainForm.localConnectToken.password), lblDBConvert)
            If _localSRV IsNot Nothing Then
                Dim isDBAttached As Boolean = True
                ' The attached flag is acted on only when IsDBAttached itself reports success.
                If _localSRV.IsDBAttached(_localConnectToken.Database, isDBAttached) = True Then
                    If isDBAttached Then
                        checkAndUpdateDBCompatibilityLevel() 'MCE-712
                    End If
                End If
            End If
        End If
        formInitialize(_localConnectToken)
    End Sub

    Private Sub attachDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles attachDBBtn.Click
        MainForm.Cursor = Cursors.WaitCursor
        ' attachLocal may return without attaching (cancelled dialog or refused file). The check
        ' below asks the server again, so the compatibility upgrade runs whenever the database is
        ' attached at that point.
        attachLocal()
        Dim isDBAttached As Boolean = True
        If _localSRV.IsDBAttached(_localConnectToken.Database, isDBAttached) = True Then
            If isDBAttached Then
                checkAndUpdateDBCompatibilityLevel() 'MCE-712
            End If
        End If
        MainForm.Cursor = Cursors.Default
    End Sub

    Private Sub removeDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles detachDBBtn.Click
        MainForm.Cursor = Cursors.WaitCursor
        detachLocal()
        MainForm.Cursor = Cursors.Default
    End Sub

    Private Sub pbDiagnostic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles diagnosticsBtn.Click

        ' Diagnostics are offered only for non-web-service tokens.
        If _localConnectToken.isWebServices Then
            MessageBox.Show(MultiLang.TranslateFormat("This feature is not available on web services.", Environment.NewLine), MultiLang.Translate("Diagnostics"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim diagnostics As New FormDiagnostics

            MainForm.Cursor = Cursors.WaitCursor
            ' The diagnostics form tests its own connection during initialisation; validConnection
            ' decides whether to switch to it.
            diagnostics.formInitialize(AppMode.doubleLocalDBEE, _localConnectToken)
            MainForm.Cursor = Cursors.Default

            If diagnostics.validConnection = True Then
                ' This form's connection is closed before control passes to the diagnostics form.
                _localSRV.closeConnection()
                ClassEvents.LoadNextForm(MainForm, Me, diagnostics)
            Else
                MessageBox.Show(MultiLang.Translate("Error connecting to database. Please check the database connection."), MultiLang.Translate("Connection failed"), MessageBoxButtons.OK)

                ' On failure this form is refreshed and the unused diagnostics form is disposed;
                ' errors here are ignored.
                Try
                    formInitialize(_localConnectToken)
                    diagnostics.Dispose()
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    Private Sub pbLocalEditor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles localEditorBtn.Click

        Dim localEditor As New FormLocalDBEditor

        MainForm.Cursor = Cursors.WaitCursor
        ' The editor is given the application mode, the .dbc path and the default SQL password
        ' from MainForm, not this form's token.
        localEditor.formInitialize(MainForm.applicationMode, MainForm.dbcFullPath, MainForm.defaultSQLPassword)
        MainForm.Cursor = Cursors.Default

        ClassEvents.LoadNextForm(MainForm, Me, localEditor)

    End Sub

    ''' <summary>
    ''' Rebuilds the form's state from the token. It opens a new SMO connection, asks whether the
    ''' database is attached, and then either shows version, backup and detach controls, shows the
    ''' attach control, or switches to the error layout when the server cannot be queried or
    ''' anything throws.
    ''' </summary>
    Public Sub formInitialize(ByVal local_connect_token As ConnectionToken)
        Dim dbAttachedName As String
        Dim retStatus As Boolean
        Dim dbAttached As Boolean

        Try

            ' get the intended db version
            setIntendedDBVersion()
            updateDBBtn.Visible = False
            ' The update button takes the error label's place. Because showErrorSetup moves that
            ' label, a later refresh places the button at the moved position.
            updateDBBtn.Location = errorLabel.Location

            _localConnectToken = local_connect_token
            ' The previous connection is closed before it is replaced, so each refresh works with
            ' exactly one open connection.
            _localSRV.closeConnection()
            _localSRV = New SQLSMO_Interface
            _localSRV.initialize(local_connect_token, False, "-1")
            dbPathTB.ReadOnly = True

            'look for the local database
            dbAttachedName = local_connect_token.Database
            retStatus = _localSRV.IsDBAttached(dbAttachedName, dbAttached)

            If retStatus = True Then
                If dbAttached Then
                    Dim sqlCmd As String
                    Dim ds As New DataSet

                    ' Rows whose version_id is '-1' or '0' are excluded; only the first remaining
                    ' row is used.
                    sqlCmd = "Select * from db_info where (version_id<>'-1' and version_id<>'0')"

                    _attachedDBVersion = ""
                    _localSRV.runSQLSelect(local_connect_token.Database, sqlCmd, ds)

                    Try
                        'get db versions
                        If ds.Tables.Count > 0 Then
                            If ds.Tables(0).Rows.Count > 0 Then
                                'determine what db version number column is being used
                                If ds.Tables(0).Columns.Contains("db_version") Then
                                    If ds.Tables(0).Rows(0).Item("db_version") Is DBNull.Value Then
                                        _attachedDBVersion = CStr(ds.Tables(0).Rows(0).Item("version_id"))
                                    Else
                                        _attachedDBVersion = CStr(ds.Tables(0).Rows(0).Item("db_version"))
                                    End If
                                Else
                                    _attachedDBVersion = CStr(ds.Tables(0).Rows(0).Item("version_id"))
                                End If
                            End If
                        End If

                    Catch ex As Exception
                        'do nothing
                    End Try

                    'add the db versions to the text, if a version was found
                    If _attachedDBVersion = "" Then
                        localDBLabel.Text = MultiLang.Translate("Local database")
                    Else
                        localDBLabel.Text = MultiLang.TranslateFormat("Local database : Version ({0})", _attachedDBVersion)
                    End If

                    ' if the db version found does not match the intended version, allow user to the update db button
                    updateDBBtn.Visible = Not (isAttachedDatabaseSameVersionAsIntendedVersion(_attachedDBVersion))

                    backupBtn.Location = New Point(357, 110)
                    ' Detach takes the attach button's place, since only one of the two is visible
                    ' at a time.
                    detachDBBtn.Location = attachDBBtn.Location
                    attachDBBtn.Visible = False
                    backupBtn.Visible = True
                    detachDBBtn.Visible = True
                    dbDescription.Text = MultiLang.Translate("Detach the local database")
                    ' The path is lower-cased and .ldf is swapped for .mdf, so a returned
                    ' c:\data\x.ldf shows as c:\data\x.mdf. The backup form receives this text.
                    dbPathTB.Text = _localSRV.databasePath(local_connect_token.Database).ToLower.Replace(".ldf", ".mdf")
                Else
                    attachDBBtn.Visible = True
                    backupBtn.Visible = False
                    detachDBBtn.Visible = False
                    dbDescription.Text = MultiLang.Translate("Attach the local database")
                    dbPathTB.Text = ""
                    localDBLabel.Text = MultiLang.Translate("Local database")
                End If
            Else
                showErrorSetup()
            End If

        Catch ex As Exception
            showErrorSetup()
        End Try

    End Sub

    ''' <summary>
    ''' Error layout: it hides every action except the local editor, disables the options group, and
    ''' moves the editor button into the diagnostics slot.
    ''' </summary>
    Private Sub showErrorSetup()

        detachDBBtn.Visible = False
        attachDBBtn.Visible = False
        diagnosticsBtn.Visible = False
        convertDBBtn.Visible = False
        backupBtn.Visible = False
        gbDBOptions.Enabled = False
        errorLabel.Location = New Point(357, 48)
        errorLabel.Size = New Size(312, 82)
        errorLabel.Text = MultiLang.TranslateFormat("Could not detect SQL Server. Please ensure that the local server is running.{0}{0}If further assistance is needed please contact BelmeMex Tech Support.", Environment.NewLine)
        errorLabel.Visible = True
        diagnosticLabel.Text = "Local database editor"
        localEditorBtn.Location = diagnosticsBtn.Location
        dbDescription.Text = MultiLang.Translate("Could not detect SQL Server.")

    End Sub

    ''' <summary>
    ''' check db and SQL server versions, confirm allowability of attaching
    ''' </summary>
    Private Function compareDBMDFAndServerVersions(ByVal mdf_full_path As String) As Boolean
        Dim DoAttach As Boolean = True
        Dim server_version As String = ""
        Dim file_db_version As String = ""
        Dim dbfStatus As Integer = 0

        Try
            'look at the db and sql server version
            dbfStatus = _localSRV.isDBFValidForSQLAttachment(mdf_full_path, file_db_version, server_version, Nothing)

            Select Case dbfStatus
                Case -3
                    'there was an error gathering information
                    MessageBox.Show(MultiLang.TranslateFormat("An error occurred while trying to gather the database information.{0}Database cannot be attached.", Environment.NewLine), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    DoAttach = False
                    Return DoAttach
                Case -2
                    MessageBox.Show(MultiLang.TranslateFormat("Could not detect an instance of 'MCEGold_EE'.{0}Database cannot be attached.", Environment.NewLine), MultiLang.Translate("Missing SQL Instance"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    DoAttach = False
                    Return DoAttach
                Case -1
                    ' db was created on older version of SQL than existing 
                    If MessageBox.Show(MultiLang.TranslateFormat("The database file you have selected is an older version ({1}) to your server ({2}).{0}Attaching it will prevent the older server from opening it.{0}Do you still want to continue?", Environment.NewLine, file_db_version, server_version), MultiLang.Translate("Older Database Files"), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                        DoAttach = True
                    Else
                        DoAttach = False
                    End If
                Case 0
                    'server and db files were created on the same version
                    DoAttach = True

                Case 1
                    'db created on newer version of SQL than server forbid
                    MessageBox.Show(MultiLang.TranslateFormat("The database you have selected is an newer version ({0}) than your server ({1}) and cannot be attached.", file_db_version, server_version), MultiLang.Translate("Newer Database Files"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    DoAttach = False
                    Return DoAttach
            End Select

        Catch ex As Exception
        End Try

        Return DoAttach
    End Function
    ''' <summary>
    ''' Lets the user pick an .mdf file and checks its status twice, first here and then in
    ''' allowDBToBeAttached. It then detaches any database already using the token's name and
    ''' attaches the chosen file under that name, taking the log file from the same path. It
    ''' refreshes the form on success or on an exception.
    ''' </summary>
    Private Sub attachLocal()
        Dim DoAttach As Boolean
        Dim dbf_location_path As String = ""
        Dim ldf_location_path As String = ""
        Dim dbfStatus As Integer


        Dim validLdf As Boolean = True

        Try
            ' allow user to locate db file
            Dim dlgAttachDB As New OpenFileDialog
            dlgAttachDB.InitialDirectory = "C:" & Path.DirectorySeparatorChar
            dlgAttachDB.Title = MultiLang.Translate("Please select the database .MDF file")
            dlgAttachDB.Filter = "Database files (*.mdf)|*.mdf"
            ' Because the dialog requires an existing file, OK normally gives a non-empty path.
            dlgAttachDB.CheckFileExists = True
            dlgAttachDB.Multiselect = False


            Dim returnVal As DialogResult = dlgAttachDB.ShowDialog
            If returnVal = Windows.Forms.DialogResult.OK Then
                If dlgAttachDB.FileName <> "" Then
                    dbf_location_path = dlgAttachDB.FileName
                End If
            Else
                ' A cancelled dialog returns without touching the server or refreshing the form.
                Cursor.Current = Cursors.Default
                Exit Sub
            End If

            ' confirm db version is permissible by SQL version and parent app version
            'Return value indicates DoAttach
            If compareDBMDFAndServerVersions(dbf_location_path) = False Then
                Exit Sub
            End If


            ' The status is queried again here, and only this second result drives
            ' allowDBToBeAttached.
            dbfStatus = _localSRV.isDBFValidForSQLAttachment(dbf_location_path, Nothing, Nothing, Nothing)
            ' Status 0 goes straight to attaching, and status -1 was already confirmed above. Any
            ' other status goes through allowDBToBeAttached, which can refuse or ask the user.
            If dbfStatus <> 0 AndAlso dbfStatus <> -1 Then
                validLdf = allowDBToBeAttached(dbfStatus)
            End If

            If validLdf Then
                ' The whole path is lower-cased and every ".mdf" is replaced, so C:\Data\MyDB.MDF
                ' gives c:\data\mydb.ldf as the log file path.
                ldf_location_path = dbf_location_path.ToLower.Replace(".mdf", ".ldf")

                ' find out if a database with the same name already exists
                ' if so, detach it
                Dim dbExists As Boolean = True

                ' A database already attached under the token's name is detached first, so the
                ' attach below can reuse that name.
                If _localSRV.IsDBAttached(_localConnectToken.Database, dbExists, True) = True Then
                    If dbExists Then
                        _localSRV.detachDB(_localConnectToken.Database, True)
                    End If
                End If

                ' attach db
                DoAttach = _localSRV.attachDB(_localConnectToken.Database, dbf_location_path, ldf_location_path)

                ' A failed attach returns without a message or refresh, so the form keeps its
                ' previous layout.
                If Not DoAttach Then
                    MainForm.Cursor = Cursors.Default
                    Exit Sub
                End If

                MessageBox.Show(MultiLang.Translate("Database has been attached successfully"), MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Information)

                formInitialize(_localConnectToken)
            End If


        Catch ex As Exception
            Debug.DisplayError(ex, "attach local database")
            MessageBox.Show(ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Refreshing after the error makes the buttons reflect whatever state the server is
            ' now in.
            formInitialize(_localConnectToken)
        End Try


    End Sub

    ''' <summary>
    ''' Returns true is compatibility level was updated
    ''' </summary>
    ''' <remarks>MCE-712</remarks>
    Private Function checkAndUpdateDBCompatibilityLevel() As Boolean
        Dim retval As Boolean = False
        Dim maxCompatibilityLevel As Integer = 90 '2005 sys

        Try

            Dim compatibilityLevel As Integer = _localSRV.getDBCompatibilityLevel(_localConnectToken.Database)

            ' "And" evaluates both comparisons; the effect is the same as a short-circuit test
            ' here because both are plain integer checks.
            If compatibilityLevel > 0 And compatibilityLevel < maxCompatibilityLevel Then
                _localSRV.setDBCompatibilityLevel(_localConnectToken.Database, maxCompatibilityLevel)
                compatibilityLevel = _localSRV.getDBCompatibilityLevel(_localConnectToken.Database)
                If compatibilityLevel >= maxCompatibilityLevel Then
                    retval = True
                End If
            End If

        Catch ex As Exception
            retval = False
        End Try
        Return retval
    End Function

    ''' <summary>
    ''' confirm whether the dbf file is valid for attachment based on
    ''' 1. file validity, 
    ''' 2. whether created by nore recent version of the program that compiled this database, 
    ''' to avoid the possible corruption of the DB when opened by another product or version of the same product
    ''' </summary>
    ''' <returns>Boolean</returns>
    Private Function allowDBToBeAttached(ByVal dbf_status_code As Integer) As Boolean
        Dim msg As String
        Dim caption As String
        Dim validDbf As Boolean = True

        Try
            Select Case dbf_status_code
                Case -3
                    'there was an error gathering information about the db
                    msg = MultiLang.TranslateFormat("An error ooccurred while trying to gather the database information.{0}Database cannot be attached.", Environment.NewLine)
                    caption = MultiLang.Translate("Error")
                    MessageBox.Show(msg, caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    validDbf = False
                Case -2
                    msg = MultiLang.TranslateFormat("Could not detect an instance of 'MCEGold_EE'.{0}Database cannot be attached.", Environment.NewLine)
                    caption = MultiLang.Translate("Missing SQL Instance")
                    MessageBox.Show(msg, caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    validDbf = False
                Case -1
                    ' db was created on older version of SQL than existing 
                    msg = MultiLang.TranslateFormat("The selected database was created with an older SQL version.{0}Attaching this database will upgrade the database files and they will not be able to be attached to an older SQL Server.{0}Do you wish to attach this database?", Environment.NewLine)
                    caption = MultiLang.Translate("Attach Database?")
                    If MessageBox.Show(msg, caption, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        validDbf = True
                    Else
                        validDbf = False
                    End If
                Case 0
                    'server and db files were created on the same version
                    validDbf = True

                Case 1
                    'db created on newer version of SQL than server forbid
                    msg = MultiLang.TranslateFormat("The selected database was created with a newer SQL version.{0}The database cannot be attached.", Environment.NewLine)
                    caption = MultiLang.Translate("Newer Database Version")
                    MessageBox.Show(msg, caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    validDbf = False
            End Select
        Catch ex As Exception
            ' Any exception refuses the attachment after showing the same message as status -3.
            Debug.DisplayError(ex, "check DB/SQL allowance")
            'there was an error gathering information about the db
            msg = MultiLang.TranslateFormat("An error ooccurred while trying to gather the database information.{0}Database cannot be attached.", Environment.NewLine)
            caption = MultiLang.Translate("Error")
            MessageBox.Show(msg, caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
            validDbf = False
        End Try

        Return validDbf
    End Function


    ''' <summary>
    ''' Detaches the token's database when the server reports it attached. When it is not attached,
    ''' no detach is attempted and the success message and refresh still follow; a failed detach
    ''' returns without refreshing.
    ''' </summary>
    Private Sub detachLocal()
        Dim retStatus As Boolean
        Dim detachDb As Boolean

        Try

            'look for the local database
            retStatus = _localSRV.IsDBAttached(_localConnectToken.Database, detachDb, True)

            If detachDb Then
                retStatus = _localSRV.detachDB(_localConnectToken.Database, True)
                If Not retStatus Then
                    MainForm.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If

            MessageBox.Show(MultiLang.Translate("Database has been detached successfully"), MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Information)

            formInitialize(_localConnectToken)

        Catch ex As Exception
            Debug.DisplayError(ex, "detach local database")
            MessageBox.Show(ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            formInitialize(_localConnectToken)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the backup form modally with the .mdf path shown in the text box, then refreshes. Any
    ''' exception is ignored, leaving the form as it was.
    ''' </summary>
    Private Sub backupBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles backupBtn.Click

        Try
            Dim backupMdl As New FormCreateBackup

            backupMdl.formInitialize(AppMode.doubleLocalDBEE, dbPathTB.Text, _localConnectToken)
            backupMdl.ShowDialog()
            formInitialize(_localConnectToken)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Reads Setup.isn from the application's start-up folder and takes db_version from the first
    ''' row of its AppInfo table, trimmed. A missing file, table, row or column leaves the previous
    ''' value unchanged.
    ''' </summary>
    Private Sub setIntendedDBVersion()
        Dim reportError As Boolean = False
        Dim setupFile As String
        Dim setupFileData As DataSet
        Try
            setupFile = System.IO.Path.Combine(Application.StartupPath, "Setup.isn")
            setupFileData = General.getEncodedXMLFileWithUnknownEncoding(setupFile)

            _installedIntendedDBVersion = setupFileData.Tables("AppInfo").Rows(0).Item("db_version").ToString.Trim

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Exact, case-sensitive string comparison against the version from Setup.isn.
    ''' </summary>
    Private Function isAttachedDatabaseSameVersionAsIntendedVersion(ByVal attached_db_version As String) As Boolean
        Dim retvalue As Boolean = False

        Try
            If attached_db_version = _installedIntendedDBVersion Then retvalue = True

        Catch ex As Exception
        End Try

        Return retvalue
    End Function

    ''' <summary>
    ''' Opens the update form modally with the token, the intended version and the folder holding
    ''' the .dbc file, then refreshes so the version label and the update button's visibility
    ''' reflect any change.
    ''' </summary>
    Private Sub updateDBBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles updateDBBtn.Click

        Dim dbUpdate As New FormDBUpdate
        Dim relPath As String

        ' The Req folder that holds dbcFullPath (UI\Req\mcegold.dbc gives UI\Req); in the bin layout the dbc lies in UI,
        ' whose Req subfolder clsDBUpdate looks in.
        relPath = Directory.GetParent(CStr(MainForm.dbcFullPath)).ToString()

        dbUpdate.formInitialize(_localConnectToken, _installedIntendedDBVersion, relPath)

        dbUpdate.ShowDialog()

        'if update occurred, update form
        formInitialize(_localConnectToken)
    End Sub

End Class
