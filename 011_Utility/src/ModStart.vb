' Starts the utility. Main refuses to run a second copy and works out the UI, settings, connection
' and language file paths from the startup folder. It applies the saved language and network
' connection string, then reads the app mode from the .dss file while a splash screen shows
' progress. When the attach flag is set, the shared _localSRV is used by testConnection and then
' attachDBSequence, and the flag is cleared only after a successful attach. The main form opens
' unless a RunOnce restart entry is pending. The module fields carry paths, tokens and SQL
' credentials between these steps. setDBC can replace _sqlPassword, so it runs before the local
' token is built.
Imports System.ComponentModel
Imports System.Diagnostics.FileVersionInfo
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Globalization
Imports System.Reflection
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports belmemex.util

Module ModStart
#Region "Member Data"
    ''' <summary>
    ''' Full path of the .dss settings file, which holds the appmode table and the attach flag. Main
    ''' builds it from _UIPath.
    ''' </summary>
    Private _dssFullPath As String
    ''' <summary>
    ''' Path of the XML file whose selectedLanguage table names the culture applied at startup.
    ''' </summary>
    Private _availableLangPath As String
    ''' <summary>
    ''' Full path of the .dbc file with the localserver and connectionstring tables. It sits
    ''' directly in the UI folder in the bin layout and under Req otherwise.
    ''' </summary>
    Private _dbcFullPath As String
    ''' <summary>
    ''' Built in Main for the Desktop and MobileFieldTester modes only. For any other mode it is
    ''' left unset and passed on to FormMain unchanged.
    ''' </summary>
    Private _localConnectToken As ConnectionToken
    ''' <summary>
    ''' Filled by setConnString from the first connectionstring row. It is Nothing when that table
    ''' is missing or empty, or when reading it fails.
    ''' </summary>
    Private _netConnectToken As ConnectionToken
    ''' <summary>
    ''' Can be empty. Main checks for that before it reads the folder's attributes.
    ''' </summary>
    Private _sys32Path As String = System.Environment.SystemDirectory
    ''' <summary>
    ''' Name of the RunOnce value whose presence makes doesRunOnceEntryExits report a pending
    ''' restart.
    ''' </summary>
    Private _restartName As String = "MCEGold Utility"
    Private _expressInstanceName As String = "MCEGold_EE"
    Private _sqlUser As String = "sa"
    ''' <summary>
    ''' Can be overwritten by setDBC with the password from the .dbc file or with the local server's
    ''' default. Main then passes it to the tokens and dialogs.
    ''' </summary>
    Private _sqlPassword As String = "<SQL_SA_PASSWORD>"
    ''' <summary>
    ''' Root UI folder derived in Main. Every other path is combined from it.
    ''' </summary>
    Private _UIPath As String = ""
    ''' <summary>
    ''' One splash instance is shared by every helper, and each writes its progress to statusLabel.
    ''' Main disposes it before any dialog or the main form opens.
    ''' </summary>
    Private _frmSplash As New SplashScreen
    ''' <summary>
    ''' Server wrapper shared by testConnection and attachDBSequence. Main closes it and sets it to
    ''' Nothing after the attach step, so neither helper can be called after that point.
    ''' </summary>
    Private _localSRV As New SQLSMO_Interface
#End Region
    Public Sub Main()
        'add local declaration
        Dim retData As New DataSet
        'add local declaration
        Dim utilGeneral As New General
        Dim installs As New installations
        Dim currentMode As AppMode
        ' Named instance in host\instance form. For example, host PC1 gives PC1 followed by a
        ' backslash and the express instance name.
        Dim localServer As String = "" & System.Net.Dns.GetHostName & Path.DirectorySeparatorChar & _expressInstanceName

        'prevent multiple instance of utility from being run
        Dim numOfProcessRunning As Integer
        ' This process counts itself, so any count above one means another copy is running. End
        ' stops the process at once.
        numOfProcessRunning = installs.numberOfProcessRunning("utility")
        If numOfProcessRunning > 1 Then
            MessageBox.Show(MultiLang.Translate("Only one instance of MCEGold Utility can be run at a time."), MultiLang.Translate("Multiple Instances"), MessageBoxButtons.OK)
            End
        End If

        _frmSplash.statusLabel.Text = MultiLang.Translate("Configuring data...")
        ' Example: startup folder \Root\Utility\bin gives \Root\Utility, which ends in bin, so its
        ' parent \Root is taken and UI\bin is added, giving \Root\UI\bin. A startup folder of
        ' \Root\Utility gives \Root plus UI, which is \Root\UI.
        _UIPath = Directory.GetParent(Application.StartupPath).FullName
        If Application.StartupPath.ToLower.EndsWith("bin") Then
            _UIPath = Directory.GetParent(_UIPath).FullName
            _UIPath = Path.Combine(_UIPath, "UI" & Path.DirectorySeparatorChar & "bin")
        else
            _UIPath = Path.Combine(_UIPath, "UI")
        End If
        _dssFullPath = Path.Combine(_UIPath, "mcegold.dss")
        If Application.StartupPath.ToLower.EndsWith("bin") Then
            _dbcFullPath = Path.Combine(_UIPath, "mcegold.dbc")
        else
            _dbcFullPath = Path.Combine(_UIPath, "Req", "mcegold.dbc")
        End If
        _availableLangPath = Path.Combine(_UIPath, "Req", "AvailableLanguages.xml")
        ' Only whether the marker file exists matters; its content is never read. When it is
        ' present, a console is allocated for the Debug output written below.
        If File.Exists(Path.Combine(_UIPath, "Req", "mcegold.rdm")) Then Debug.AllocConsole()

        ' Both calls read files at the paths computed above, so they must come after the path
        ' setup.
        setAvailableLanguage()
        setConnString()


        'wrap this up in a try catch to see if this is throwing the marshalling exception
        'from register task
        Try
            ' All the work runs on the UI thread. DoEvents after each status change lets the
            ' splash repaint before the next blocking step.
            _frmSplash.Show()
            Application.DoEvents()

            installs = New installations
            ' When the .dss exists, its read-only attribute is cleared before setDBC and the later
            ' attach-flag removal use the settings files.
            If File.Exists(_dssFullPath) Then
                installs.setReadOnly(_dssFullPath, False)
                _frmSplash.statusLabel.Text = MultiLang.Translate("Configuring data...")
                Application.DoEvents()
                setDBC()
            Else
                'check attribute of sys 32 directory and if read only switch that info, though this may throw an error

                'if code sited in xp VM then this throws an error because we do not have permissions to set the read only parameter for sys32 on that platform
                ' A system without a Windows system folder (SystemDirectory empty) has none to check.
                If _sys32Path <> "" Then
                    Dim dinSys32 As New DirectoryInfo(_sys32Path)
                    ' ReadOnly is tested as a bit in the attribute mask. setReadOnly is called
                    ' only when that bit is set.
                    If (dinSys32.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        installs.setReadOnly(_sys32Path, False)
                    End If
                End If
            End If

            ' Stays -1 when the appmode table is absent, so neither case in the Select below
            ' matches.
            currentMode = -1
            ' A Nothing result sends startup to the license key dialog in the Else branch instead
            ' of the attach step.
            retData = General.getEncodedXMLFileWithUnknownEncoding(_dssFullPath)
            If retData IsNot Nothing Then
                ' Only the mode column of the first appmode row is read.
                If retData.Tables.Contains("appmode") Then currentMode = CType(retData.Tables("appmode").Rows(0).Item("mode"), Integer)
                Select Case currentMode
                    Case AppMode.Desktop
                        ' The two modes differ only in database name. Both use the local express
                        ' instance on port 1433 with the current SQL user and password.
                        _localConnectToken = New ConnectionToken(1, _sqlUser, _sqlPassword, localServer, "MCEGold_Local", True, "1433", "", 0, Nothing, Nothing, 1, 15)
                    Case AppMode.MobileFieldTester
                        _localConnectToken = New ConnectionToken(1, _sqlUser, _sqlPassword, localServer, "MCEGold_FT", True, "1433", "", 0, Nothing, Nothing, 1, 15)
                End Select

                'attach db if _dss has not been tampered with and has attach flag set
                If installs.isAttachFlagSet(_dssFullPath) Then
                    _frmSplash.statusLabel.Text = MultiLang.Translate("Detecting server...")
                    Application.DoEvents()

                    If _localSRV Is Nothing Then Debug.WriteLine("_localSRV Is Nothing")
                    ' err receives any initialization message. It is only logged, and the
                    ' connection test still runs.
                    If installations.doesAppModeReqSMO(currentMode) Then
                        Dim err As String = ""
                        _localSRV.initialize(_localConnectToken, True, err)
                        Debug.WriteLine(err)

                        Debug.WriteLine("b4 test connection")

                        ' testConnection can loop on user prompts. False means the user stopped
                        ' retrying, which skips the attach.
                        If testConnection Then
                            Debug.WriteLine("after test connection")
                            If attachDBSequence(currentMode) Then
                                Debug.WriteLine("b4 removeAttachFlag")
                                installs.removeAttachFlag(_dssFullPath)
                                Debug.WriteLine("after removeAttachFlag")
                            End If
                        End If
                        ' The connection is closed and the wrapper released whatever the attach
                        ' outcome. It is not created again in this process.
                        _localSRV.closeConnection()
                        _localSRV = Nothing
                    End If
                End If
            Else
                'no _dss. This data was setup by the server installer though. Must be modified before showing 
                _frmSplash.Dispose()
                Application.DoEvents()

                ' The dialog is given the .dss path and the current password. If it closes without
                ' a valid key, the process ends.
                Dim dlg As New FormLicenseKey
                dlg.formInitialize(_dssFullPath, _sqlPassword)
                dlg.fInitial = True
                dlg.ShowDialog()
                If dlg.fValidKey = False Then End
            End If


            ' A RunOnce entry means a restart is pending. The main form is shown only when no
            ' entry is found.
            If doesRunOnceEntryExits() = False Then
                Debug.WriteLine("b4 status change")
                _frmSplash.statusLabel.Text = MultiLang.Translate("Initializing Utility...")
                Application.DoEvents()
                Debug.WriteLine("after status change")

                Debug.WriteLine("b4 Dispose")
                _frmSplash.Dispose()
                Application.DoEvents()
                Debug.WriteLine("after Dispose")

                Dim dlgMain As New FormMain
                Debug.WriteLine("b4 formInitialize")
                ' Either token may be Nothing here, depending on the mode and on the .dbc
                ' contents.
                dlgMain.formInitialize(_dssFullPath, _dbcFullPath, _localConnectToken, _netConnectToken, _sqlPassword)
                Debug.WriteLine("after formInitialize")
                dlgMain.ShowDialog()
            Else
                _frmSplash.Dispose()
                Application.DoEvents()
                MessageBox.Show(MultiLang.Translate("Please restart your computer before running MCEGold Utility."), MultiLang.Translate("Restart computer"), MessageBoxButtons.OK)
            End If

        Catch ex As Exception
            ' Any exception from the startup steps lands here and is shown to the user before Main
            ' returns.
            Debug.DisplayError(ex, "mod error")

            MessageBox.Show(MultiLang.Translate("An error occurred while trying to start the MCEGold Utility. The program wll now close - ") & ex.Message, MultiLang.Translate("Utility Closing"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            'ensure that Splash is closed 
            Try
                _frmSplash.Dispose()
                Application.DoEvents()
            Catch exInner As Exception
                'bury the exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' The key is opened read-only under HKCU. When it is missing, OpenSubKey returns Nothing,
    ''' ValueCount throws, and the outer Catch returns False.
    ''' </summary>
    Public Function doesRunOnceEntryExits() As Boolean
        Dim retVal As Boolean = False
        Try
            Dim relOnceKey As RegistryKey
            Dim relOnceFind As String

            relOnceKey = Registry.CurrentUser.OpenSubKey("Software" & Path.DirectorySeparatorChar & "Microsoft" & Path.DirectorySeparatorChar & "Windows" & Path.DirectorySeparatorChar & "CurrentVersion" & Path.DirectorySeparatorChar & "RunOnce")

            ' An empty RunOnce key returns False without looking up the name.
            If relOnceKey.ValueCount > 0 Then
                Try
                    ' GetValue returns Nothing when _restartName is absent. ToString then throws,
                    ' and the inner Catch returns False.
                    relOnceFind = relOnceKey.GetValue(_restartName).ToString
                    retVal = True
                Catch ex As Exception
                    retVal = False
                End Try
            Else
                retVal = False
            End If
            relOnceKey.Close()

        Catch ex As Exception
            retVal = False
        End Try

        Return retVal
    End Function

    Public Function testConnection() As Boolean
        ' Server is read before the Try, so a missing _localConnectToken raises to the caller and
        ' not to this method's handler.
        Dim server As String = _localConnectToken.Server
        Dim retry As Boolean = True
        Dim retVal As Boolean = False
        Dim stopTime As New DateTime
        Dim remainingTime As New TimeSpan

        Try
            ' Each pass tests once, waits five seconds, and tests again. If both tests fail, the
            ' user is asked whether to repeat the whole pass.
            Do
                _frmSplash.statusLabel.Text = MultiLang.TranslateFormat("Connecting to server : {0} ...", server)
                Application.DoEvents()

                If _localSRV.testConnection Then
                    retVal = True
                    retry = False
                Else
                    _frmSplash.statusLabel.Text = MultiLang.TranslateFormat("Failed to connect to server : {0} ...", server)
                    Application.DoEvents()

                    'add wait period here to allow local server to respond before showing message
                    stopTime = Now.AddSeconds(5)

                    ' This is a busy wait that pumps messages so the countdown keeps updating
                    ' instead of freezing the splash.
                    Do While stopTime > Now
                        remainingTime = stopTime - Now
                        ' The shown count is rounded up. For example, 4.3 seconds left has Seconds
                        ' equal to 4 and displays 5, and 0.2 seconds left displays 1.
                        _frmSplash.statusLabel.Text = MultiLang.TranslateFormat("Failed to connect to server : {0} ... {1} Reattempting to connect to server in {2} seconds", server, _
                        Environment.NewLine, remainingTime.Seconds + 1)
                        Application.DoEvents()
                    Loop

                    If _localSRV.testConnection Then
                        retVal = True
                        retry = False
                    Else
                        ' Yes repeats the outer Do. No ends it with False.
                        If MessageBox.Show(MultiLang.TranslateFormat("Could not connect to server ""{0}"".{1}Please ensure that it is running.{1}Would you like to try connecting again?", server, Environment.NewLine), MultiLang.Translate("Could not connect to server"), MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes Then
                            retry = True
                            retVal = False
                        Else
                            retry = False
                            retVal = False
                        End If
                    End If
                End If
            Loop While retry = True

        Catch ex As Exception
            Debug.DisplayError(ex, "testing connection")
            retVal = False
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Desktop mode only detaches the field tester database and returns True. MobileFieldTester
    ''' mode chooses among three routes based on dbExists and the site label, asking the user where
    ''' data would be replaced. Any other mode matches no case and returns the initial True.
    ''' </summary>
    Public Function attachDBSequence(ByVal application_mode As AppMode) As Boolean
        Dim retVal As Boolean = True
        Dim dbName As String = ""
        ' These names and paths start empty and are handed to dbExists and validDBSetup before
        ' attachDB uses them.
        Dim mdfName As String = ""
        Dim ldfName As String = ""
        Dim FTName As String = ""
        Dim mdfPath As String = ""
        Dim ldfPath As String = ""
        Dim siteName As String = ""

        Debug.WriteLine("mode = " & application_mode)

        ' Both modes work on the same fixed database name.
        FTName = "MCEGold_FT"
        Select Case application_mode
            Case AppMode.Desktop
                Dim fAttached As Boolean = False
                Debug.WriteLine("b4 attach testing")
                _localSRV.IsDBAttached(FTName, fAttached, True, Nothing)
                Debug.WriteLine("after attach testing" & ": attached - " & fAttached)

                If fAttached Then
                    _frmSplash.statusLabel.Text = MultiLang.Translate("Field Tester database detected...")
                    Application.DoEvents()
                    _frmSplash.statusLabel.Text = MultiLang.Translate("Detaching Field Tester database...")
                    Application.DoEvents()
                    ' A field tester database left attached is always detached in Desktop mode
                    ' before returning.
                    _localSRV.detachDB(FTName, True)
                End If
                retVal = True
            Case AppMode.MobileFieldTester
                Debug.WriteLine("b4 FormLicenseKey")
                Dim licenseDlg As New FormLicenseKey
                Debug.WriteLine("after FormLicenseKey")

                Try
                    ' A failing site lookup counts as an empty site. That routes to the branch
                    ' that asks whether to reuse the previous database.
                    siteName = _localSRV.siteLabel(FTName)
                Catch ex As Exception
                    siteName = ""
                End Try

                ' Three routes: dbExists with a site label, dbExists without one, or no database,
                ' which replaces any attached copy without asking.
                If licenseDlg.dbExists(mdfName, ldfName, dbName, mdfPath, ldfPath, _dbcFullPath) Then

                    Dim title As String = ""
                    Dim message As String = ""
                    Dim fAttached As Boolean = False

                    _frmSplash.statusLabel.Text = MultiLang.Translate("Configuring database...")
                    Application.DoEvents()

                    If siteName <> "" Then
                        Try
                            _frmSplash.statusLabel.Text = MultiLang.Translate("Testing database...")
                            Application.DoEvents()
                            _localSRV.IsDBAttached(FTName, fAttached, True, Nothing)
                            If fAttached Then
                                _frmSplash.statusLabel.Text = MultiLang.Translate("Attached database detected...")
                                Application.DoEvents()

                                title = MultiLang.Translate("Local Field Tester database detected")
                                message = MultiLang.TranslateFormat("You have a database from a previous License Key.{0}Do you wish to overwrite it?", Environment.NewLine)
                                ' Button2 makes No the default, so pressing Enter keeps the
                                ' attached database.
                                If MessageBox.Show(message, title, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, CType(0, MessageBoxOptions), False) = System.Windows.Forms.DialogResult.Yes Then
                                    Cursor.Current = Cursors.WaitCursor
                                    ' The detach runs before validDBSetup. If the setup check
                                    ' fails, the database stays detached and no new one is
                                    ' attached.
                                    _localSRV.detachDB(FTName, True)

                                    If licenseDlg.validDBSetup(mdfName, ldfName, mdfPath, ldfPath, True) Then
                                        _localSRV.attachDB(FTName, mdfName, ldfName)
                                    End If

                                    Cursor.Current = Cursors.Default
                                Else
                                    MessageBox.Show(MultiLang.Translate("Previous database will be used"), title, MessageBoxButtons.OK)
                                End If
                            Else
                                title = MultiLang.Translate("Local Field Tester database detected")
                                message = MultiLang.TranslateFormat("You have a database from a previous License Key.{0}Do you wish to use it?", Environment.NewLine)
                                If MessageBox.Show(message, title, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, CType(0, MessageBoxOptions), False) = System.Windows.Forms.DialogResult.Yes Then
                                    Cursor.Current = Cursors.WaitCursor

                                    _frmSplash.statusLabel.Text = MultiLang.Translate("Attaching database...")
                                    Application.DoEvents()
                                    _localSRV.attachDB(FTName, mdfName, ldfName)

                                    Cursor.Current = Cursors.Default
                                End If
                            End If
                            retVal = True
                        Catch ex As Exception
                            MessageBox.Show(MultiLang.Translate("There was an error connecting to the server"), MultiLang.Translate("Could not connect to server"), MessageBoxButtons.OK)
                            retVal = False
                        End Try
                    Else
                        ' This route has no Try, so exceptions reach Main's handler. Answering No
                        ' attaches nothing and still returns True.
                        title = MultiLang.Translate("Local Field Tester database detected")
                        message = MultiLang.TranslateFormat("You have a database from a previous License Key.{0}Do you wish to use it?", Environment.NewLine)
                        If MessageBox.Show(message, title, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, CType(0, MessageBoxOptions), False) = System.Windows.Forms.DialogResult.Yes Then
                            Cursor.Current = Cursors.WaitCursor

                            _localSRV.IsDBAttached(FTName, fAttached, True, Nothing)
                            Dim attachedDBMsg As String = MultiLang.Translate("Attached database found...")
                            _frmSplash.statusLabel.Text = attachedDBMsg
                            Application.DoEvents()
                            ' An attached copy is detached and reattached only after validDBSetup
                            ' passes. Otherwise the files are attached directly.
                            If fAttached Then
                                _frmSplash.statusLabel.Text = attachedDBMsg
                                Application.DoEvents()
                                _localSRV.detachDB(FTName, True)

                                _frmSplash.statusLabel.Text = attachedDBMsg
                                Application.DoEvents()

                                _frmSplash.statusLabel.Text = MultiLang.Translate("Configuring files...")
                                Application.DoEvents()
                                If licenseDlg.validDBSetup(mdfName, ldfName, mdfPath, ldfPath, True) Then
                                    _frmSplash.statusLabel.Text = MultiLang.Translate("Attaching database...")
                                    Application.DoEvents()
                                    _localSRV.attachDB(FTName, mdfName, ldfName)
                                End If
                            Else
                                _frmSplash.statusLabel.Text = attachedDBMsg
                                Application.DoEvents()

                                _localSRV.attachDB(FTName, mdfName, ldfName)
                            End If
                            Cursor.Current = Cursors.Default
                        End If
                    End If
                Else
                    'add local declaration
                    Dim alreadyAttached As Boolean = False
                    Try
                        _frmSplash.statusLabel.Text = MultiLang.Translate("Testing database...")
                        Application.DoEvents()
                        ' The existing database is replaced without a prompt: any attached copy is
                        ' detached first, then the checked files are attached.
                        _localSRV.IsDBAttached(FTName, alreadyAttached, True, Nothing)

                        If alreadyAttached Then
                            _frmSplash.statusLabel.Text = MultiLang.Translate("Attached database found...")
                            Application.DoEvents()
                            _frmSplash.statusLabel.Text = MultiLang.Translate("Detaching database...")
                            Application.DoEvents()
                            _localSRV.detachDB(FTName, True)
                        End If

                        If licenseDlg.validDBSetup(mdfName, ldfName, mdfPath, ldfPath, True) Then
                            _frmSplash.statusLabel.Text = MultiLang.Translate("Attaching database...")
                            Application.DoEvents()
                            _localSRV.attachDB(FTName, mdfName, ldfName)
                        End If
                        retVal = True
                    Catch ex As Exception
                        retVal = False
                    End Try
                End If
        End Select

        Return retVal
    End Function

    ''' <summary>
    ''' Reads the mode from the .dss and picks the SQL password. The local password from the .dbc
    ''' wins when it is not empty. Otherwise the local instance default is used, except in the two
    ''' network modes, which keep the current value. It then rewrites the .dbc local server entry
    ''' when needed. Returns True once the .dss was read, and False on any exception. Main ignores
    ''' the result.
    ''' </summary>
    Public Function setDBC() As Boolean
        Dim localServer As String
        Dim password As String
        Dim currentMode As AppMode
        Dim installs As New installations
        Dim typeTb As DataSet
        Dim localSrvTb As DataSet
        Dim returnVal As Boolean = False

        Try
            currentMode = -1
            localServer = "" & System.Net.Dns.GetHostName & Path.DirectorySeparatorChar & _expressInstanceName

            typeTb = New DataSet
            typeTb = General.getEncodedXMLFileWithUnknownEncoding(_dssFullPath)
            If typeTb IsNot Nothing Then
                If typeTb.Tables.Contains("appmode") Then currentMode = CType(typeTb.Tables("appmode").Rows(0).Item("mode"), Integer)

                password = installs.getLocalPasswordFromDBCFile(_dbcFullPath)
                If password <> "" Then
                    _sqlPassword = password
                Else
                    ' The network modes connect elsewhere, so they skip querying the local
                    ' instance for its default password.
                    If Not (currentMode = AppMode.DesktopNetwork Or currentMode = AppMode.MobileDesktopNetwork) Then
                        _sqlPassword = installs.getMCEGoldEEDefaultPassword(localServer)
                    End If
                End If

                localSrvTb = New DataSet
                localSrvTb = General.getEncodedXMLFileWithUnknownEncoding(_dbcFullPath)
                If localSrvTb IsNot Nothing Then
                    If localSrvTb.Tables.Contains("localserver") Then
                        Dim localServRow As DataRow
                        localServRow = localSrvTb.Tables("localserver").Rows(0)
                        ' The entry is rewritten when server or database is blank, when the stored
                        ' server differs from host\instance, or when the localserver table is
                        ' missing.
                        If localServRow.Item("server").ToString() = "" Or localServRow.Item("database").ToString() = "" Then
                            ClassEvents.UpdateReconCfg_local(_dbcFullPath, localServer, _sqlPassword, CType(Convert.ToByte(currentMode), AppMode))
                        Else
                            ' The comparison ignores case. For example, HOST\INST and host\inst
                            ' match, so no rewrite happens.
                            If localServer.ToLower <> localServRow.Item("server").ToString.ToLower Then
                                ClassEvents.UpdateReconCfg_local(_dbcFullPath, localServer, _sqlPassword, CType(Convert.ToByte(currentMode), AppMode))
                            End If
                        End If
                        localServRow = Nothing
                    Else
                        ClassEvents.UpdateReconCfg_local(_dbcFullPath, localServer, _sqlPassword, CType(Convert.ToByte(currentMode), AppMode))
                    End If
                End If
                returnVal = True
            End If
        Catch ex As Exception
            returnVal = False
        End Try

        Return returnVal
    End Function

    ''' <summary>
    ''' Applies the culture named in the code column of the first selectedLanguage row, for example
    ''' fr-FR. A missing file, table or row leaves the current language unchanged.
    ''' </summary>
    Public Sub setAvailableLanguage()
        Try
            Dim languageList As New DataSet
            Dim selectRow As DataRow

            If File.Exists(_availableLangPath) Then
                languageList.ReadXml(_availableLangPath)

                If languageList.Tables.Contains("selectedLanguage") Then
                    If languageList.Tables("selectedLanguage").Rows.Count > 0 Then
                        selectRow = languageList.Tables("selectedLanguage").Rows(0)
                        MultiLang.initApplicationLanguage(New System.Globalization.CultureInfo(selectRow.Item("code").ToString))
                        selectRow = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            'swallow - worst case scenario English will be used if language is lost
        End Try

    End Sub

    ''' <summary>
    ''' Builds _netConnectToken from the first connectionstring row of the .dbc. If the file read
    ''' returns Nothing, the token is left as it was.
    ''' </summary>
    Public Sub setConnString()
        Dim connStringTb As New DataSet
        Try
            connStringTb = General.getEncodedXMLFileWithUnknownEncoding(_dbcFullPath)

            If connStringTb IsNot Nothing Then

                Try
                    If connStringTb.Tables.Contains("connectionstring") Then
                        If connStringTb.Tables("connectionstring").Rows.Count > 0 Then
                            Dim port As String = ""
                            Dim usePort As Boolean = True
                            Dim connRow As DataRow = connStringTb.Tables("connectionstring").Rows(0)

                            ' The port column is optional and defaults to an empty string.
                            If connStringTb.Tables("connectionstring").Columns.Contains("port") Then port = CType(connRow.Item("port"), String)
                            If connStringTb.Tables("connectionstring").Columns.Contains("usePort") Then
                                ' Only the text "1" turns usePort off. Any other value, or a
                                ' missing column, leaves it True.
                                If connRow.Item("usePort").ToString() = "1" Then
                                    usePort = False
                                End If
                            End If
                            ' isSQL, userid, password, server and database are required. A missing
                            ' column or an unconvertible value throws and leaves the token
                            ' Nothing.
                            _netConnectToken = New ConnectionToken(CType(connRow.Item("isSQL"), Integer), CType(connRow.Item("userid"), String), CType(connRow.Item("password"), String), _
                                                                    CType(connRow.Item("server"), String), CType(connRow.Item("database"), String), usePort, _
                                                                    port, "", 0, Nothing, Nothing, 1, 15)
                            connRow = Nothing
                        Else
                            _netConnectToken = Nothing
                        End If
                    Else
                        _netConnectToken = Nothing
                    End If

                Catch ex As Exception
                    _netConnectToken = Nothing
                End Try
            End If
        Catch ex As Exception
            _netConnectToken = Nothing
        End Try
    End Sub
End Module
