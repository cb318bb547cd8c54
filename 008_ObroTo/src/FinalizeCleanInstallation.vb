' Finishes a fresh installation. It runs the post-install calls from the app's ISN file, removes
' the old desktop link and UI.exe, creates shortcuts, stamps the base directory into the reg files
' and writes the license key, all in one Try, so a failure skips the rest of that block but not
' what follows. For "mcegold" it then sets the attach flag on the system file, and it always
' attempts to register the product for uninstall.
Imports updater
Imports eacDefinitions
Public Class FinalizeCleanInstallation
    Inherits FinalizeInstallation



    Public Sub New(ByRef mainForm As ObroTo, ByRef formComplete As FormInstallationComplete)
        MyBase.New(mainForm, formComplete)
    End Sub

    Public Sub finalizeInstallation()
        Dim isnfile As String = MainForm._appInfo.isnPath

        Try
            runPostInstalls(isnfile, InstallationPath, FormComplete)
            removeUiexeAndIcon(InstallationPath)
            createProgramShortCuts(DepFilePath, MainForm._appInfo.appmode, MainForm._appInfo.appPath, MainForm._appInfo.appName)
            addBaseDir()
            If ClassEvents.WriteLicenseKey(MainForm._licenseKey, MainForm._coName, MainForm._dbcInfo.password, DssFolder, MainForm._appInfo.spVersion, MainForm._dbcInfo.installationLanuguage, MainForm._dbcInfo.installationSqlVersion) Then
                FormComplete.messageLabel.Text = "The License Key has been validated and updated successfully"
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        ' The match ignores case, so "MCEGold" also qualifies; app modes 4 and 6 leave the attach
        ' flag unset.
        If MainForm._appInfo.appName.ToString.ToLower = "mcegold" Then
            If (MainForm._appInfo.appmode <> 4) And (MainForm._appInfo.appmode <> 6) Then
                attachFlag(SysFile)
            End If

        End If
        Application.DoEvents()


        Try
            Dim regname As String = MainForm._appInfo.appName
            ' The display name gets a suffix when isSpIncluded is 0 or more, e.g. appName "X" with
            ' spVersion "2" gives "X Service Pack 2"; the plain appName is still passed as its own
            ' argument.
            If MainForm._appInfo.isSpIncluded > -1 Then
                regname = regname & " Service Pack " & MainForm._appInfo.spVersion
            End If
            InstallationsClass.addToUninstallRegistry(InstallationPath, MainForm._appInfo.appName, regname, _
                                                                     MainForm._appInfo.appIsnVersion, UninstallExePath)
        Catch ex As Exception
            Dim msg As String = "The windows registry could not be written to." & _
                                       Environment.NewLine & "Please ensure that you have the rights to write to the registry."
            MessageBox.Show(msg, "Registry Edit", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Public Sub attachFlag(ByVal sysFile As String)
        Dim installs As New installations
        ' A failure to set the flag is swallowed, so finalization goes on to the registry step.
        Try
            installs.setAttachFlag(sysFile)
        Catch ex As Exception
        End Try
    End Sub
End Class
