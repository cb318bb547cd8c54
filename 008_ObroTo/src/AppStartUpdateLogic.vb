' Runs the checks an installer form makes before it updates an existing installation, and halts
' the whole process with a message box when a check fails. ProcessPreAppUpdate drives the
' sequence. It first compares the installed version against the minimum that the running setup
' supports. It then stores the application mode and a repair-or-update decision on the form's
' shared applicationInfo. Finally it reads a prerequisites XML file whose rows name methods,
' invoked by reflection, that detect components which must be uninstalled first. The repair
' decision comes from comparing installed and media versions of the product and of its service
' pack or SR, and failures end the process with End rather than returning an error to the caller.
Imports System.IO
Imports System.Reflection
Imports updater

Public Class AppStartUpdateLogic
    ''' <summary>
    ''' The installer form whose _appInfo and _appInfoFromReg objects every check reads; _appInfo
    ''' also receives appmode and isRepair here.
    ''' </summary>
    Public MainForm As ObroTo

    Public Sub New(ByRef installerForm As ObroTo)
        Me.MainForm = installerForm
    End Sub

    ''' <summary>
    ''' Order matters: the minimum-version check may end the process before anything is written, and
    ''' appmode and isRepair must be stored before areUninstallRequirementsMet, which reads both to
    ''' decide which prerequisite rows apply.
    ''' </summary>
    Public Sub ProcessPreAppUpdate()
        'update sequence
        '1. Get whether a service pack/device driver/software release in the media
        '2. If a service pack/device driver/software release exists, validate if relevant
        '3. Create uninstall preparation code based on settings from the Uninstall preparation xml

        Dim localInstallation = New updater.installations
        Dim modelName As String = ""
        isMeetsMinmumUpdateRequirements(MainForm._appInfo)

        ' The stored mode later selects a mode_N column of the prerequisites file, so appmode 2
        ' reads column mode_2.
        MainForm._appInfo.appmode = localInstallation.getAppMode(MainForm._appInfoFromReg.dssFilePath)
        ' Stays False when neither the SR flag nor the service pack flag equals 1.
        MainForm._appInfo.isRepair = validateAndGetUpdateType(MainForm._appInfo)
        modelName = localInstallation.getModelName(MainForm._appInfoFromReg.dssFilePath)
        ' The model name is substituted into reflection call arguments there.
        areUninstallRequirementsMet(MainForm._appInfo, MainForm._appInfoFromReg, modelName)
    End Sub

    ''' <summary>
    ''' Ends the process with a message when the installed version is not updatable, and returns
    ''' normally otherwise.
    ''' </summary>
    Private Sub isMeetsMinmumUpdateRequirements(ByVal app_info As applicationInfo)
        If isVersionUpdatable(app_info) = False Then
            MessageBox.Show("The version of MCEGold you are attempting to update is too old for this installation.Please contact BelmeMex Tech Support for futher assistance")
            End
        End If
    End Sub

    ''' <summary>
    ''' Returns True unless the installed AppInfo version compares below the minimum supported
    ''' version in the running setup's file, or any step throws, so a missing file, table, row or
    ''' column also counts as not updatable.
    ''' </summary>
    Private Function isVersionUpdatable(ByVal app_info As applicationInfo) As Boolean
        isVersionUpdatable = True
        Dim installLocalIsn As String = app_info.appPath
        Dim appInstallationUtilityPath As String = MainForm.getIntendedInstallationUtilityPath
        ' setupIsnPath is the copy in the installed utility folder, and ourWorkingIsnPath is the
        ' one beside the running executable.
        Dim setupIsnPath As String = IO.Path.Combine(appInstallationUtilityPath, "setup.isn")
        Dim ourWorkingIsnPath As String = IO.Path.Combine(Application.StartupPath, "setup.isn")
        Dim currentSetupIsn As New DataSet
        Dim updatedSetupIsn As New DataSet

        Try
            getEncodedXMLFile(setupIsnPath, currentSetupIsn)
            getEncodedXMLFile(ourWorkingIsnPath, updatedSetupIsn)

            ' Row 0 of each AppInfo table is read as the single record; an empty table throws and
            ' is caught as not updatable.
            Dim fileInstalledLocallyVersion As String = currentSetupIsn.Tables("AppInfo").Rows(0).Item("version")
            Dim minimumSupported As String = updatedSetupIsn.Tables("AppInfo").Rows(0).Item("minimum_supported_mcegold_version")
            Dim versionChecker As New updater.installations
            ' A negative result means the installed version ranks below the minimum; equal or
            ' higher versions fall through to the default True.
            If versionChecker.compareVersions(fileInstalledLocallyVersion, minimumSupported) < 0 Then
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' SR takes precedence, so when both flags are 1 only the SR comparison runs. With neither flag
    ''' equal to 1 the function ends without a Return and yields the Boolean default False.
    ''' </summary>
    Function validateAndGetUpdateType(ByRef appInfo As applicationInfo) As Boolean
        If appInfo.isSRIncluded = 1 Then
            'check if this is a repair or an update
            Return getRepairModeBasedOnSR()
        ElseIf appInfo.isSpIncluded = 1 Then
            'check if this is a repair or an update
            Return getRepairModeBasedOnSP()
        End If
    End Function

    ''' <summary>
    ''' Returns True (repair) when the installed product version equals the media's and the
    ''' installed pack matches the media's pack; a newer installation ends the process, and an older
    ''' pack returns False so the run proceeds as an update. Example: installed 5.1 against media
    ''' 5.1, and installed pack 2 against media pack 2, gives compareVersions 0 twice and a repair.
    ''' </summary>
    Function getRepairModeBasedOnSP() As Boolean
        getRepairModeBasedOnSP = False
        Dim thisinstallation As New updater.installations

        Dim installed_Version As String = thisinstallation.determineInstallVersion(MainForm._appInfoFromReg.localIsnPath)
        Dim SPFlag As Integer = MainForm._appInfo.isSpIncluded
        Dim SPVersion = MainForm._appInfo.spVersion
        Dim isSpInst As Integer = thisinstallation.isSPIncluded(MainForm._appInfoFromReg.localIsnPath)
        Dim SPInstVersion = thisinstallation.getSPVersion(MainForm._appInfoFromReg.localIsnPath)
        Dim isVersionSame As Integer = thisinstallation.compareVersions(installed_Version, MainForm._appInfo.appIsnVersion) 'comparing different versions 

        ' Case -1 is an older installed product: with SPFlag 1 the pack targets a version that is
        ' not installed, so the process ends; with any other flag the function returns False.
        Select Case isVersionSame
            Case -1
                If SPFlag = 1 Then
                    Dim msg As String = "This service pack is intended for  " & MainForm._appInfo.appName & " " & _
                                            MainForm._appInfo.appIsnVersion & ". Please check your installed version."
                    MessageBox.Show(msg, "Install", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End
                End If

            Case 0
                Select Case SPFlag
                    ' SPFlag -1 is treated as media without a pack, so the run is a repair. In the
                    ' test below True compares as -1, so execution continues only when the
                    ' installed pack flag is -1; any other value shows the newer-installation
                    ' message and ends.
                    Case -1
                        'no release while performing repair, file in the repair mode
                        getRepairModeBasedOnSP = True 'file in the repair mode

                        If isSpInst = True Then
                        Else
                            Dim msg As String = "This installation version on this computer is more recent than the one on this installation disk." & Environment.NewLine
                            msg &= "This utility cannot be used to configure " & MainForm._appInfo.appName & "." & Environment.NewLine & "Please use the installation disk that came with the newer installation."
                            MessageBox.Show(msg, "Install", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End
                        End If

                    Case 0
                        ' An installed pack flag of -1 leaves the result False; otherwise the
                        ' installed pack version is compared with the media's: lower keeps False,
                        ' equal means repair, and higher ends the process.
                        If isSpInst = -1 Then
                        Else
                            Select Case thisinstallation.compareVersions(SPInstVersion, SPVersion)
                                Case -1
                                Case 0
                                    getRepairModeBasedOnSP = True 'file in the repair mode
                                Case 1
                                    Dim msg As String = "This installation version on this computer is more recent than the one on this installation disk." & Environment.NewLine
                                    msg &= "This utility cannot be used to configure " & MainForm._appInfo.appName & "." & Environment.NewLine & "Please use the installation disk that came with the newer installation."
                                    MessageBox.Show(msg, "Install", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End
                            End Select

                        End If

                    Case 1
                        ' Same decision as flag 0 above.
                        If isSpInst = -1 Then
                        Else
                            Select Case thisinstallation.compareVersions(SPInstVersion, SPVersion)
                                Case -1
                                Case 0
                                    getRepairModeBasedOnSP = True 'file in the repair mode
                                Case 1
                                    Dim msg As String = "This installation version on this computer is more recent than the one on this installation disk." & Environment.NewLine
                                    msg &= "This utility cannot be used to configure " & MainForm._appInfo.appName & "." & Environment.NewLine & "Please use the installation disk that came with the newer installation."
                                    MessageBox.Show(msg, "Install", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End
                            End Select


                        End If

                End Select

            ' The installed product is newer than the media's, so this disk cannot configure it
            ' and the process ends.
            Case 1
                Dim msg As String = "This installation version on this computer is more recent than the one on this installation disk." & Environment.NewLine
                msg &= "This utility cannot be used to configure " & MainForm._appInfo.appName & "." & Environment.NewLine & "Please use the installation disk that came with the newer installation."
                MessageBox.Show(msg, "Install", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End
        End Select

    End Function

    ''' <summary>
    ''' Mirrors getRepairModeBasedOnSP branch for branch, using the SR flag, the SR version and the
    ''' installed SR data in place of the service pack ones, so a change to the decision table
    ''' belongs in both.
    ''' </summary>
    Function getRepairModeBasedOnSR() As Boolean
        getRepairModeBasedOnSR = False
        Dim thisinstallation As New updater.installations

        Dim installed_Version As String = thisinstallation.determineInstallVersion(MainForm._appInfoFromReg.localIsnPath)
        Dim SRFlag As Integer = MainForm._appInfo.isSRIncluded
        Dim SRVersion = MainForm._appInfo.srVersion
        Dim isSrInst As Integer = thisinstallation.isSRIncluded(MainForm._appInfoFromReg.localIsnPath)
        Dim SRInstVersion = thisinstallation.getSRVersion(MainForm._appInfoFromReg.localIsnPath)
        Dim isVersionSame As Integer = thisinstallation.compareVersions(installed_Version, MainForm._appInfo.appIsnVersion) 'comparing different versions 

        Select Case isVersionSame
            Case -1
                If SRFlag = 1 Then
                    Dim msg As String = "This SR is intended for  " & MainForm._appInfo.appName & " " & _
                                            MainForm._appInfo.appIsnVersion & ". Please check your installed version."
                    MessageBox.Show(msg, "Install", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End
                End If

            Case 0
                Select Case SRFlag
                    Case -1
                        'no release while performing repair, file in the repair mode
                        getRepairModeBasedOnSR = True 'file in the repair mode

                        ' As in the service pack version, True compares as -1 here.
                        If isSrInst = True Then
                        Else
                            Dim msg As String = "This installation version on this computer is more recent than the one on this installation disk." & Environment.NewLine
                            msg &= "This utility cannot be used to configure " & MainForm._appInfo.appName & "." & Environment.NewLine & "Please use the installation disk that came with the newer installation."
                            MessageBox.Show(msg, "Install", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End
                        End If

                    Case 0
                        If isSrInst = -1 Then
                        Else
                            Select Case thisinstallation.compareVersions(SRInstVersion, SRVersion)
                                Case -1
                                Case 0
                                    getRepairModeBasedOnSR = True 'file in the repair mode
                                Case 1
                                    Dim msg As String = "This installation version on this computer is more recent than the one on this installation disk." & Environment.NewLine
                                    msg &= "This utility cannot be used to configure " & MainForm._appInfo.appName & "." & Environment.NewLine & "Please use the installation disk that came with the newer installation."
                                    MessageBox.Show(msg, "Install", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End
                            End Select

                        End If

                    Case 1
                        If isSrInst = -1 Then
                        Else
                            Select Case thisinstallation.compareVersions(SRInstVersion, SRVersion)
                                Case -1
                                Case 0
                                    getRepairModeBasedOnSR = True 'file in the repair mode
                                Case 1
                                    Dim msg As String = "This installation version on this computer is more recent than the one on this installation disk." & Environment.NewLine
                                    msg &= "This utility cannot be used to configure " & MainForm._appInfo.appName & "." & Environment.NewLine & "Please use the installation disk that came with the newer installation."
                                    MessageBox.Show(msg, "Install", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End
                            End Select


                        End If

                End Select

            Case 1
                Dim msg As String = "This installation version on this computer is more recent than the one on this installation disk." & Environment.NewLine
                msg &= "This utility cannot be used to configure " & MainForm._appInfo.appName & "." & Environment.NewLine & "Please use the installation disk that came with the newer installation."
                MessageBox.Show(msg, "Install", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End
        End Select

    End Function

    ''' <summary>
    ''' Does nothing when the prerequisites file is absent. Otherwise each row of
    ''' pre_uninstall_components may name a method of this class to call by reflection; any call
    ''' that returns True marks that component as installed and blocks the update, and any exception
    ''' while loading or invoking ends the process with the error text.
    ''' </summary>
    Sub areUninstallRequirementsMet(ByVal appInfo As applicationInfo, ByVal refInfo As appInfoFromRegistry, ByVal modelName As String)
        Dim canUpdate As Boolean = True
        Dim msg As String = ""
        Dim header As String = ""
        Dim invokedMethod As MethodInfo
        Dim invoke_OK As Object
        Dim preUninstall_dataset As New DataSet

        Dim methodArguments() As String
        If File.Exists(appInfo.updatePreReqPath) = True Then
            Try
                getEncodedXMLFile(appInfo.updatePreReqPath, preUninstall_dataset)
                ' isInstalled is added at run time and filled only for rows whose check actually
                ' ran; the Select below relies on it.
                Dim ver_column As New DataColumn("isInstalled")
                preUninstall_dataset.Tables("pre_uninstall_components").Columns.Add(ver_column)
                preUninstall_dataset.Tables("pre_uninstall_components").AcceptChanges()

                Dim update_its As Boolean
                For Each row As DataRow In preUninstall_dataset.Tables("pre_uninstall_components").Rows
                    update_its = False
                    Dim checkForRow As Boolean = True

                    ' A row applies when its mode_<appmode> column is nonzero, except that on a
                    ' repair, rows with check_on_repair False are skipped. Example: appmode 3 with
                    ' mode_3 = 1 on an update sets update_its True.
                    Dim str As String = "mode_" & appInfo.appmode.ToString
                    If appInfo.isRepair = True And row.Item("check_on_repair") = False Then checkForRow = False
                    If (row.Item(str) <> 0) And checkForRow = True Then update_its = True

                    If row.Item("check_if_installed") And update_its = True Then
                        ' Type.GetMethod with only a name searches public members, so the named
                        ' check must be a public method of this class; an unknown name counts as
                        ' not installed rather than as an error.
                        invokedMethod = Me.GetType.GetMethod(row.Item("is_installed_call"))
                        If invokedMethod Is Nothing Then
                            invoke_OK = False
                        Else
                            ' Arguments are semicolon-separated strings, so the target must accept
                            ' that many String parameters. An argument containing *getmodelname*
                            ' in any case is lowercased as a whole before the model name is
                            ' inserted, e.g. "Key_*GetModelName*" with model "X1" becomes
                            ' "key_X1".
                            methodArguments = row.Item("is_installed_call_parameters").ToString.Split(";"c)
                            For i As Integer = 0 To methodArguments.Length - 1
                                If methodArguments(i).ToLower.Contains("*getmodelname*") Then
                                    methodArguments(i) = methodArguments(i).ToLower.Replace("*getmodelname*", modelName)
                                End If
                            Next

                            ' An empty parameter string splits into one empty element, which is
                            ' taken to mean the method takes no arguments.
                            If methodArguments.Length = 1 And methodArguments(0) = "" Then
                                invoke_OK = invokedMethod.Invoke(Me, Nothing)
                            Else
                                invoke_OK = invokedMethod.Invoke(Me, methodArguments)
                            End If
                        End If

                        ' CBool throws if the method returns something that cannot convert to
                        ' Boolean, which lands in the Catch below; Nothing converts to False.
                        If CBool(invoke_OK) Then
                            canUpdate = False
                        End If
                        row.Item("isInstalled") = invoke_OK
                    End If
                Next

                If canUpdate = False Then
                    Dim installedModules() As DataRow = preUninstall_dataset.Tables("pre_uninstall_components").Select("isInstalled='true'")
                    ' Example: two rows whose calls returned True are both listed by name in one
                    ' dialog, while exactly one such row shows that row's own message_header and
                    ' message_body instead.
                    If installedModules.Length > 1 Then
                        If installedModules.Length > 0 Then
                            header = "Uninstall components listed"
                            msg = "The following components were found : " & Environment.NewLine

                            For i As Integer = 0 To installedModules.Length - 1
                                msg &= vbTab & "- " & installedModules(i).Item("name") & Environment.NewLine
                            Next
                            msg &= "Please uninstall them and try again." & Environment.NewLine

                            MessageBox.Show(msg, header, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End
                        End If
                    Else
                        If installedModules.Length > 0 Then
                            header = installedModules(0).Item("message_header")
                            msg = installedModules(0).Item("message_body") & Environment.NewLine
                            MessageBox.Show(msg, header, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End
                        End If

                    End If

                End If
            Catch ex As Exception
                ' Any failure in this block, including a missing table or column in the
                ' prerequisites file, ends the process instead of letting the update continue.
                header = "Pre-Requirements Error"
                msg = "An error occurred while trying to retrieve prequisite date : " & Environment.NewLine & ex.Message & "This program will now close"
                MessageBox.Show(msg, header, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End
            End Try
        End If
    End Sub

    Enum updateType
        repair = 0
        update = 1
    End Enum

End Class
