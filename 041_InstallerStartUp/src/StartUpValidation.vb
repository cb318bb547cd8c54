' Entry point that makes sure .NET Framework 4.6.2 is present and then launches the bundled setup
' program from the Installations folder. If the first check fails, the user is offered the bundled
' 4.6.2 redistributable, and the check is repeated after that installer exits.
Imports System.Diagnostics.Process
Imports Microsoft.Win32
Imports Installer_StartUp.FrameWorkChecker
Imports System.IO


Module StartUpValidation
    Sub Main()

        validateFrameWork()


    End Sub


    Private Function validateFrameWork() As FrameWorkChecker.dotNetVersionInfo

        Dim checker As New FrameWorkChecker

        Dim wInstallerChecker As New WindowsInstallerChecker

        Try

            ' isFrameWorkInstalled shows its own message on failure, so the install prompt follows
            ' a second message box.
            If checker.isFrameWorkInstalled(FrameWorkChecker.FrameWorkDword.Freamwork4_6_2) Then
                startMceGoldInstallation()
            Else
                installFrameWork()
                If checker.isFrameWorkInstalled(FrameWorkChecker.FrameWorkDword.Freamwork4_6_2) Then
                    startMceGoldInstallation()
                Else
                    MessageBox.Show("4.6.2 .net framework not installed", "Framework", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Missing windows installer or .net version")
        End Try


    End Function

    Private Function installFrameWork()
            Dim result As DialogResult = MessageBox.Show("Do you want to install the 4.6.2 .net framework?", "Install framework", MessageBoxButtons.YesNo)


            If result = DialogResult.Yes Then

                Dim installerPath As String = Path.Combine(Application.StartupPath, "redistributables\framework\4.6.2\NDP462-KB3151800-x86-x64-AllOS-ENU.exe")
                Dim p As New System.Diagnostics.Process()
                p.StartInfo.FileName = installerPath
                p.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                p.Start()
                ' Waiting until the redistributable exits lets the following re-check see the
                ' registry values it wrote.
                p.WaitForExit()

            Else
                MessageBox.Show("Closing Application")

            End If
    End Function

    Private Sub startMceGoldInstallation()
        ' The path is relative to the launcher's own folder. Process.Start returns without
        ' waiting, so Main ends right after the launch.
        Dim mceInstallerPath As String = Path.Combine(Application.StartupPath, "Installations", "ObroTo.exe")
        Diagnostics.Process.Start(mceInstallerPath)


    End Sub


End Module
