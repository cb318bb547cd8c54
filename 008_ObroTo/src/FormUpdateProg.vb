' Runs an update or repair of an installed application from a form that starts the work once it is
' shown. updateFiles drives a fixed sequence on the UI thread: it renames a sentinel directory
' aside, chooses registry files, copies installer transfer files, stages and applies changed files
' through the shared UpdateClass instance, patches the local registry files, recreates shortcuts,
' installs missing components and, only when files changed, rewrites uninstall, registry and DSS
' data. Application.DoEvents calls keep the window responsive, so cancelInstall can set the _pause
' and _cancel flags mid-run. The flags compInstalled, componentInstallationComplete and
' componentIndex carry results from the component step into the final status text. formInitialize
' must run before the form is shown, because every step reads MainForm.
Imports updater
Imports updater.installations
Imports updater.encoder
Imports System.IO

Public Class FormUpdateProg

#Region "Private Member Variables"
    ''' <summary>
    ''' Set from appPath in formInitialize; it is the base for the temp staging folder, empty-folder
    ''' cleanup and the uninstall entry, and is combined with appName for component-install paths.
    ''' </summary>
    Private _installationDirectory As String
    ''' <summary>
    ''' Stored by formInitialize; getStatusMessage rewrites "repair" wording to "update" only when
    ''' it equals 1.
    ''' </summary>
    Private _mode As Integer
    ''' <summary>
    ''' Directory under a special folder chosen by a numeric enum value; it is renamed away for the
    ''' length of the run and renamed back afterwards.
    ''' </summary>
    Private _sentinelPath As String = IO.Path.Combine(Environment.GetFolderPath(CType(37, Environment.SpecialFolder)), "Sentinel")
    ''' <summary>
    ''' Field initializers run in declaration order, so _sentinelPath is already set here and the
    ''' temporary name is that path with "_Temp" appended.
    ''' </summary>
    Private _renameSentinelPath As String = _sentinelPath & "_Temp"
    ''' <summary>
    ''' Copied from appIsnVersion in formInitialize; it supplies the version text in the uninstall
    ''' entry name and is also passed separately to addToUninstallRegistry.
    ''' </summary>
    Private _updateVersion As String
    ''' <summary>
    ''' Raised by cancelInstall while its confirmation dialog is open, and cleared again if the user
    ''' answers No.
    ''' </summary>
    Private _pause As Boolean = False
    ''' <summary>
    ''' Once True, the remaining steps of updateFiles skip their work and the run ends on the
    ''' cancelled path.
    ''' </summary>
    Private _cancel As Boolean = False


#End Region

#Region "Public Member Variables"
    Public MainForm As ObroTo
    ''' <summary>
    ''' One updater instance for the whole run: getRegFilesAndSetInstallationPath sets its install
    ''' path, and the tables built by initializeTables are the ones later copied, applied and
    ''' edited.
    ''' </summary>
    Public UpdateClass As New updater.update
    ''' <summary>
    ''' This class never assigns it; its current value is passed to custEditAndUpdateMCEReg.
    ''' </summary>
    Public LocalInstalledMode As Integer
    ''' <summary>
    ''' Starts True so that a run with nothing to install, or one cancelled before the component
    ''' step, still reports success; it becomes False only when installComponentsViaDatatable
    ''' returns something other than 1.
    ''' </summary>
    Public componentInstallationComplete As Boolean = True
    ''' <summary>
    ''' True once component rows were found and installation was attempted, whether or not it
    ''' succeeded; it becomes the first digit of the status header in getStatusMessage.
    ''' </summary>
    Public compInstalled As Boolean = False
    ''' <summary>
    ''' Passed to installComponentsViaDatatable and then used to pick the component row named in
    ''' failure messages and in the error-file lookup.
    ''' </summary>
    Public componentIndex As Integer = 0

#End Region

#Region "Forms Interactions"
    'The close button is hidden until
    'all processing has been complete.
    Private Sub closeButton_Click(sender As Object, e As EventArgs) Handles closeButton.Click
        ' The close button is only made visible at the end of updateFiles, so closing is only
        ' offered after processing stops.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shown fires after the form is first displayed, so the window is on screen before the long
    ''' synchronous update begins.
    ''' </summary>
    Private Sub FormUpdateProg_onShow(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Call updateFiles()
    End Sub

    ''' <summary>
    ''' Only asks for confirmation and sets flags; the running sequence notices them at its next
    ''' check.
    ''' </summary>
    Private Sub cancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cancelBtn.Click
        Call cancelInstall()
    End Sub
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Untyped (Object) property over _pause, so any value assigned is converted to Boolean by the
    ''' usual Visual Basic rules.
    ''' </summary>
    Public Property pause
        Set(value)
            _pause = value
        End Set
        Get
            Return _pause
        End Get
    End Property
    ''' <summary>
    ''' gatherAndTransferFileInformation reads this property between staging and applying files, so
    ''' a cancel made during copying prevents the apply step.
    ''' </summary>
    Public Property cancel
        Set(value)
            _cancel = value
        End Set
        Get
            Return _cancel
        End Get
    End Property
#End Region

#Region "Public Main Function"
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The main form is only stored, even though it is passed ByRef. Clearing _updateComplete here
    ''' means the main form sees an incomplete update until updateFiles copies
    ''' componentInstallationComplete into it.
    ''' </summary>
    Public Sub formInitialize(ByRef MainForm As ObroTo, ByVal mode As Integer)
        Me.MainForm = MainForm
        _mode = mode
        _updateVersion = MainForm._appInfo.appIsnVersion
        Me.MainForm._updateComplete = False

        ' The title says Repair or Update from the repair flag, while the later status wording is
        ' switched by _mode and isRepair.
        If MainForm._appInfo.isRepair = True Then
            Me.Text = MainForm._appInfo.appName & " - Repair"
        Else
            Me.Text = MainForm._appInfo.appName & " - Update"
        End If

        statusLabel.Text = ""
        ' The close button stays hidden until updateFiles has finished, whether it succeeded,
        ' failed or was cancelled.
        closeButton.Visible = False

        _installationDirectory = MainForm._appInfo.appPath
        Me.CenterToParent()
    End Sub
#End Region


#Region "Update Functionality"

    ''' <summary>
    ''' Parameters are untyped and passed straight to Directory.Move. A missing source is a no-op,
    ''' and any failure is swallowed, for example an IOException when the target already exists,
    ''' which leaves the sentinel under its original name.
    ''' </summary>
    Private Sub moveSentinelToTempPath(ByVal basePath, ByVal tempPath)
        If Directory.Exists(basePath) = False Then
            Return
        End If
        Try
            Directory.Move(basePath, tempPath)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Selects reg_file_selection rows by concatenating appmode into the filter, so appmode 2 gives
    ''' install_mode='2'. With no matching rows, ReDim to (-1) produces an empty array and later
    ''' loops over it run zero times. Each file name is resolved against the startup folder.
    ''' </summary>
    Private Sub loadRegPathsFromDepRif(ByRef regPaths As String(), ByVal depRifDS As DataSet)
        Dim selectedModeRows As DataRow() = depRifDS.Tables("reg_file_selection").Select("install_mode='" & MainForm._appInfo.appmode & "'")
        ReDim regPaths(selectedModeRows.Length - 1)

        For i = 0 To selectedModeRows.Length - 1
            regPaths(i) = Path.Combine(Application.StartupPath, selectedModeRows(i)("file"))
        Next
    End Sub

    ''' <summary>
    ''' ReDim replaces the caller's array, which is why regFilePath is ByRef. A component install
    ''' always uses the single comp.reg with install path appPath\appName, while a normal install
    ''' takes mode-selected files from the encoded dep rif and installs into _installationDirectory.
    ''' </summary>
    Public Sub getRegFilesAndSetInstallationPath(ByRef regFilePath As String(), ByRef UpdateClass As update)
        Application.DoEvents()
        If MainForm._appInfo.isComponentInstall = True Then
            ReDim regFilePath(0)
            regFilePath(0) = Path.Combine(Application.StartupPath, "comp.reg")
            UpdateClass.setInstallPath(Path.Combine(MainForm._appInfo.appPath, MainForm._appInfo.appName))
        Else
            Dim encodedDS As New DataSet
            getEncodedXMLFile(MainForm._appInfo.depRifPath, encodedDS)
            loadRegPathsFromDepRif(regFilePath, encodedDS)
            UpdateClass.setInstallPath(_installationDirectory)
        End If
    End Sub

    ''' <summary>
    ''' Every numbered step runs inside one Try, so the first exception skips the rest. The catch
    ''' chooses cancelled or error text, and the code after the Try (button swap, finish message,
    ''' sentinel restore) always runs.
    ''' </summary>
    Public Sub updateFiles()
        Dim isn_path As String = MainForm._appInfo.isnPath
        Dim local_isn_path As String = MainForm.getIntendedInstallationPath()
        Dim local_reg_path As String = ""
        Dim regFilePath As String()
        ' Staging folder for changed files; it is deleted only on the cancel path.
        Dim temp_root_path As String = Path.Combine(_installationDirectory, "temp")
        Dim fileChange As Boolean = False
        Dim compInstalls As DataTable = Nothing
        Dim objInstall As New installations
        Dim localRegPaths As New List(Of String)

        Try
            ' Done first so the sentinel stays renamed for the whole run; it is renamed back after
            ' the Try block.
            moveSentinelToTempPath(_sentinelPath, _renameSentinelPath)
            If MainForm._appInfo.appmode <> 0 Then
                local_reg_path = Path.Combine(local_isn_path, objInstall.getFilePathFromISN(isn_path, "mcegold.reg", "-1"))
            Else
                local_reg_path = Path.Combine(local_isn_path, objInstall.getFilePathFromISN(isn_path, "mcs.reg", "-1"))
            End If

            '0. Get List of registry files that will be copied to the local SOLREZOGold directory
            getRegFilesAndSetInstallationPath(regFilePath, UpdateClass)

            '1. Gather and transfer over File Information
            Application.DoEvents()
            ' The window title is replaced with progress text, and the DoEvents calls on either
            ' side let it repaint before the long copy starts.
            Me.Text = "Gathering file information. This may take a few minutes..."
            Application.DoEvents()
            ' Transfer files are copied into the local installation before the file tables are
            ' built, so the later comparison sees them in place.
            Call copyInstallerTransferFiles(isn_path, local_isn_path)
            ' fileChange is set ByRef here and decides both the status header and whether registry
            ' and config files are rewritten.
            Call gatherAndTransferFileInformation(regFilePath, temp_root_path, fileChange, UpdateClass)

            '2. Update Local Reg File Path
            Call updateLocalRegFile(regFilePath, local_isn_path, localRegPaths)

            '3. Create Shortcuts
            Call createShortcuts(statusLabel)

            '4. Call Component Install Procedure
            Call gatherAndInstallComponentInfo(statusLabel, compInstalls)
            
            '5. Set status label
            If _cancel = False Then
                Dim statusString As String = ""
                ' Built from compInstalls, which the component step fills ByRef, and fileChange;
                ' it can name the failing component row.
                statusString = getStatusMessage(compInstalls, fileChange)
                statusLabel.Text = statusString
                Application.DoEvents()

                '6. Update Registry and Uninstall Information
                If fileChange = True Then
                    ' Only runs when files actually changed, so a component-only or no-op run
                    ' leaves the uninstall entry, registry and DSS files untouched.
                    Call updateRegAndConfigFiles(UpdateClass, localRegPaths)
                End If

                ' update cancelation
                MainForm._updateComplete = Me.componentInstallationComplete
            Else
                ' A cancelled run removes the staging folder, which may hold files copied before
                ' the cancel was seen.
                statusLabel.Text = "Cleaning up files ..."
                objInstall.deleteDirectory(temp_root_path, Nothing, Nothing)
                statusLabel.Text = getUpdateOrRepairText(MainForm._appInfo.isRepair)
            End If
        Catch ex As Exception
            ' An exception raised while cancelling is reported as a plain cancellation. Otherwise
            ' the message from the failing step is shown, carrying the "Error 0" or "Error 1"
            ' prefix added by the file and component steps.
            If _cancel = True Then
                statusLabel.Text = getUpdateOrRepairText(MainForm._appInfo.isRepair)
            Else
                statusLabel.Text = getErrorText(MainForm._appInfo.isRepair)
                statusLabel.Text += " - " & Environment.NewLine & ex.Message
            End If

        End Try

        cancelBtn.Visible = False
        closeButton.Visible = True
        ' The close button takes the cancel button's place.
        closeButton.Location = cancelBtn.Location
        ' Adds the closing instruction, which depends on whether component installation completed.
        statusLabel.Text = finishStatusLabelMessage(componentInstallationComplete, statusLabel.Text)
        Application.DoEvents()
        ' Checked first because cancelInstall may already have renamed the directory back; a
        ' failed move is ignored.
        If Directory.Exists(_renameSentinelPath) Then
            Try
                Directory.Move(_renameSentinelPath, _sentinelPath)

            Catch ex As Exception

            End Try
        End If
    End Sub
    Private Sub loadLocalRegFilePaths(ByVal installerRegFilePath() As String, ByRef localRegPaths As List(Of String))

    End Sub
    ''' <summary>
    ''' Runs in order: removes empty folders, updates the ISN file, writes the uninstall entry only
    ''' for a default-directory, non-component install, updates registry entries for the local reg
    ''' files collected earlier, and then stamps SP and SR versions into the DSS file. It works on
    ''' the UpdateClass field.
    ''' </summary>
    Private Sub updateRegAndConfigFiles(ByVal appUpdateClass As update, ByVal localRegPaths As List(Of String))
        Dim modelToFlavorName As String = "-1"
        Dim local_isn_path As String = MainForm.getIntendedInstallationPath()
        Dim objInstall As New installations

        '1. Clean up folder
        cleanUpFolder(_installationDirectory)

        '2. Update ISN Location and modify Uninstall Registry
        UpdateClass.updateIsnFile(MainForm._appInfoFromReg.localIsnPath, MainForm._appInfo.isnPath, True)
        If MainForm._appInfo.userSelectedInstallationDirectory = False Then
            If MainForm._appInfo.isComponentInstall = False Then
                updateUninstallReg()
            End If
        End If

        '3. Update Entries in SOLREZO Reg and Config Files
        If MainForm._appInfo.appmode <> 4 Then
            modelToFlavorName = objInstall.getModelNameFromModelRefID(Path.Combine(Application.StartupPath, "model.def"), MainForm._licenseKeyInfo.ModelId)
        End If
        ' localRegPaths is the list filled by updateLocalRegFile, so only the reg files processed
        ' there are edited.
        UpdateClass.custEditAndUpdateMCEReg(local_isn_path, LocalInstalledMode, MainForm._appInfoFromReg.modelName, localRegPaths)
        Call editSPAndSRVersionInDSS()

    End Sub
    ''' <summary>
    ''' When cancelled, it only clears compInstalled, so the status header begins with "0". Any
    ''' exception is rethrown as a new Exception carrying only the original message after an "Error
    ''' 1 - " prefix, so the original type and stack are not kept.
    ''' </summary>
    Private Sub gatherAndInstallComponentInfo(ByRef appStatusLabel As Label, ByRef compInstalls As DataTable)
        Try
            'Check if cancel flag is false
            If _cancel = False Then
                'if cancel flag is false than install components
                appStatusLabel.Text = "Gathering component information. This may take a few minutes..."

                ' Lets the status label repaint before the component lookup blocks the UI thread.
                Application.DoEvents()

                installComponentInformation(appStatusLabel, compInstalls)
            Else
                'if cancel flag is is set to true
                'return component installation as false.
                compInstalled = False
            End If
        Catch ex As Exception
            Throw New Exception("Error 1 - " & Environment.NewLine & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' All failures are swallowed, so a shortcut problem never stops the update and leaves no
    ''' status message.
    ''' </summary>
    Private Sub createShortcuts(ByRef statusMessageLabel As Label)
        Try
            statusMessageLabel.Text = "Creating Shortcuts. This may take a few minutes..."
            Application.DoEvents()
            'Remove UI.exe, icon, shortcuts 
            removeUiexeAndIcon(MainForm.getIntendedInstallationPath())

            'create shortcuts
            UpdateClass.createProgramShortCuts(MainForm._appInfo.depRifPath, MainForm._appInfo.appmode, MainForm._appInfo.appPath, MainForm._appInfo.appName)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Deletes a fixed-name desktop shortcut and UI.exe under appPath. Both deletes share one Try,
    ''' so an error on the shortcut skips the UI.exe delete, and any error is ignored.
    ''' </summary>
    Private Sub removeUiexeAndIcon(ByVal appPath As String)
        Try
            Dim deskTopPath As String = Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)
            Dim deskTopShortcutPath As String = Path.Combine(deskTopPath, "SOLREZOGold.lnk")
            If File.Exists(deskTopShortcutPath) Then
                File.Delete(deskTopShortcutPath)
            End If
            Dim UIexePath As String = Path.Combine(appPath, "UI.exe")
            If File.Exists(UIexePath) Then
                File.Delete(UIexePath)
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Private Helper Functions"
    ''' <summary>
    ''' Message text switches only on the repair flag; the caller appends the exception message.
    ''' </summary>
    Private Function getErrorText(ByVal isAppRepair As Boolean) As String
        Dim statusString As String = ""
        If isAppRepair = True Then
            statusString = "An error occurred while repairing " & MainForm._appInfo.appName
        Else
            statusString = "An error occurred while updating " & MainForm._appInfo.appName
        End If
        Return statusString
    End Function
    ''' <summary>
    ''' Used both on the cancel path and when an exception occurs after cancelling.
    ''' </summary>
    Private Function getUpdateOrRepairText(ByVal isAppRepair As Boolean) As String
        Dim statusString As String = ""
        If isAppRepair = True Then
            statusString = "Repair Cancelled."
        Else
            statusString = "Update Cancelled."
        End If
        Return statusString
    End Function
    ''' <summary>
    ''' The replacements are case-sensitive and cover the whole string, including the passed-in
    ''' message. For example, on an update "Component repair failed at X" becomes "Component update
    ''' failed at X".
    ''' </summary>
    Private Function finishStatusLabelMessage(ByVal isInstallationComplete As Boolean, ByVal messageString As String) As String
        Dim statusString As String = ""
        '1. Check if component installation complete
        If isInstallationComplete = True Then
            statusString = messageString & Environment.NewLine & "Please click on the ""Finish"" button."
        Else
            statusString = messageString & Environment.NewLine & "Please click on the ""Finish"" button and try the repair again."
        End If

        '2. Update if not repair
        If MainForm._appInfo.isRepair = False Then
            statusString = statusString.Replace("repair", "update")
            statusString = statusString.Replace("Repair", "Update")
        End If
        Return statusString
    End Function
    ''' <summary>
    ''' Builds a two-character header from compInstalled and then fileChange. For example,
    ''' components attempted with no file changes gives "10", which selects the component text,
    ''' while "00" means neither happened.
    ''' </summary>
    Private Function getStatusMessage(ByVal installComponents As DataTable, ByVal fileChange As Boolean) As String
        Dim statusString As String = ""

        '1. Get statusString header
        Dim headerString As String = ""
        If compInstalled = True Then
            headerString += "1"
        Else
            headerString += "0"
        End If
        If fileChange = True Then
            headerString += "1"
        Else
            headerString += "0"
        End If

        '2. Get File and Component information
        statusString = ""
        Select Case headerString
            Case "00"
                statusString = "No repair needed."
            Case "01"
                statusString = "File repair complete."
            Case "10"
                ' Inside "10", componentInstallationComplete separates a successful install from a
                ' failed or interrupted one.
                If componentInstallationComplete Then
                    statusString = "Component repair complete." & Environment.NewLine & _
                           "Some components were installed and may require the computer to" & Environment.NewLine & _
                           "be rebooted to run properly."
                Else
                    ' When the component table exists, the failure text names the row at
                    ' componentIndex as the failing component.
                    If installComponents IsNot Nothing Then
                        If installComponents.Rows.Count >= componentIndex Then
                            statusString = "Component repair failed at " & installComponents.Rows(componentIndex)("name")
                        Else
                            statusString = "Component repair was not completed"
                        End If
                    Else
                        statusString = "Component repair was not completed"
                    End If

                End If
            Case "11"
                statusString = "File repair complete." & Environment.NewLine
                ' For "11", the file line is always present, and only the component line depends
                ' on completion.
                If componentInstallationComplete Then
                    statusString += "Component repair complete." & Environment.NewLine & _
                           "Some components were installed and may require the computer to" & Environment.NewLine & _
                           "be rebooted to run properly."
                Else
                    statusString += "Component repair was not completed."
                End If
        End Select
        ' This is keyed on _mode, whereas finishStatusLabelMessage switches wording on isRepair,
        ' so either check can rewrite the text.
        If _mode = 1 Then
            statusString = statusString.Replace("repair", "update")
            statusString = statusString.Replace("Repair", "Update")
        End If
        Return statusString

    End Function
    ''' <summary>
    ''' Reads the app mode from the registered DSS file and asks the updater for missing components
    ''' from comp.rif. It installs them and records the outcome: return value 1 is success, -1 is a
    ''' missing installation file, and any other value shows the message found for componentIndex in
    ''' comp_error.rif.
    ''' </summary>
    Private Sub installComponentInformation(ByRef appStatusLabel As Label, ByRef installComps As DataTable)
        Dim ret As Integer
        Dim errorCompErrorString As String
        Dim componentInstallFile As String
        Dim compErrorFile As String
        Dim dataPath As String
        Dim reg_path As String = MainForm._appInfoFromReg.localIsnPath
        Dim InstTools As New installations
        Dim appMode As Integer = InstTools.getAppMode(MainForm._appInfoFromReg.dssFilePath)

        componentInstallFile = Path.Combine(Application.StartupPath, "comp.rif")
        compErrorFile = Path.Combine(Application.StartupPath, "comp_error.rif")
        Dim compToBypass() As String
        ' ReDim (2) gives three slots, 0 to 2, for the bypass IDs.
        ReDim compToBypass(2)

        ' The fixed bypass list of 1, 3 and 8 applies only to this special case; otherwise Nothing
        ' is passed and only MainForm._compsToBypass is given as a bypass list.
        If InstTools.isSpecialPSeriesVistaInstall(reg_path) = True Then
            compToBypass(0) = CStr(1)
            compToBypass(1) = CStr(3)
            compToBypass(2) = CStr(8)
        Else
            compToBypass = Nothing
        End If

        Dim solrezoGoldLocalPath As String

        'UPDATE for Repair
        solrezoGoldLocalPath = Path.Combine(_installationDirectory, MainForm._appInfo.appName)

        'Read isnfile and decode it, by default it is not bypassed.
        Dim isnDS As New DataSet
        getEncodedXMLFile(MainForm._appInfo.isnPath, isnDS)

        'Get Components that are missing
        installComps = UpdateClass.getComponentsForInstallation(componentInstallFile, appMode, MainForm._appInfoFromReg.modelName, -1, Me, compToBypass, MainForm._compsToBypass, MainForm)

        ' A Nothing result leaves compInstalled and componentInstallationComplete as they were.
        If installComps IsNot Nothing Then
            If installComps.Rows.Count > 0 Then
                appStatusLabel.Text = "Installing Missing Components. This may take a few minutes..."
                Application.DoEvents()
                Dim dbcPath As String
                'Need to get path from new ISN
                dbcPath = InstTools.getFilePathFromISN(reg_path, "mcegold.dbc", "-1")

                dbcPath = Path.Combine(MainForm.getIntendedInstallationPath(), dbcPath)
                Dim sqlPath As String = MainForm.getIntendedInstallationUtilityPath()
                ' The form's progress bar and status label are handed over so the updater reports
                ' progress per component; componentIndex is used afterwards to identify the
                ' component in failure messages.
                ret = UpdateClass.installComponentsViaDatatable(installComps, sqlPath, dbcPath, componentIndex, installationPB, statusLabel, Me)
                If ret = 1 Then
                    componentInstallationComplete = True
                Else
                    If ret = -1 Then
                        MessageBox.Show("Installation could not be completed." & Environment.NewLine & _
                                        "A file was missing for the " & _
                                        installComps.Rows(componentIndex)("name") & " component", _
                                        "Missing Installation File", _
                                         MessageBoxButtons.OK)
                    Else
                        errorCompErrorString = ""
                        dataPath = ""
                        InstTools.getErrorMessageFromComponentID(compErrorFile, componentIndex, errorCompErrorString, dataPath)
                        If errorCompErrorString <> "" Then
                            MessageBox.Show(errorCompErrorString, dataPath, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        End If
                    End If
                    componentInstallationComplete = False
                End If

                ' Set True for both success and failure, so the status header shows that an
                ' attempt was made, while componentInstallationComplete records the result.
                compInstalled = True
            Else
                compInstalled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Files are staged into tempRootPath only when initializeTables succeeds and reports a
    ''' non-zero update count. They are applied only if no cancel was raised in between, and then
    ''' empty folders are removed. A False from initializeTables leaves fileChange at the caller's
    ''' value. Any exception is rethrown with an "Error 0 - " prefix.
    ''' </summary>
    Private Sub gatherAndTransferFileInformation(ByVal regFilePath() As String, ByVal tempRootPath As String, ByRef fileChange As Boolean, ByRef appUpdateClass As update)
        Dim dataPath As String
        Dim rootPath As String
        Dim index_isn_path As String
        Dim modelToFlavorName As String

        dataPath = Path.Combine(Application.StartupPath, MainForm._appInfo.appName)
        index_isn_path = Path.Combine(dataPath, "index.isn")
        rootPath = Application.StartupPath
        Try

            'initialize tables
            modelToFlavorName = "-1"
            ' Uses non-short-circuit And, so both tests run. For example, appmode 2 passes the
            ' registered model name, while appmode 0 or 4 passes "-1".
            If MainForm._appInfo.appmode <> 4 And MainForm._appInfo.appmode <> 0 Then
                modelToFlavorName = MainForm._appInfoFromReg.modelName
            End If

            If appUpdateClass.initializeTables(MainForm._appInfo.isnPath _
                                  , regFilePath _
                                  , index_isn_path _
                                  , tempRootPath _
                                  , MainForm._appInfoFromReg.localInstallMode _
                                  , Me _
                                  , MainForm._appInfoFromReg.localIsnPath _
                                  , modelToFlavorName) = True Then

                ' Copy and update files
                If appUpdateClass.getUpdateFileCount > 0 Then
                    appUpdateClass.copyToTempFiles(dataPath, rootPath, Me.installationPB, Me.statusLabel, Me)
                    fileChange = True
                Else
                    fileChange = False
                End If

                If Not cancel Then
                    ' The count is checked again so that applying and cleanup only happen when
                    ' something was staged.
                    If appUpdateClass.getUpdateFileCount > 0 Then
                        appUpdateClass.updateFromTempFiles(Me.installationPB, Me.statusLabel, Nothing)
                        cleanUpFolder(MainForm._appInfo.appPath)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Error 0 - " & Environment.NewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies installer transfer files by the row's overwrite value. 0 keeps an existing file, 1
    ''' replaces it, and 2 merges the newer data set into the existing one. An error on one row
    ''' stops the loop and is passed to the caller.
    ''' </summary>
    Public Sub copyInstallerTransferFiles(ByVal isn_path As String, ByVal local_mcegold_path As String)
        Dim isn_ds As New DataSet
        Dim local_path As String
        Dim overwrite_val As Integer
        Dim insData As installations
        Dim isEncoded As Boolean

        insData = New installations
        Try
            getEncodedXMLFile(isn_path, isn_ds)
            ' A missing installer_transfer_files table means nothing is copied and no error is
            ' raised.
            If isn_ds.Tables.Contains("installer_transfer_files") Then
                For Each row As DataRow In isn_ds.Tables("installer_transfer_files").Rows
                    Try
                        overwrite_val = 0
                        ' The source comes from the startup folder by name, and the target is the
                        ' local root plus the row's relative path and name; File.Copy throws if
                        ' that target directory does not exist.
                        Dim sourceFile As String = Path.Combine(Application.StartupPath, row("name"))
                        local_path = Path.Combine(local_mcegold_path, row("path") & Path.DirectorySeparatorChar & row("name"))
                        ' The row's overwrite value is only consulted when the target already
                        ' exists, and a missing target is forced to 1, meaning a plain copy.
                        If File.Exists(local_path) Then
                            overwrite_val = row("overwrite")
                        Else
                            overwrite_val = 1
                        End If

                        Select Case overwrite_val
                            Case 0
                                If Not File.Exists(local_path) Then
                                    File.Copy(sourceFile, local_path, True)
                                    insData.setReadOnly(local_path, False)
                                End If
                            Case 1
                                ' A missing source file is skipped silently in the replace case.
                                If File.Exists(sourceFile) Then
                                    If File.Exists(local_path) Then
                                        ' Read-only is cleared first because File.Copy with
                                        ' overwrite throws UnauthorizedAccessException on a
                                        ' read-only target.
                                        insData.setReadOnly(local_path, False)
                                    End If
                                    File.Copy(sourceFile, local_path, True)
                                    insData.setReadOnly(local_path, False)
                                End If
                            Case 2
                                ' The encoded column may be DBNull, which is treated as False, and
                                ' the same flag is then used for both the new and the old file.
                                If row("encoded") IsNot DBNull.Value Then
                                    isEncoded = row("encoded")
                                Else
                                    isEncoded = False
                                End If

                                insData.updateOldDSWithNewerDS(sourceFile, local_path, isEncoded, isEncoded)
                        End Select
                    Catch ex As Exception
                        ' Throw without an argument rethrows with the original stack, so one
                        ' failing row aborts the remaining rows and the caller's Try.
                        Throw
                    End Try
                Next
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' For each installer reg file, it finds the matching local file via the registered ISN by file
    ''' name, records that local path, fills in an empty basedir, and registers each assembly row
    ''' with addToMCEReg. Errors are swallowed per file, so one bad file does not stop the rest.
    ''' </summary>
    Public Sub updateLocalRegFile(ByVal installerRegFilePath As String(), ByVal localSOLREZOGoldPath As String, ByRef localRegFiles As List(Of String))
        Dim isn_path As String
        Dim insData As installations
        Dim fileInfo As System.IO.FileInfo
        Dim mcegoldRegPath As String
        Dim installerRegDS As DataSet
        Dim localRegDS As DataSet
        Dim txtReg As String

        isn_path = MainForm._appInfoFromReg.localIsnPath
        insData = New installations
        Try

            ' An empty path array means no iterations and an empty localRegFiles.
            For i = 0 To installerRegFilePath.Length - 1
                Try
                installerRegDS = New DataSet
                localRegDS = New DataSet
                fileInfo = New System.IO.FileInfo(installerRegFilePath(i))
                getEncodedXMLFile(installerRegFilePath(i), installerRegDS)

                mcegoldRegPath = insData.getFilePathFromISN(isn_path, fileInfo.Name, "-1")
                mcegoldRegPath = Path.Combine(localSOLREZOGoldPath, mcegoldRegPath)
                ' The path is added before the local file is read, so it stays in the list even if
                ' the reads below fail.
                localRegFiles.Add(mcegoldRegPath)
                getEncodedXMLFile(mcegoldRegPath, localRegDS)

                'Check if the base directory is empty, then correct.
                Try
                    ' A blank row is added when globals is empty so that Rows(0) exists. If
                    ' globals is missing altogether, the inner Try swallows the error and the
                    ' basedir fix is skipped. The file is rewritten only when basedir is empty,
                    ' for example "" becomes localSOLREZOGoldPath and is re-encoded.
                    If localRegDS.Tables("globals").Rows.Count = 0 Then localRegDS.Tables("globals").Rows.Add(localRegDS.Tables("globals").NewRow)
                    If localRegDS.Tables("globals").Rows(0)("basedir").ToString = "" Then
                        localRegDS.Tables("globals").Rows(0)("basedir") = localSOLREZOGoldPath
                        txtReg = localRegDS.GetXml()
                        updater.encoder.WriteEncodedXMLFile(txtReg, mcegoldRegPath)
                    End If
                Catch ex As Exception

                End Try

                Dim serviceRow As DataRow
                For Each serviceRow In installerRegDS.Tables("assembly").Rows
                    Try
                        ' A False result stops processing the remaining assembly rows of this file
                        ' only. An exception on a row is ignored and the loop moves on to the next
                        ' row.
                        If insData.addToMCEReg(mcegoldRegPath, serviceRow("ServiceLocation"), serviceRow("className"), serviceRow("interfaceLocation"), serviceRow("componentName")) = False Then
                            Exit For
                        End If
                    Catch ex As Exception

                    End Try

                Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
    End Sub

    Public Sub updateUninstallReg()
        Dim tempVersion As String
        Dim objInstall As New installations
        Dim appPath = Path.Combine(_installationDirectory, MainForm._appInfo.appName)
        Dim uninstallerPath As String = Path.Combine(appPath, "Utility" & Path.DirectorySeparatorChar & "uninstaller.exe")
        Dim appName As String = MainForm._appInfo.appName

        tempVersion = getUninstallRegistryName()
        objInstall.addToUninstallRegistry(appPath, appName, tempVersion, _updateVersion, uninstallerPath)
    End Sub

    ''' <summary>
    ''' Starts from "&lt;appName&gt; Version &lt;_updateVersion&gt;" and appends Service Pack and SR
    ''' parts. A part is taken from the current install info when its include flag is above -1;
    ''' otherwise it is carried over from the existing uninstall string. For example, with no
    ''' existing entry, isSpIncluded 0, spVersion "2" and isSRIncluded -1, the result is "App
    ''' Version 5.1 Service Pack 2".
    ''' </summary>
    Public Function getUninstallRegistryName() As String
        Dim objInstall As New installations
        Dim uninstallStr As String = ""
        Dim arr() As String
        Dim currVer As String
        Dim index As Integer
        Dim output As String
        Dim outIndex As Integer
        Dim spVersion As String

        currVer = ""
        objInstall.getUninstallReg(MainForm._appInfo.appName, "-1", uninstallStr, "-1", "-1")
        currVer = MainForm._appInfo.appName & " Version " & _updateVersion
        If uninstallStr = "" Then
            If MainForm._appInfo.isSpIncluded > -1 Then
                currVer += " Service Pack " & MainForm._appInfo.spVersion
            End If
            If MainForm._appInfo.isSRIncluded > -1 Then
                currVer += " SR " & MainForm._appInfo.srVersion
            End If
        Else
            'Get "Service Pack "
            spVersion = ""
            spVersion = "Service Pack "
            If uninstallStr.ToLower.Contains("service pack") = True Then
                currVer += " " & spVersion
                If MainForm._appInfo.isSpIncluded > -1 Then
                    currVer += MainForm._appInfo.spVersion
                Else
                    ' Carries over the old value: for an existing "App Version 5 Service Pack 3 SR
                    ' 1", everything through "Service Pack " is removed, and splitting "3 SR 1" on
                    ' spaces gives "3".
                    index = uninstallStr.ToLower.IndexOf(spVersion.ToLower)
                    If index > -1 Then
                        output = uninstallStr.Remove(0, index + spVersion.Length)
                        arr = output.Split(New Char() {" "c})
                        currVer += arr(0)
                    End If
                End If
            Else
                If MainForm._appInfo.isSpIncluded > -1 Then
                    currVer += " " & spVersion & MainForm._appInfo.spVersion
                End If
            End If

            spVersion = "SR "
            ' The spaces around "sr" keep it from matching inside other words. For "App Version 5
            ' SR 4", the text after "SR " is trimmed and split, which gives "4".
            If uninstallStr.ToLower.Contains(" sr ") = True Then
                currVer += " " & spVersion
                If MainForm._appInfo.isSRIncluded > -1 Then
                    currVer += MainForm._appInfo.srVersion
                Else
                    outIndex = uninstallStr.ToLower.IndexOf(spVersion.ToLower)
                    If outIndex > -1 Then
                        output = uninstallStr.Remove(0, outIndex + spVersion.Length).Trim()
                        arr = output.Split(New Char() {" "c})
                        currVer += arr(0)
                    End If
                End If
            Else
                If MainForm._appInfo.isSRIncluded > -1 Then
                    currVer += " " & spVersion & MainForm._appInfo.srVersion
                End If
            End If
        End If

        ' Trim removes the trailing space left when "Service Pack " or "SR " was appended with
        ' nothing after it.
        Return currVer.Trim()
    End Function

#End Region

    ''' <summary>
    ''' _pause is raised before the modal Yes/No dialog and stays raised only when the user
    ''' confirms. Answering No clears both flags, so work continues as before.
    ''' </summary>
    Public Sub cancelInstall()
        _pause = True

        Dim result As Boolean = MessageBox.Show("Do you want to cancel Update?", "Cancel update?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
        If result = True Then
            _cancel = True
            statusLabel.Text = "Canceling update. This may take a few minutes ..."
        Else
            _pause = False
            _cancel = False
        End If

        ' Renames the sentinel back if it is still under its temporary name; updateFiles checks
        ' again at the end, so the rename happens only once.
        If Directory.Exists(_renameSentinelPath) Then
            Try
                Directory.Move(_renameSentinelPath, _sentinelPath)
            Catch ex As Exception

            End Try
        End If


    End Sub

    ''' <summary>
    ''' Recursion is post-order, so children are pruned before their parent is tested. For example,
    ''' empty A\B\C removes C, then B, then A, and the starting folder itself is deleted when it
    ''' ends up empty. Each level has its own Try, so a failure in one subfolder is swallowed there.
    ''' </summary>
    Public Sub cleanUpFolder(ByVal folderPath As String)
        'Recursively get all the folders that have no files and no folders and delete them
        Try
            Dim currDirInfo As New DirectoryInfo(folderPath)
            If currDirInfo.GetDirectories.Length > 0 Then
                For Each subFolder As DirectoryInfo In currDirInfo.GetDirectories()
                    cleanUpFolder(subFolder.FullName)
                Next
            End If

            ' Read-only is cleared before Directory.Delete, which only removes an empty directory.
            If currDirInfo.GetFiles.Length = 0 And currDirInfo.GetDirectories.Length = 0 Then
                Dim dummyDirInfo As DirectoryInfo
                dummyDirInfo = New DirectoryInfo(folderPath)
                'remove read only attribute from folder.
                dummyDirInfo.Attributes = dummyDirInfo.Attributes And Not FileAttributes.ReadOnly
                Directory.Delete(folderPath)
            End If
        Catch ex As Exception
        End Try
    End Sub

#Region "Updating SP And SR version in the DSS file"

    ''' <summary>
    ''' The DSS location comes from setup.isn in the startup folder, resolved against the intended
    ''' installation path. Both edits share one Try, so a failure in the SP edit skips the SR edit,
    ''' and errors are ignored.
    ''' </summary>
    Public Sub editSPAndSRVersionInDSS()
        Dim localDssFilePath As String
        Dim dssFile As String
        Dim isnPath As String = Path.Combine(Application.StartupPath, "setup.isn")
        Dim installTool As New installations

        Try
            Dim local_Reg_path = MainForm.getIntendedInstallationPath()
            dssFile = installTool.getFilePathFromISN(isnPath, "mcegold.dss", "-1")
            localDssFilePath = Path.Combine(local_Reg_path, dssFile)
            installTool.editSPVersionInDSS(localDssFilePath, MainForm._appInfo.spVersion)
            installTool.editSRVersionInDSS(localDssFilePath, MainForm._appInfo.srVersion)

        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
