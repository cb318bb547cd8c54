' Collects what the installer knows about the application it carries and about any copy already on
' the machine. AppInfoLoader fills applicationInfo from the installer's encoded isn file and
' prerequisite paths beside the executable. It then fills appInfoFromRegistry from the uninstall
' registry entry or a folder the user picks, and derives the local .dss, Utility and setup.isn
' paths from that directory. loadBelmemexPath turns registry data into a vendor folder path, and
' applicationInfo derives the intended installation folder and a display name.
Imports System.IO

Public Class applicationInfo

    Public appName As String
    Public appIsnVersion As String
    Public dbVersion As String
    Public isComponentInstall As Boolean
    Public minimumSupportedDB As String
    Public minimumVersionAllowedForUpdate As String
    ''' <summary>
    ''' Read as codes by getApplicationInstallationVersion, as is isSRIncluded: 0 and 1 choose the
    ''' suffix wording, and any other value adds nothing.
    ''' </summary>
    Public isSpIncluded As Integer
    Public isnPath As String
    Public preReqPath As String
    Public spVersion As String
    Public appPath As String
    Public appmode As Integer
    Public dssPath As String
    Public updatePreReqPath As String
    Public licenseKeyPreReqPath As String
    Public isRepair As Boolean
    Public depRifPath As String
    ''' <summary>
    ''' When True, appPath is itself the installation folder instead of its parent.
    ''' </summary>
    Public userSelectedInstallationDirectory As Boolean = False
    Public isSRIncluded As Integer
    Public srVersion As String

    ''' <summary>
    ''' Example: appPath C:\Programs and appName App give C:\Programs\App\Utility, where the update
    ''' code looks for setup.isn.
    ''' </summary>
    Public Function getIntendedInstallationUtilityPath() As String
        Return Path.Combine(getIntendedInstallationPath, "Utility")
    End Function

    Public Function getIntendedInstallationPath() As String

        Dim installationPath As String = Path.Combine(appPath, appName)
        If userSelectedInstallationDirectory Then
            installationPath = appPath
        End If

        Return installationPath

    End Function

    Public Function getApplicationInstallationName() As String

        Dim name As String = appName & " Version " & getApplicationInstallationVersion()
        Return name

    End Function

    ''' <summary>
    ''' Starts from the isn version and appends an SP part, then an SR part, each only when its
    ''' version text is not empty; VB treats Nothing as empty here. Code 0 writes "with SP"/"with
    ''' SR", code 1 just "SP"/"SR". Example: 3.2.10, SP code 0 with version 2, SR code 1 with
    ''' version 4 gives "3.2.10 with SP 2 SR 4".
    ''' </summary>
    Public Function getApplicationInstallationVersion() As String

        Dim version As String = appIsnVersion
        Select Case isSpIncluded

            Case 0
                If spVersion <> "" Then

                    version = version & " with SP " & spVersion

                End If

            Case 1
                If spVersion <> "" Then

                    version = version & " SP " & spVersion

                End If
        End Select
        Select Case isSRIncluded

            Case 0
                If srVersion <> "" Then

                    version = version & " with SR " & srVersion

                End If

            Case 1
                If srVersion <> "" Then

                    version = version & " SR " & srVersion

                End If
        End Select

        Return version

    End Function

End Class

''' <summary>
''' loadAppInfoFromRegistry fills it with empty values and isUpdate False when no installed
''' directory is known.
''' </summary>
Public Class appInfoFromRegistry

    Public displayName As String
    Public version As String
    Public installationDirectory As String
    Public uninstallExePath As String
    Public isUpdate As Boolean
    Public dssFilePath As String
    Public localUtilityPath As String
    Public localIsnPath As String
    Public localInstallMode As Integer
    Public modelName As String
    Public userSelectedInstallationDirectory As Boolean = False

End Class

Public Class AppInfoLoader


    ''' <summary>
    ''' Copies row 0 of the AppInfo table plus the SP and SR details from updater.installations. If
    ''' the file cannot be read or lacks AppInfo, an object with default fields is returned. On an
    ''' exception, the user sees an error box and gets whatever fields were set before the failure.
    ''' </summary>
    Public Function loadAppInfoFromInstallerIsn(ByVal isnPath As String) As applicationInfo

        Dim installationUtils As New updater.installations
        Dim ds As New DataSet
        Dim appInfo As New applicationInfo

        ' These .rif paths always point beside the running executable, whatever folder isnPath is
        ' in.
        Dim preReqPath As String = Path.Combine(Application.StartupPath, "preReq.rif")
        Dim updatePreReqPath As String = Path.Combine(Application.StartupPath, "updatePreReq.rif")
        Dim licenseKeyPreReqPath As String = Path.Combine(Application.StartupPath, "licenseKeyPreReq.rif")
        Dim depRifPath As String = Path.Combine(Application.StartupPath, "dep.rif")

        Try
            If updater.encoder.getEncodedXMLFile(isnPath, ds) Then

                If ds.Tables.Contains("AppInfo") Then

                    appInfo.appName = ds.Tables("AppInfo").Rows(0).Item("name")
                    appInfo.appIsnVersion = ds.Tables("AppInfo").Rows(0).Item("version")
                    appInfo.dbVersion = ds.Tables("AppInfo").Rows(0).Item("db_version")
                    appInfo.isComponentInstall = ds.Tables("AppInfo").Rows(0).Item("component_install")
                    appInfo.minimumSupportedDB = ds.Tables("AppInfo").Rows(0).Item("minimum_supported_db_version")
                    appInfo.minimumVersionAllowedForUpdate = ds.Tables("AppInfo").Rows(0).Item("minimum_supported_mcegold_version")
                    appInfo.isnPath = isnPath
                    appInfo.preReqPath = preReqPath
                    appInfo.updatePreReqPath = updatePreReqPath
                    appInfo.licenseKeyPreReqPath = licenseKeyPreReqPath
                    appInfo.depRifPath = depRifPath
                    appInfo.isRepair = False
                    appInfo.isSpIncluded = installationUtils.isSPIncluded(isnPath)
                    appInfo.spVersion = installationUtils.getSPVersion(isnPath)
                    appInfo.isSRIncluded = installationUtils.isSRIncluded(isnPath)
                    appInfo.srVersion = installationUtils.getSRVersion(isnPath)

                End If

            End If

            Return appInfo

        Catch ex As Exception

            MessageBox.Show("Error Loading AppInfo!", "Error Loading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return appInfo

        End Try


    End Function
    ''' <summary>
    ''' A user-chosen directory is returned unchanged. Otherwise an update cuts the registry
    ''' directory at the last case-insensitive match of belmemexSubPath, and a fresh install starts
    ''' at the system drive's root. Doubled backslashes are then collapsed and belmemexSubPath is
    ''' appended. Example: D:\Apps\ followed by belmemexSubPath and \App is cut to D:\Apps\, and
    ''' belmemexSubPath is appended again.
    ''' </summary>
    Public Function loadBelmemexPath(ByVal appRegInfo As appInfoFromRegistry) As String

        Dim belmemexPath As String
        If appRegInfo.userSelectedInstallationDirectory Then

            belmemexPath = appRegInfo.installationDirectory

        Else

            Dim belmemexSubPath As String = "BelmeMex Corporation"
            Dim installationDir As String = appRegInfo.installationDirectory

            If appRegInfo.isUpdate Then

                '' strip out belmemex corp from the path (in case of update if called)
                Dim intIndexOfBelmemexPathRegistryValue As Integer = installationDir.ToLower.LastIndexOf(belmemexSubPath.ToLower)

                ' When the name is absent, the whole directory is kept and the name is appended to
                ' it.
                If intIndexOfBelmemexPathRegistryValue >= 0 Then

                    installationDir = installationDir.Remove(intIndexOfBelmemexPathRegistryValue, installationDir.Length - intIndexOfBelmemexPathRegistryValue)

                End If
            Else

                ' The root of the system folder's drive, for example
                ' "C:\Windows\System32" becomes "C:\".
                installationDir = Path.GetPathRoot(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System) & Path.DirectorySeparatorChar)

            End If

            '' clean up path (remove double \\ if left over)
            While installationDir.Contains("\\")
                ' The loop repeats until no pair remains; three backslashes collapse to one in two
                ' passes.
                installationDir = installationDir.Replace("\\", "\")
            End While

            '' merge BelmeMex corporation to installation path
            belmemexPath = Path.Combine(installationDir, belmemexSubPath)

        End If

        Return belmemexPath

    End Function
    ''' <summary>
    ''' Only for one app name, compared case-insensitively, is the user asked to accept the registry
    ''' directory or, if none was found, to continue without one. Answering No opens a folder
    ''' picker; a chosen folder replaces the registry result and sets
    ''' userSelectedInstallationDirectory. Other names skip both prompts.
    ''' </summary>
    Public Function loadAppInfoFromRegistry(ByVal app_info As applicationInfo) As appInfoFromRegistry

        Dim installUtils As New updater.installations
        Dim appInfoRegistre As New appInfoFromRegistry
        Dim message As String = ""
        Dim version As String = ""
        Dim displayName As String = ""
        Dim installationDir As String = ""
        Dim uninstallExePath As String = ""

        installUtils.getUninstallReg(app_info.appName, installationDir, displayName, version, uninstallExePath)

        If app_info.appName.ToLower = "mcegold" Then

            If installationDir = "" Then

                message = "The '" & app_info.appName & "' Application was not registered on this machine." & Environment.NewLine & _
                    "The program will go through full installation." & Environment.NewLine & "Would you like to continue (Yes) or select the installed directory(No)?"

            Else

                message = "The '" & app_info.appName & "' Application is installed on : " & Environment.NewLine & _
                   installationDir & Environment.NewLine & "Would you like to use this location?"

            End If

            If MessageBox.Show(message, "Application Status", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then

                Dim fdNudDetails As New System.Windows.Forms.FolderBrowserDialog

                With fdNudDetails

                    .RootFolder = Environment.SpecialFolder.Desktop
                    .Description = "Select the installated '" & app_info.appName & "' directory"
                    ' Cancelling the picker keeps the registry directory, which may be empty.
                    If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        installationDir = .SelectedPath
                        appInfoRegistre.userSelectedInstallationDirectory = True
                    End If

                End With

            End If

        End If

        ' A directory from the registry or the picker marks an update and roots the local paths
        ' there. An empty one gives blank fields, mode 0 and a relative default .dss path.
        If installationDir <> "" Then

            Dim tmp As String = ""

            appInfoRegistre.displayName = displayName
            appInfoRegistre.installationDirectory = installationDir
            appInfoRegistre.uninstallExePath = uninstallExePath
            appInfoRegistre.version = version
            appInfoRegistre.isUpdate = True

            ' The .dss location inside the installation comes from the installer isn when it lists
            ' one; otherwise the UI folder default applies.
            tmp = installUtils.getFilePathFromISN(app_info.isnPath, "mcegold.dss", "-1")

            If tmp = "" Then
                tmp = "UI" & Path.DirectorySeparatorChar & "mcegold.dss"
            End If

            appInfoRegistre.dssFilePath = Path.Combine(installationDir, tmp)
            appInfoRegistre.localIsnPath = Path.Combine(installationDir, "Utility", "setup.isn")
            appInfoRegistre.localUtilityPath = Path.Combine(installationDir, "Utility")
            ' Mode and model name are read from the .dss file of the copy on disk, not from the
            ' installer.
            appInfoRegistre.localInstallMode = installUtils.getAppMode(appInfoRegistre.dssFilePath)
            appInfoRegistre.modelName = installUtils.getModelName(appInfoRegistre.dssFilePath)

        Else

            appInfoRegistre.displayName = ""
            appInfoRegistre.installationDirectory = ""
            appInfoRegistre.uninstallExePath = ""
            appInfoRegistre.version = ""
            appInfoRegistre.isUpdate = False
            appInfoRegistre.dssFilePath = "UI" & Path.DirectorySeparatorChar & "mcegold.dss"
            appInfoRegistre.localUtilityPath = ""
            appInfoRegistre.localIsnPath = ""
            appInfoRegistre.localInstallMode = 0
            appInfoRegistre.modelName = ""

        End If

        Return appInfoRegistre

    End Function

End Class
