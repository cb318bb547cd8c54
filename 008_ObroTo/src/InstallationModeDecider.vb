''' <summary>
''' Sorts a run into one of five installation modes from the application info and the disk, then
''' checks whether that mode may go ahead. getInstallationMode picks the mode and, for components,
''' calls isComponentUpdate to look the component up among those already added.
''' validateInstallationMode then takes the chosen mode with registry data and calls
''' spVersionComparison or checkForComponentInstallationRequirement. Those checks return True to
''' mean blocked and pass the reason back through a ByRef string. A blocked mode shows a message box
''' and ends the whole program with End. Each method builds its own helper objects, so no state is
''' kept between calls.
''' </summary>
Public Class InstallationModeDecider

    Public Enum installationMode
        cleanInstall = 0
        installationUpdate = 1
        compInstallation = 2
        compUpdate = 3
        belmemexEyeInstall = 4
    End Enum
    ''' <summary>
    ''' Named results of compareVersions as this class tests them; only -1, 0 and 2 have names, so
    ''' another result such as 1 matches no named case.
    ''' </summary>
    Public Enum versionComparison
        matching = 0
        newer = -1
        older = 2
    End Enum

    ''' <summary>
    ''' Component installs are decided first and never reach the path checks. For a full application
    ''' the "pdmaeye" test runs before the folder test, so such a path gives belmemexEyeInstall even
    ''' when the appName folder exists. Example: appPath "C:\Apps" with appName "Tool" gives
    ''' installationUpdate only if C:\Apps\Tool exists; an empty appPath gives cleanInstall.
    ''' </summary>
    Public Function getInstallationMode(applicationInfo As applicationInfo) As installationMode

        ' Any exception, including one from isComponentUpdate, is swallowed; the function then
        ' ends with no Return and yields the enum's default 0, cleanInstall.
        Try
            If (applicationInfo.isComponentInstall) Then
                If (isComponentUpdate(applicationInfo, applicationInfo.appPath)) Then
                    Return InstallationModeDecider.installationMode.compUpdate
                Else
                    Return InstallationModeDecider.installationMode.compInstallation
                End If
            Else
                Dim appInstallMode As InstallationModeDecider.installationMode = InstallationModeDecider.installationMode.cleanInstall
                If (applicationInfo.appPath <> "") Then
                    ' ToLower makes the match case-insensitive, and Contains matches the text
                    ' anywhere in the path, parent folders included.
                    If (applicationInfo.appPath.ToLower.Contains("pdmaeye")) Then
                        Return InstallationModeDecider.installationMode.belmemexEyeInstall
                    Else
                        Dim path As String
                        path = System.IO.Path.Combine(applicationInfo.appPath, applicationInfo.appName)
                        If (System.IO.Directory.Exists(path)) Then
                            Return InstallationModeDecider.installationMode.installationUpdate
                        End If
                    End If
                End If
                ' Reached when appPath is empty or the folder is missing; appInstallMode is never
                ' changed from cleanInstall.
                Return appInstallMode
            End If
        Catch ex As Exception

        End Try


    End Function
    ''' <summary>
    ''' Finds the component list file through the "mcegold.dss" entry in the ISN file, joins it onto
    ''' applicationFolder and reads the added names from it. Matching ignores case and surrounding
    ''' spaces, so " Reports" and "reports " are the same component. There is no Try here, so errors
    ''' reach the caller.
    ''' </summary>
    Public Function isComponentUpdate(applicationInfo As applicationInfo, applicationFolder As String) As Boolean
        Dim retVal As Object = False
        Dim isCompAlreadyInstalled As Boolean = False
        Dim inst As New updater.installations
        Dim oldComps As String() = Nothing
        Dim compISN As String = inst.getFilePathFromISN(applicationInfo.isnPath, "mcegold.dss", "-1")
        Dim compFilePath As String = System.IO.Path.Combine(applicationFolder, compISN)
        inst.getAddedComponentNames(compFilePath, oldComps)
        Dim comp_name As String = applicationInfo.appName
        Dim comp_num As Integer
        For comp_num = 0 To oldComps.Length - 1
            If oldComps(comp_num).ToLower.Trim = comp_name.ToLower.Trim Then
                isCompAlreadyInstalled = True
                Exit For
            End If
        Next
        If (isCompAlreadyInstalled = True) Then
            retVal = True
        Else
            retVal = False
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Only installationUpdate and compInstallation are checked; cleanInstall and compUpdate pass
    ''' untouched. A failed check shows its message and runs End, which stops the application at
    ''' once, so control returns to the caller only when the mode is allowed.
    ''' </summary>
    Public Sub validateInstallationMode(installMode As installationMode, applicationInfo As applicationInfo, appInfoReg As appInfoFromRegistry)
        Dim isCompInstallRestricted = False
        Dim inst As New updater.installations
        Dim errorMessage As String = ""

        Select Case installMode
            Case InstallationModeDecider.installationMode.cleanInstall

            Case InstallationModeDecider.installationMode.installationUpdate
                isCompInstallRestricted = False
                ' With a service pack flagged, spVersionComparison must find the ISN version and
                ' the registry version equal, or the update is rejected with its message.
                If (applicationInfo.isSpIncluded = 1) Then
                    isCompInstallRestricted = spVersionComparison(appInfoReg.version, applicationInfo.appName, applicationInfo.isnPath, errorMessage)
                    If (isCompInstallRestricted) Then
                        MessageBox.Show(errorMessage, "Update can't proceed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End
                    End If

                Else
                    ' Without a service pack, a registry version of "0.0.0" stops the update with
                    ' a message asking for the application to be installed first.
                    If appInfoReg.version = "0.0.0" Then
                        errorMessage = "This update is incompatible with the" & Environment.NewLine &
                            applicationInfo.appName & " version installed. Please check to ensure" & Environment.NewLine &
                            "that you have the latest version of " & applicationInfo.appName & Environment.NewLine & Environment.NewLine &
                            "Please try again after " & applicationInfo.appName & " is installed."
                        MessageBox.Show(errorMessage, "Update can't proceed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End
                    End If
                End If

            Case InstallationModeDecider.installationMode.compInstallation
                isCompInstallRestricted = checkForComponentInstallationRequirement(applicationInfo.isnPath, applicationInfo.preReqPath,
                                                                               appInfoReg.dssFilePath, errorMessage)
                If (isCompInstallRestricted) Then
                    MessageBox.Show(errorMessage, "Update can't proceed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End
                End If


            Case InstallationModeDecider.installationMode.compUpdate

        End Select
    End Sub

    ''' <summary>
    ''' Returns True when the component must not be installed and sets installerMessage to the
    ''' reason. The version check and the install-mode check both run, so when both fail the mode
    ''' message overwrites the version message. Any exception also returns True and leaves
    ''' installerMessage as passed in.
    ''' </summary>
    Public Function checkForComponentInstallationRequirement(isnPath As String, preReqPath As String, dssFile As String,
                                                             ByRef installerMessage As String) As Boolean
        Dim component_name As String
        Dim inst As New updater.installations
        Dim encode As New updater.encoder
        Dim mce_gold_prereq_data As New DataSet
        Dim comp_prereq_info As New DataSet
        Dim check_prerequisites As Boolean = True
        Dim return_value As Boolean = False

        Try
            encode.getEncodedXMLFile(isnPath, mce_gold_prereq_data)
            encode.getEncodedXMLFile(preReqPath, comp_prereq_info)
            ' Checks are skipped only when exactly one pre_install_components row has name
            ' 'mcegold' and check_if_installed 'false'; no such row, or two, leaves them on.
            If (comp_prereq_info.Tables("pre_install_components").Select("name='mcegold' AND check_if_installed='false'").Length = 1) Then
                check_prerequisites = False
            End If
            If check_prerequisites = True Then
                Dim currentVersion = inst.getMceGoldVersionFromReg()
                Dim version_compatible = True
                ' "0.0.0" from the registry fails at once. Otherwise a compareVersions result of
                ' -1 or lower rejects the component, while 0 and positive results pass.
                If currentVersion = "0.0.0" Then
                    version_compatible = False
                Else
                    Dim versionToInstall = inst.determineInstallVersion(isnPath)
                    If inst.compareVersions(versionToInstall, currentVersion) <= versionComparison.newer Then
                        version_compatible = False
                    End If
                End If
                If version_compatible = False Then
                    component_name = "Incompatible MCEGold Version"
                    installerMessage = "This component is incompatible with the" & Environment.NewLine &
                                       "MCEGold version installed. Please check to ensure" & Environment.NewLine &
                                       "that you have the latest version of MCEGold" & Environment.NewLine &
                                       Environment.NewLine &
                                       "Please try again after MCEGold is installed."
                    return_value = True
                End If
                If inst.isCompInstallModeMatchingMCEGoldMode(dssFile, isnPath) = False Then
                    Dim appinstallModes As New DataTable
                    Dim messageText As String = ""
                    appinstallModes = inst.getComponentInstallMode(isnPath)
                    ' Adds one line per allowed mode code: 1, 2, 4 and 6 map to names and any
                    ' other code adds nothing. Example: rows with 2 and 6 list "Field Tester" and
                    ' "Stationary Tester".
                    For Each row As DataRow In appinstallModes.Rows
                        Select Case row("mode")
                            Case 1
                                messageText = messageText & "Stand Alone" & Environment.NewLine
                            Case 2
                                messageText = messageText & "Field Tester" & Environment.NewLine
                            Case 4
                                messageText = messageText & "Desktop" & Environment.NewLine
                            Case 6
                                messageText = messageText & "Stationary Tester" & Environment.NewLine
                            Case Else
                        End Select
                    Next
                    component_name = "Incompatible MCEGold Version"
                    installerMessage = "This component is only incompatible with the" & Environment.NewLine &
                                       "following MCEGold versions: " & Environment.NewLine &
                                        messageText & Environment.NewLine &
                                       "Please check to ensure that you have the" & Environment.NewLine &
                                       "correct version of MCEGold." & Environment.NewLine &
                                       Environment.NewLine &
                                       "Please try again after the correct MCEGold" & Environment.NewLine &
                                       "version is installed."
                    return_value = True
                End If
            End If

        Catch ex As Exception
            ' A failure to read either file, or any helper error, counts as blocked, so the caller
            ' stops the install.
            return_value = True
        End Try


        Return return_value
    End Function

    ''' <summary>
    ''' Compares the version read from the ISN file with the installed version passed in. Result 0
    ''' returns False; -1 and 2 set errorMessage and return True; any other value matches no Case,
    ''' so the default False is returned and the update continues.
    ''' </summary>
    Private Function spVersionComparison(version As String, appName As String, isnPath As String, ByRef errorMessage As String) As Boolean
        Dim inst As New updater.installations
        Dim comparison_result As Integer
        Dim return_val As Boolean

        Dim currVersion As String = inst.determineInstallVersion(isnPath)
        comparison_result = inst.compareVersions(currVersion, version)
        Select Case comparison_result
            Case versionComparison.newer
                errorMessage = "This version of " & appName & " is older than the one installed on this machine." & Environment.NewLine &
                               "This Service Pack is intended for " & appName & " " & currVersion & Environment.NewLine &
                               "This Installation will now close."
                return_val = True
            Case versionComparison.matching
                return_val = False
            Case versionComparison.older
                errorMessage = "This version of " & appName & " is newer than the one installed on this machine." & Environment.NewLine &
                               "This Service Pack is intended for " & appName & " " & currVersion & Environment.NewLine & "This Installation will now close."
                return_val = True
        End Select
        Return return_val
    End Function
End Class
