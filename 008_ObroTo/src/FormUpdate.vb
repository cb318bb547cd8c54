' Drives the update and uninstall choice screen for an installed application, reading its state
' from the main form's application and registry info. formInitialize must run first: it fills
' _sysPath, which later file deletion and database checks depend on, and it sets the labels for
' update or repair. The update click runs its checks in order: running programs, transfer file
' removal, service stop, then a network database version check. After that it shows the progress
' form modally and restarts the service. The uninstall click runs an external uninstaller and then
' tidies component entries.
Imports System.IO
Imports updater

Public Class FormUpdate
    ''' <summary>
    ''' Owner form whose application info, registry info and completion flag are read throughout; it
    ''' must be assigned before formInitialize or any button click.
    ''' </summary>
    Public MainForm As ObroTo
    ''' <summary>
    ''' Receives the progress form as its current form just before that form is shown, so the
    ''' executor has a form to work with during installation.
    ''' </summary>
    Public updateInstallerExecutor As UpdateInstallationExecutor
    Private _sysPath As String
    Private _updateMode As Integer
    Private _isRemoveMciDLL As Boolean = True
    ''' <summary>
    ''' Mode codes compared with the integer app mode; modes 0 and 3 have no member here and appear
    ''' as literals in isNetwordDbCheckNeeded.
    ''' </summary>
    Enum appModeSelected

        standAlone = 1
        fieldTester = 2
        stationaryTester = 6
        desktop = 4


    End Enum
    ''' <summary>
    ''' Values match the integer action argument of serviceControl: 0 stops the service and 1 starts
    ''' it.
    ''' </summary>
    Enum serviceAction
        stopService = 0
        startService = 1
    End Enum
    ''' <summary>
    ''' Runs the uninstaller and then removes the component entry; the main form closes only in an
    ''' update mode or when the uninstaller has left no data file behind.
    ''' </summary>
    Private Sub uninstallButton_Click(sender As Object, e As EventArgs) Handles uninstallButton.Click

        Dim installL As installations = New installations()
        Dim appPath As String
        Dim args As String = ""
        Dim dssFilePath As String
        Dim appName As String
        Dim appVersion As String
        ' For component installs the uninstaller receives the install path and component name as
        ' quoted key=value pairs, each followed by a space, e.g. pdmapath="C:\App"
        ' component="Tool".
        If MainForm._appInfo.isComponentInstall Then
            args = "pdmapath=""" & MainForm._appInfo.appPath & """ "
            args = args & "component=""" & MainForm._appInfo.appName & """ "
        End If
        appPath = Path.Combine(Application.StartupPath, "uninstaller.exe")
        installL.runExe(appPath, args)

        ' The data file path is read after the uninstaller has run, so the File.Exists test below
        ' sees the state the uninstaller left.
        dssFilePath = MainForm._appInfoFromReg.dssFilePath
        appName = MainForm._appInfo.appName
        appVersion = MainForm._appInfo.appIsnVersion
        If MainForm._appInfo.isComponentInstall Then
            installL.removeComponentName(dssFilePath, appName, appVersion)
        End If

        If MainForm._appinstallationMode = InstallationModeDecider.installationMode.installationUpdate Or MainForm._appinstallationMode = InstallationModeDecider.installationMode.compUpdate Or Not File.Exists(dssFilePath) Then
            MainForm.Close()
        End If

    End Sub

    ''' <summary>
    ''' Deletes MCI.dll under MCEGold\MCIRunM in the application folder when asked; a failed delete
    ''' only shows a message box, and the result is False in every case.
    ''' </summary>
    Public Function removeMciDLL(ByVal removeMCI As Boolean) As Boolean
        '-------removes mci.dll from path 
        If removeMCI Then
            Dim mciPath As String
            Dim errorOccured As Boolean = False
            mciPath = Path.Combine(MainForm._appInfo.appPath, "MCEGold" & Path.DirectorySeparatorChar & "MCIRunM" & _
                                   Path.DirectorySeparatorChar & "MCI.dll")

            Try
                If File.Exists(mciPath) Then
                    File.Delete(mciPath)
                End If

            Catch ex As Exception
                errorOccured = True
                MessageBox.Show("Error removing mci dll failed!", "remove mci failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        '-----end removing mci.dll
        Return False

    End Function

    ''' <summary>
    ''' Deletes each transfer file registered for the current mode and model, and returns True if
    ''' any step throws so the caller can stop the update.
    ''' </summary>
    Public Function removeTransferFiles(ByVal removeMCI As Boolean) As Boolean
        Dim compFilePath As String = Path.Combine(Application.StartupPath, "comp.rif")
        Dim dsComp As DataSet = New DataSet()
        Dim iL As installations = New installations()
        Dim appMode As Integer
        Dim modelName As String
        Dim selectedRow As DataRow
        Dim rowCollection As DataRow()
        Dim modeRowCollection As DataRow()
        Dim filename As String
        Try
            ' comp.rif is decoded into the data set; it is expected to hold a components table and
            ' an installMode table.
            encoder.getEncodedXMLFile(compFilePath, dsComp)
            appMode = iL.getAppMode(_sysPath)
            modelName = iL.getModelName(_sysPath)
            If Not dsComp.Tables("components") Is Nothing Then
                ' Joins the two tables by hand: installMode rows for this mode and model give
                ' Comp_id values, matched against the id of components rows whose command is
                ' transfer_file.
                rowCollection = dsComp.Tables("components").Select("command ='transfer_file'")
                modeRowCollection = dsComp.Tables("installMode").Select("mode ='" & appMode.ToString & "' AND model ='" & modelName & "'")
                For Each selectedRow In modeRowCollection
                    For Each modeRow As DataRow In rowCollection
                        If selectedRow("Comp_id").ToString = modeRow("id").ToString Then
                            filename = Path.Combine(modeRow("destination_folder"), modeRow("file_name"))
                            ' When the placeholder is present the whole path is lowercased before
                            ' the install folder is put in, e.g. "*InstallDirectory*\Data\x.dat"
                            ' becomes "C:\App\data\x.dat" for an install folder of C:\App.
                            If filename.ToLower.Contains("*installdirectory*") Then
                                filename = filename.ToLower.Replace("*installdirectory*", MainForm._appInfo.appPath)
                            End If
                            ' File.Delete does not throw for a missing file, but a bad path or a
                            ' locked file throws, and the catch then returns True.
                            File.Delete(filename)
                        End If
                    Next

                Next
            End If


        Catch ex As Exception
            Return True

        End Try
        Return False
    End Function
    ''' <summary>
    ''' Order matters: running programs are checked first, then transfer files are removed, then the
    ''' service is stopped, and only then is the database checked. Any exception ends the click
    ''' with an error message.
    ''' </summary>
    Private Sub updateButton_Click(sender As Object, e As EventArgs) Handles updateButton.Click
        Try
            ' Returns before anything is changed, so nothing needs to be undone when a blocking
            ' program is open.
            If areProcessesRunning() Then

                Return
            End If
            Dim eL As updater.installations = New updater.installations
            Dim reqFileName As String
            Dim sourceDBVersion As String
            Dim targetDBVersion As String
            Dim appmode As Integer
            Dim modelName As String
            reqFileName = ""
            sourceDBVersion = ""
            targetDBVersion = ""
            appmode = MainForm._appInfo.appmode
            modelName = MainForm._appInfoFromReg.modelName
            ' A failure here also stops before the service is touched, so no restart is needed.
            If removeTransferFiles(True) Then
                Return
            End If
            If appmode = 0 Then
                ' Only app mode 0 stops the service, and only that mode restarts it below.
                serviceControl("BelmeMex Corp. Element79", 0)
            End If
            ' A repair skips the network database check entirely.
            If Not MainForm._appInfo.isRepair Then
                If isNetwordDbCheckNeeded(appmode) Then
                    ' The service was stopped above for mode 0, so it is started again before
                    ' leaving when the user declines.
                    If Not networkDbValidation() Then
                        If appmode = 0 Then
                            serviceControl("BelmeMex Corp. Element79", 1)
                        End If
                        Return
                    End If
                End If

            End If

            Dim updateform As New FormUpdateProg
            ' The executor is given the progress form before formInitialize and ShowDialog, so it
            ' can reach the form while the dialog runs.
            updateInstallerExecutor._currentForm = updateform
            updateform.formInitialize(MainForm, _updateMode)
            updateform.ShowDialog()
            ' _updateComplete is read from the main form after the modal dialog closes; when it is
            ' set, the service is restarted and the whole application is closed.
            If MainForm._updateComplete Then

                If appmode = 0 Then
                    serviceControl("BelmeMex Corp. Element79", 1)
                End If
                MainForm.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Update failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If MainForm._appInfo.appmode = 0 Then
                ' Errors from the restart are swallowed here so that a second failure does not
                ' escape the click handler after the first message.
                Try
                    serviceControl("BelmeMex Corp. Element79", 1)
                Catch
                End Try
            End If
        End Try


    End Sub


    ''' <summary>
    ''' Checks the utility first and then the main program, shows one message for the first one
    ''' found and returns True; False means neither is running.
    ''' </summary>
    Private Function areProcessesRunning() As Boolean
        Dim title As String = "Application Running"
        Dim message As String
        If isProcessRunning("utility") Then

            message = "MCEGold Utility is running. Update will not work with Utility running." & Environment.NewLine & _
                     "Please close the Utility program before running Update."

            MessageBox.Show(message, title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return True
        End If
        If isProcessRunning("mcegold") Then
            message = "MCEGold is running. Update will not work with MCEGold running." & Environment.NewLine & _
                     "Please close the MCEGold before running Update."

            MessageBox.Show(message, title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return True
        End If
        Return False

    End Function
    ''' <summary>
    ''' Loops over the version check until the user's choice ends it. False means abort the update,
    ''' and True means continue, whether the versions matched or the user chose to go on.
    ''' </summary>
    Private Function networkDbValidation() As Boolean
        Dim dbVerificationComplete As Boolean = True
        Dim message As String = ""
        Dim title As String = ""
        Dim iL As installations = New installations()
        Dim isDatabaseCorrect As Boolean = False
        Dim installDBVersion As String = ""
        ' The expected database version comes from setup.isn beside this executable and is read
        ' once, before the loop.
        installDBVersion = iL.getInstallDBVersion(System.IO.Path.Combine(Application.StartupPath, "setup.isn"))
        Do
            ' The flag means "check again": each pass resets it, so a passing check or a Yes
            ' answer leaves it False, which ends the loop and continues the update.
            isDatabaseCorrect = False
            Try
                If Not isMatchingDBVersion(installDBVersion) Then
                    title = "Incompatible Network Database"
                    message = "The database on the network server is incompatible" & Environment.NewLine & "with the database version of this update." & Environment.NewLine & Environment.NewLine & "Please contact your database administrator." & Environment.NewLine & Environment.NewLine & "Do you wish to continue with the update?"
                    If MessageBox.Show(message, title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.No Then
                        Return False
                    End If
                End If
            Catch ex As Exception
                title = "Connection error"
                message = "An error occurred while trying to connect to the server - " & Environment.NewLine & ex.Message & Environment.NewLine & Environment.NewLine & "Please ensure that the computer is connected to the network and" & Environment.NewLine & _
                "the connection information in the MCEGold Utility is correct." & Environment.NewLine & Environment.NewLine & "Cancel - Cancel the database compatibility check" & Environment.NewLine & "Retry - Retry the database compatibility check" & Environment.NewLine
                ' Retry repeats the check. Cancel leads to a second prompt, where Abort ends the
                ' update, Retry checks again and Ignore leaves the loop and continues.
                Select Case MessageBox.Show(message, "Database connection", MessageBoxButtons.RetryCancel)
                    Case DialogResult.Cancel
                        title = "Cancel database check?"
                        message = "The Update MCEGold database version may not be compatible with " & Environment.NewLine & _
                        "the current network database." & Environment.NewLine & "Are you sure you wish to cancel the database check?" & Environment.NewLine & Environment.NewLine & "Abort - Cancel the update" & Environment.NewLine & "Retry - Retry the database compatibility check" & Environment.NewLine & "Ignore - Continue to the update"

                        Select Case MessageBox.Show(message, title, MessageBoxButtons.AbortRetryIgnore)
                            Case DialogResult.Abort

                                Return False
                            Case DialogResult.Retry
                                isDatabaseCorrect = True
                            Case DialogResult.Ignore
                                isDatabaseCorrect = False
                        End Select

                    Case DialogResult.Retry
                        isDatabaseCorrect = True

                End Select


            End Try
        Loop While isDatabaseCorrect
        Return dbVerificationComplete

    End Function
    ''' <summary>
    ''' Returns True for app modes 0, 2, 3, 4 and 6; mode 1 (standAlone) and any other value skip
    ''' the network check, e.g. 6 gives True and 1 gives False.
    ''' </summary>
    Private Function isNetwordDbCheckNeeded(ByVal appmode As Integer) As Boolean
        Dim status As Boolean = False
        Dim supportedAppModes() As Integer = {0, appModeSelected.fieldTester, _
                                              3, appModeSelected.desktop, _
                                              appModeSelected.stationaryTester}
        For count = 0 To supportedAppModes.Length - 1
            If appmode = supportedAppModes(count) Then
                status = True
                Exit For
            End If

        Next
        Return status
    End Function
    Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Finds the service by a case-insensitive name match and blocks the UI thread, polling every
    ''' second, until the service reaches Running or Stopped.
    ''' </summary>
    Private Sub serviceControl(ByVal serviceName As String, ByVal myServiceAction As Integer)
        Dim services() As System.ServiceProcess.ServiceController = _
                System.ServiceProcess.ServiceController.GetServices()

        Select Case myServiceAction

            Case serviceAction.startService
                For Each serviceAll As System.ServiceProcess.ServiceController In services
                    If serviceAll.ServiceName.ToLower = serviceName.ToLower Then
                        ' Only a stopped service is started and only a running one is stopped, so
                        ' a service in a pending state, or one not found, is left as it is.
                        If serviceAll.Status = System.ServiceProcess.ServiceControllerStatus.Stopped Then
                            serviceAll.Start()
                            Do While serviceAll.Status <> System.ServiceProcess.ServiceControllerStatus.Running
                                System.Threading.Thread.Sleep(1000)
                                serviceAll.Refresh()
                            Loop
                        End If
                    End If

                Next
            Case serviceAction.stopService
                For Each serviceAll As System.ServiceProcess.ServiceController In services
                    If serviceAll.ServiceName.ToLower = serviceName.ToLower Then
                        If serviceAll.Status = System.ServiceProcess.ServiceControllerStatus.Running Then
                            serviceAll.Stop()
                            Do While serviceAll.Status <> System.ServiceProcess.ServiceControllerStatus.Stopped
                                System.Threading.Thread.Sleep(1000)
                                serviceAll.Refresh()
                            Loop
                        End If
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Sets _sysPath and overwrites the app mode from it before any button can be used, so
    ''' removeTransferFiles and isMatchingDBVersion see the same source.
    ''' </summary>
    Public Sub formInitialize()
        Dim status As String = ""
        Dim errorMessages As ArrayList = New ArrayList
        Dim iL As installations = New installations()
        Dim isnFilePath As String
        Dim containsSp As Integer
        Dim servicePackVersion As String
        Dim containsSRNumber As Integer
        Dim srVersionNumber As String

        isnFilePath = Path.Combine(MainForm.getIntendedInstallationUtilityPath, "setup.isn")
        _sysPath = getSysPath()
        updateLabel.Text = "Checks for updates for " & MainForm._appInfo.appName
        uninstallLabel.Text = "Removes " & MainForm._appInfo.appName & " from the local system"
        MainForm._appInfo.appmode = iL.getAppMode(_sysPath)
        containsSp = MainForm._appInfo.isSpIncluded
        servicePackVersion = MainForm._appInfo.spVersion
        containsSRNumber = MainForm._appInfo.isSRIncluded
        srVersionNumber = MainForm._appInfo.srVersion

        updateButton.Visible = True

        'J-88   Remove Uninstall for SR/SP Installs (all modes)
        If MainForm._appInfo.isSpIncluded = 1 Or MainForm._appInfo.isSRIncluded = 1 Then
            uninstallButton.Visible = False
            uninstallLabel.Visible = False

        End If

        ' A repair takes the repair texts and also renames the main window; otherwise the label
        ' shows the version that will be installed.
        If MainForm._appInfo.isRepair Then
            setRepairFormText(containsSp, servicePackVersion)
        Else
            updateLabel.Text = "Updates the local " & MainForm._appInfo.appName & " version to " & MainForm.getApplicationInstallationVersion
            updateButton.Text = "Update"
        End If

    End Sub
    ''' <summary>
    ''' Replaces both casings of the word in the main window title, e.g. "Product Update" becomes
    ''' "Product Repair".
    ''' </summary>
    Private Sub setRepairFormText(ByVal containsSP As Integer, ByVal appSpVersion As String)

        updateLabel.Text = "Replaces missing files or components for " & MainForm.getApplicationInstallationName()
        updateButton.Text = "Repair"

        MainForm.Text = MainForm.Text.ToString.Replace("Update", "Repair")
        MainForm.Text = MainForm.Text.ToString.Replace("update", "repair")

    End Sub
    ''' <summary>
    ''' Prefers the data file path from the registry, falls back to msmg0011.sys in the Windows
    ''' system folder, and returns an empty string if neither exists.
    ''' </summary>
    Private Function getSysPath() As String
        Dim userSysPath As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
        Dim sysPath As String = ""

        If File.Exists(MainForm._appInfoFromReg.dssFilePath) Then
            sysPath = MainForm._appInfoFromReg.dssFilePath
        ElseIf File.Exists(Path.Combine(userSysPath, "msmg0011.sys")) Then
            sysPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "msmg0011.sys")
        End If

        Return sysPath

    End Function

    ''' <summary>
    ''' Reads connection data from Req\mcegold.dbc beside the folder of _sysPath and compares the
    ''' db_info version with the given version, part by part. A missing file or missing connection
    ''' data throws to the caller.
    ''' </summary>
    Public Function isMatchingDBVersion(ByVal sourceDBVersion As String) As Boolean

        Dim ds As DataSet = New DataSet()
        Dim reqDir As String
        Dim dbFile As String
        Dim environmentPath As String
        Dim version(0) As String
        Dim query As String
        Dim sqlTasks As belmemex.util.SQLSMO_Interface
        Dim sourceVersion(0) As String
        Dim versionComparison As Boolean
        Dim filters As DataSet
        isMatchingDBVersion = False
        reqDir = Path.Combine(Directory.GetParent(_sysPath).ToString(), "Req")
        dbFile = Path.Combine(reqDir, "mcegold.dbc")
        filters = New DataSet()
        environmentPath = ""
        query = "SELECT * FROM db_info where version_id<>'-1' and version_id<>'0'"
        sqlTasks = New belmemex.util.SQLSMO_Interface()
        Try
            If File.Exists(dbFile) Then
                ds = updater.encoder.getEncodedXMLFileWithUnknownEncoding(dbFile)
                If Not ds Is Nothing Then
                    If ds.Tables("connectionstring").Rows.Count > 0 Then
                        Dim row As DataRow

                        row = ds.Tables("connectionstring").Rows(0)
                        ' A connection of type "2" is accepted as matching without any query.
                        If row("isSQL") = "2" Then
                            Return True
                        End If
                        ' The query helper receives the connection as one colon-joined string:
                        ' userid:password:server:database.
                        environmentPath = row("userid") & ":" & row("password") & ":" & row("server") _
                            & ":" & row("database")
                        row = Nothing
                    Else
                        Throw New Exception("   No connection information found")
                    End If
                    sqlTasks.query(filters, query, environmentPath)
                    If Not filters Is Nothing Then
                        If filters.Tables(0).Columns.Contains("db_version") Then
                            ' Only the first returned row is used. A null or empty version leaves
                            ' the result False, which the caller treats as a mismatch.
                            If Not filters.Tables(0).Rows(0)("db_version") Is DBNull.Value Then
                                If filters.Tables(0).Rows(0)("db_version").ToString <> "" Then
                                    version = filters.Tables(0).Rows(0)("db_version").ToString.Split(".")
                                    sourceVersion = sourceDBVersion.Split(".")
                                    versionComparison = True
                                    ' Parts are compared as text, in order. For example, "5.2.1"
                                    ' against "5.2.1" gives True, while "5.2" against "5.2.1" has
                                    ' a different part count and stays False.
                                    If version.Length = sourceVersion.Length Then
                                        For count = 0 To version.Length - 1
                                            If version(count) <> sourceVersion(count) Then
                                                versionComparison = False
                                                Exit For
                                            End If
                                        Next
                                        isMatchingDBVersion = versionComparison
                                    End If
                                End If

                            End If
                        End If
                    End If

                End If
            Else
                Throw New Exception("   No connection file found")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Compares each process's program name, as returned by the helper, with the given name,
    ''' ignoring case, and stops at the first match.
    ''' </summary>
    Public Function isProcessRunning(ByVal processName As String) As Boolean
        Dim isMCEGoldRunning As Boolean = False
        Dim processes() As Process = Process.GetProcesses()
        For Each p As Process In processes
            If LCase(belmemex.util.General.GetProgramName(p)) = processName.ToLower Then
                isMCEGoldRunning = True
                Exit For

            End If

        Next
        Return isMCEGoldRunning

    End Function

End Class
