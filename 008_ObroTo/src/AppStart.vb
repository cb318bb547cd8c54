' Runs the checks an installer form needs before installation starts, and ends the program with
' End whenever one of them fails. ProcessPreAppInfoAndRequirements sets the order: decide the
' installation mode, reject a second running instance, read the component bypass list from the
' command line, check the operating system, check pre-uninstall and pre-install components, copy
' transfer folders into the target folder, and then load dbc data unless the mode is
' belmemexEyeInstall. The steps share state through fields of the installer form, such as
' _appInfo, _compsToBypass, _appinstallationMode and _dbcInfo. The helpers read encoded XML files
' into DataSets with updater.encoder.getEncodedXMLFile, and named tables and columns in those
' files drive what they do.
Imports System.Reflection
Imports eacInstaller.DbcXmlElements
Imports ObroTo.InstallationModeDecider
Imports UpdateLogic


Public Class AppStart
    ''' <summary>
    ''' Every step reads its inputs from this form and writes its results back to it.
    ''' </summary>
    Public MainForm As ObroTo
    ''' <summary>
    ''' Holds the mode from InstallationModeDecider until ProcessPreAppInfoAndRequirements copies it
    ''' to the form, after the folders have been copied.
    ''' </summary>
    Public AppinstallationMode As InstallationModeDecider.installationMode
    Public Sub New(ByRef installerForm As ObroTo)
        MainForm = installerForm
    End Sub
    Public Sub ProcessPreAppInfoAndRequirements()
        Dim mode As New InstallationModeDecider
        ' The mode is decided first, so the checks below run in every mode, including
        ' belmemexEyeInstall.
        AppinstallationMode = mode.getInstallationMode(MainForm._appInfo)
        isProcessAlreadyRunning("obroto")
        ' The form's field is passed ByRef, so the helper replaces _compsToBypass directly, either
        ' with a new list or with Nothing.
        getComponentsToBypassFromCommandLine(MainForm._compsToBypass)
        isValidOperatingSystem(MainForm._appInfo)
        ' The requirements function shows its own message before returning False, so this End only
        ' closes the program.
        If Not arePreInstallUninstallRequirementsMet(MainForm._appInfo.preReqPath) Then
            End
        End If
        addInstallerTransferFolders(MainForm._appInfo)
        addRootTransferFolders(MainForm._appInfo)
        MainForm._appinstallationMode = AppinstallationMode
        ' In this mode the code shows a notice and skips validation, update processing and dbc
        ' loading, so _dbcInfo is left unassigned.
        If AppinstallationMode = installationMode.belmemexEyeInstall Then
            MessageBox.Show("PdMAEYE Controller Software is already installed", "BelmeMexEye", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            mode.validateInstallationMode(AppinstallationMode, MainForm._appInfo, MainForm._appInfoFromReg)
            ' Update processing for installationUpdate and compUpdate finishes before the dbc file
            ' is loaded from _appInfoFromReg.
            If AppinstallationMode = installationMode.installationUpdate Or AppinstallationMode = installationMode.compUpdate Then
                Dim appUpdate As New AppStartUpdateLogic(MainForm)
                appUpdate.ProcessPreAppUpdate()
            End If
            Dim dbcloader As New DbcFileLoader
            MainForm._dbcInfo = dbcloader.loadDbcFile(MainForm._appInfoFromReg, MainForm._appMode)

        End If

    End Sub
    Public Function PreAppProcessCheckAndGatherCommandLineArgs(ByRef componentsToByPass As ArrayList, appInfo As applicationInfo, infoFromReg As appInfoFromRegistry) As Boolean
        Dim preAppProcessOkToContinue As Boolean = False
        Dim message As String = ""
        Dim title As String = ""
        ' isProcessAlreadyRunning ends the program itself when it finds another instance, so in
        ' practice this branch only runs when no other copy was found.
        If isProcessAlreadyRunning("obroto") = False Then
            getComponentsToBypassFromCommandLine(MainForm._compsToBypass)
            preAppProcessOkToContinue = True
        Else
            MessageBox.Show("ObroTo is already running. Please close and restart installation")
            End
        End If
        Return preAppProcessOkToContinue
    End Function
    Private Sub isValidOperatingSystem(appInfo As applicationInfo)
        Dim installer As New updater.installations
        Dim supportedOsList As New System.Data.DataSet
        Dim configPath As String = System.IO.Path.Combine(Application.StartupPath, "setup.isn")
        Dim currentOsInfo As String = ""
        Dim operatingSystemList As New ArrayList
        Dim version9PlusOs As String = ""
        Dim chkOsVersion As String = ""
        Dim osFound As Boolean = False
        Try
            ' Appmode values 4 and 0 skip the whole check, which leaves the list of systems empty
            ' and never reads setup.isn.
            If appInfo.appmode = 4 Or appInfo.appmode = 0 Then
                osFound = True
            Else
                currentOsInfo = updater.installations.getOSInformation(True, True)

                If System.IO.File.Exists(configPath) Then
                    If updater.encoder.getEncodedXMLFile(configPath, supportedOsList) Then
                        If supportedOsList.Tables.Contains("permitted_operating_systems") Then
                            Dim rowCount As Integer = 0
                            ' Only the first two dot-separated parts are compared; for example
                            ' "6.1.7601" gives major 6 and minor 1, which matches a row with
                            ' major_version 6 and minor_version 1. Text with no dot makes index 1
                            ' fail, and the catch below then ends the program.
                            Dim currentOsArray() As String = currentOsInfo.Split(".")
                            Dim currentOsMajor As Integer = currentOsArray(0)
                            Dim currentOsMinor As Integer = currentOsArray(1)
                            Dim isnOsMajor As Integer
                            Dim isnOsMinor As Integer
                            For Each dr As DataRow In supportedOsList.Tables("permitted_operating_systems").Rows()
                                isnOsMajor = dr("major_version")
                                isnOsMinor = dr("minor_version")

                                If currentOsMajor = isnOsMajor And currentOsMinor = isnOsMinor Then
                                    osFound = True
                                End If
                                ' Every row's name is collected whether or not it matched, so a
                                ' failure message lists all permitted systems.
                                operatingSystemList.Add(dr("name"))
                            Next

                        End If
                    End If
                End If
            End If
            Dim index As Integer = 0
            Dim count As Integer = operatingSystemList.Count
            Dim msg As String = "This version of MCEGold requires one of the following Operating Systems: "
            ' If setup.isn is missing, cannot be decoded or has no permitted_operating_systems
            ' table, osFound stays False, so the program ends with a message that lists no
            ' systems.
            If Not osFound Then
                For index = 0 To count - 1 Step 1
                    msg = msg + operatingSystemList(index) + "..."
                Next
                MessageBox.Show(msg, "Invalid Operating System", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End
            End If
        Catch ex As Exception
            ' Any exception in this method, such as a failed number conversion, also ends the
            ' program.
            MessageBox.Show("failed validating operating system")
            End
        End Try
    End Sub
    Public Sub addRootTransferFolders(appInfo As applicationInfo)
        Dim isExists As Object = True
        Dim installer As New updater.installations
        Dim addFolder As Boolean
        Dim source As String
        Dim destination As String
        Try
            Dim isnFileDataSet As New DataSet
            updater.encoder.getEncodedXMLFile(appInfo.isnPath, isnFileDataSet)
            If isnFileDataSet.Tables.Contains("root_transfer_folders") Then
                For Each row As DataRow In isnFileDataSet.Tables("root_transfer_folders").Rows
                    ' A failure on one row is passed to the outer handler, which shows a message
                    ' and ends the program.
                    Try
                        addFolder = False
                        ' Root folders come from the parent of the startup folder, while installer
                        ' folders come from the startup folder itself.
                        Dim dirName As String = System.IO.Directory.GetParent(Application.StartupPath).ToString
                        source = System.IO.Path.Combine(dirName, row("name"))
                        ' With path "Config" and name "Data", the destination becomes
                        ' appPath\appName\Config\Data and the source becomes the parent folder's
                        ' Data subfolder.
                        destination = System.IO.Path.Combine(appInfo.appPath, appInfo.appName, row("path") & System.IO.Path.DirectorySeparatorChar & row("name"))
                        ' An existing destination is replaced only when overwrite is exactly "1";
                        ' a missing destination is always created.
                        If System.IO.Directory.Exists(destination) Then
                            'file exists so check overwrite flag
                            If row("overwrite") = "1" Then
                                'true overwite folder
                                addFolder = True
                            End If
                        Else
                            'file doesn't exist so add it
                            addFolder = True
                        End If

                        If addFolder Then
                            ' A missing source folder is skipped without any message, even when
                            ' the row asked for a copy.
                            If System.IO.Directory.Exists(source) Then
                                If System.IO.Directory.Exists(destination) Then
                                    ' The old folder is deleted recursively before copying, so
                                    ' files that exist only in the old copy do not survive an
                                    ' overwrite.
                                    System.IO.Directory.Delete(destination, True)
                                End If
                                installer.copyDirectory(source, destination)
                            End If
                        End If

                    Catch ex As Exception
                        Throw
                    End Try

                Next
            End If
        Catch ex As Exception
            MessageBox.Show("Failed adding Root transfer folders")
            End
        End Try

    End Sub

    Public Sub addInstallerTransferFolders(appInfo As applicationInfo)
        Dim isExists As Object = True
        Dim isnFileDataSet As New DataSet
        Dim installer As New updater.installations
        Dim addFolder As Boolean
        ' The result of decoding is ignored, and the call sits outside the Try; if decoding leaves
        ' no installer_transfer_folders table, nothing is copied.
        updater.encoder.getEncodedXMLFile(appInfo.isnPath, isnFileDataSet)
        Try
            If isnFileDataSet.Tables.Contains("installer_transfer_folders") Then
                For Each row As DataRow In isnFileDataSet.Tables("installer_transfer_folders").Rows
                    Try
                        addFolder = False
                        Dim source As String = System.IO.Path.Combine(Application.StartupPath, row("name"))
                        Dim destination As String = System.IO.Path.Combine(appInfo.appPath, appInfo.appName, row("path") & System.IO.Path.DirectorySeparatorChar & row("name"))
                        If System.IO.Directory.Exists(destination) Then
                            'file exists so check overwrite flag
                            If row("overwrite") = "1" Then
                                'true overwite folder
                                addFolder = True
                            End If
                        Else
                            'file doesn't exist so add it
                            addFolder = True
                        End If

                        If addFolder Then
                            If System.IO.Directory.Exists(source) Then
                                If System.IO.Directory.Exists(destination) Then
                                    System.IO.Directory.Delete(destination, True)
                                End If
                                installer.copyDirectory(source, destination)
                            End If
                        End If
                    Catch ex As Exception
                        Throw
                    End Try
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("Failed adding transfer folders")
            End
        End Try
    End Sub
    Private Function isProcessAlreadyRunning(processName As String) As Boolean
        Dim matchCount As Integer = 0
        Dim isRunning As Boolean = False
        For Each runningProcess As Process In Process.GetProcesses
            ' The current process is in Process.GetProcesses too, so a single match is allowed and
            ' only a second match counts as another instance.
            If LCase(belmemex.util.General.GetProgramName(runningProcess)) = processName.ToLower Then
                matchCount += 1
                ' Comparison ignores case on both sides, so "ObroTo" and
                ' "obroto" count as the same process.
                If matchCount > 1 Then
                    isRunning = True
                    ' End follows straight away, so a caller never gets True back; when the method
                    ' returns, the value is False.
                    MessageBox.Show(processName + " is already running please close and restart", "Already Running", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End

                End If
            End If

        Next
        Return isRunning
    End Function
    Private Sub getComponentsToBypassFromCommandLine(ByRef compsToByPass As ArrayList)
        Try
            ' Starting from Nothing means that a command line with no bypass argument leaves the
            ' form with no list rather than an empty list.
            compsToByPass = Nothing
            Dim arrs() As String

            For Each cmdLineArg In My.Application.CommandLineArgs
                If cmdLineArg.ToString.ToLower.StartsWith("component_bypass=") Then
                    ' Only the text between the first and second "=" is kept, split on ";";
                    ' "component_bypass=A;B" gives A and B, and "component_bypass=" gives one
                    ' empty entry.
                    arrs = cmdLineArg.ToString.Split("=")(1).Split(";")

                    If compsToByPass Is Nothing Then
                        compsToByPass = New ArrayList
                    End If
                    For arr As Integer = 0 To arrs.Length - 1
                        compsToByPass.Add(arrs(arr))
                    Next
                Else
                    ' Any later argument without the prefix throws away the list built so far, so
                    ' "component_bypass=A" followed by "/quiet" ends with Nothing.
                    compsToByPass = Nothing
                End If
            Next
        Catch ex As Exception
            compsToByPass = Nothing
        End Try

    End Sub
    Public Function arePreInstallUninstallRequirementsMet(preReqPath As String) As Boolean
        Dim requirementsMet As Boolean = True
        Dim currentRow As DataRow
        Dim messageHeader As String = ""
        Dim messageBody As String = ""
        Dim installerMethodInformation As MethodInfo
        Dim installer As New updater.installations
        Dim methodParameters As Integer = 0
        Dim encodedPreReqDataSet As New DataSet
        ' A missing prerequisite file means there is nothing to check, so the function returns
        ' True.
        If System.IO.File.Exists(preReqPath) Then
            Try
                updater.encoder.getEncodedXMLFile(preReqPath, encodedPreReqDataSet)
                ' The new column has no data type, so the Booleans stored in it become strings,
                ' and the Select filters below depend on the DataTable's default case-insensitive
                ' comparison to match "True" or "False".
                Dim col As DataColumn = New DataColumn("isInstalled")
                encodedPreReqDataSet.Tables("pre_uninstall_components").Columns.Add(col)
                encodedPreReqDataSet.Tables("pre_uninstall_components").AcceptChanges()
                For Each currentRow In encodedPreReqDataSet.Tables("pre_uninstall_components").Rows
                    If CBool(currentRow("check_if_installed")) Then
                        ' is_installed_call names a public method on updater.installations; if no
                        ' such method exists, the component is treated as not installed.
                        installerMethodInformation = installer.GetType.GetMethod(currentRow("is_installed_call"))
                        Dim returnValue As Object
                        If installerMethodInformation Is Nothing Then
                            returnValue = False
                        Else
                            Dim methodParams() As String = currentRow("is_installed_call_parameters").ToString().Split(New Char() {";"c})

                            ' An empty parameters field splits into one empty string, so the
                            ' method is then called with no arguments; otherwise each ";" part is
                            ' passed as a string argument.
                            If methodParams.Length = 1 And methodParams(0) = "" Then
                                returnValue = installerMethodInformation.Invoke(installer, Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.SuppressChangeType, Nothing, Nothing, Nothing)
                            Else
                                returnValue = installerMethodInformation.Invoke(installer, Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.SuppressChangeType, Nothing, methodParams, Nothing)
                            End If

                        End If
                        ' For uninstall rows, a component that is still installed blocks the
                        ' installation.
                        If CBool(returnValue) Then
                            requirementsMet = False
                        End If
                        ' Rows with check_if_installed false leave isInstalled null, so neither
                        ' filter below matches them.
                        currentRow("isInstalled") = returnValue
                    End If
                Next

                'pre-install check
                col = New DataColumn("isInstalled")
                encodedPreReqDataSet.Tables("pre_install_components").Columns.Add(col)
                encodedPreReqDataSet.Tables("pre_install_components").AcceptChanges()

                For Each currentRow In encodedPreReqDataSet.Tables("pre_install_components").Rows
                    If CBool(currentRow("check_if_installed")) Then
                        installerMethodInformation = installer.GetType.GetMethod(currentRow("is_installed_call"))
                        Dim returnValue As Object
                        If installerMethodInformation Is Nothing Then
                            returnValue = False
                        Else
                            Dim methodParams() As String = currentRow("is_installed_call_parameters").ToString().Split(New Char() {";"c})

                            If methodParams.Length = 1 And methodParams(0) = "" Then
                                returnValue = installerMethodInformation.Invoke(installer, Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.SuppressChangeType, Nothing, Nothing, Nothing)
                            Else
                                returnValue = installerMethodInformation.Invoke(installer, Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.SuppressChangeType, Nothing, methodParams, Nothing)
                            End If

                        End If

                        ' For install rows the rule is reversed: a component that is missing
                        ' blocks the installation.
                        If Not returnValue Then
                            requirementsMet = False

                        End If
                        currentRow("isInstalled") = returnValue
                    End If
                Next
                If requirementsMet = False Then
                    ' These selections gather the failing rows from both tables for the message.
                    Dim filteredItems() As DataRow = encodedPreReqDataSet.Tables("pre_install_components").Select("isInstalled='false'")
                    Dim removalItems() As DataRow = encodedPreReqDataSet.Tables("pre_uninstall_components").Select("isInstalled='true'")
                    ' With more than one failing row, a combined list is built; for example, one
                    ' installed uninstall component and two missing install components give the
                    ' header "Prerequisite components failed" and both lists.
                    If (removalItems.Length + filteredItems.Length) > 1 Then
                        If removalItems.Length > 0 Then
                            messageHeader = "Uninstall components listed"
                            messageBody = "The following components were found : " & Environment.NewLine
                            For index = 0 To removalItems.Length - 1 Step 1
                                messageBody &= ControlChars.Tab & "- " & removalItems(index)("name") & Environment.NewLine
                            Next
                            messageBody = messageBody & "Please uninstall them and try again." & Environment.NewLine
                        End If
                        If filteredItems.Length > 0 Then
                            If removalItems.Length > 0 Then
                                messageHeader = "Prerequisite components failed"
                                messageBody = messageBody & Environment.NewLine & "The following components were not found : " & Environment.NewLine
                            Else
                                messageHeader = "Install components listed"
                                messageBody = "The following components were not found : " & Environment.NewLine

                            End If

                            For index = 0 To filteredItems.Length - 1 Step 1
                                messageBody &= ControlChars.Tab & "- " & filteredItems(index)("name") & Environment.NewLine
                            Next
                            messageBody = messageBody & "Please install them and try again." & Environment.NewLine
                        End If
                    Else
                        ' Exactly one row failed here, so that row's own message_header and
                        ' message_body are shown, and an uninstall row takes priority.
                        If removalItems.Length > 0 Then
                            messageHeader = removalItems(0)("message_header")
                            messageBody = removalItems(0)("message_body") & Environment.NewLine
                        Else
                            messageHeader = filteredItems(0)("message_header")
                            messageBody = filteredItems(0)("message_body") & Environment.NewLine
                        End If

                    End If
                    ' The message is only shown here; the caller ends the program on False.
                    MessageBox.Show(messageBody, messageHeader, MessageBoxButtons.OK, MessageBoxIcon.Error)

                End If

            Catch ex As Exception
                ' A missing table or a failed conversion reaches this catch, which shows the error
                ' and ends the program.
                messageHeader = "Pre-Requirements Error"
                messageBody = "An error occurred while trying to retrieve prequisite date : " & Environment.NewLine & ex.Message & "This program will now close"
                MessageBox.Show(messageBody, messageHeader, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End
                requirementsMet = False
            End Try
        End If
        Return requirementsMet
    End Function

End Class
