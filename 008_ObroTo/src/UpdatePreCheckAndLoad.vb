''' <summary>
''' Checks the application version and service pack of a run against the values read from the ISN
''' file, and either stops the program or reports the kind of run. validateAndGetUpdateType takes
''' the new flag, service pack version, name and ISN version from MainForm._appInfo, and the old
''' flag and service pack version through updater.installations from appInfo.isnPath. A rejected
''' combination shows a message box and ends the program with End. Equal service packs mark appInfo
''' as a repair, and a base-version match returns True for partial install mode.
''' </summary>
Public Class UpdatePreCheckAndLoad
    Public Enum updateType
        repair = 0
        update = 1
    End Enum
    ''' <summary>
    ''' Must be assigned before validateAndGetUpdateType runs, since that method reads its _appInfo
    ''' for the new service pack flag and version, the application name and the ISN version.
    ''' </summary>
    Public MainForm As ObroTo

    ''' <summary>
    ''' Returns True only when the application versions compare equal and both the new and old
    ''' service pack flags are -1. Every other allowed path returns False; appInfo changes only
    ''' through isRepair.
    ''' </summary>
    Public Function validateAndGetUpdateType(ByRef appInfo As applicationInfo) As Boolean
        Dim isPartialInstallMode As Boolean = False
        Dim inst As New updater.installations
        Dim isnPath As String = appInfo.isnPath
        Dim newSpVersion As String
        Dim newSPFlag As Integer
        Dim oldSPFlag As Integer
        Dim oldSPVersion As String
        Dim detectedAppVersion As String = inst.determineInstallVersion(isnPath)
        newSPFlag = MainForm._appInfo.isSpIncluded
        newSpVersion = MainForm._appInfo.spVersion
        oldSPFlag = inst.isSPIncluded(isnPath)
        oldSPVersion = inst.getSPVersion(isnPath)
        ' Result -1 passes unless the new run carries a service pack (flag 1); 0 goes on to the
        ' service pack checks; 1 always stops the program; any other value passes with False.
        Dim versionComp As Integer = inst.compareVersions(detectedAppVersion, MainForm._appInfo.appIsnVersion)
        Select Case versionComp
            Case -1
                If newSPFlag = 1 Then

                    Dim message As String = "This service pack is intended for  " & MainForm._appInfo.appName & " " & MainForm._appInfo.appIsnVersion &
                        ". Please check your installed version."

                    System.Windows.Forms.MessageBox.Show(message, "Install", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                    End
                End If

            Case 0
                ' The Integer flag is tested against string cases, which are converted to numbers
                ' for the comparison; a flag other than -1, 0 or 1 matches nothing and passes.
                Select Case newSPFlag
                    Case "-1"

                        'Configuration Worked: allow component changes or repair of ‘Base Version’

                        isPartialInstallMode = True

                        If oldSPFlag = -1 Then
                            ' Still Installed at Base Version

                        Else
                            ' Installed at SP version

                            Dim msgCase4 As String = "This installation version on this computer is more recent than the one on this installation disk." & Environment.NewLine &
                                "This utility cannot be used to configure " & MainForm._appInfo.appName & "." & Environment.NewLine &
                                "Please use the installation disk that came with the newer installation."
                            System.Windows.Forms.MessageBox.Show(msgCase4, "Install", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                            End
                        End If
                    Case "0"
                        ' An old flag of -1 skips the service pack comparison and the run passes.
                        ' Otherwise -1 passes, 0 marks a repair, and 1 stops the program. Example:
                        ' compareVersions returning 0 for oldSPVersion and newSpVersion sets
                        ' isRepair, and the function then returns False.
                        If oldSPFlag <> -1 Then

                            Select Case inst.compareVersions(oldSPVersion, newSpVersion)
                                Case -1

                                Case 0

                                    appInfo.isRepair = True

                                Case 1
                                    ' Don’t allow the installer to run

                                    Dim msgCase2 As String = "This installation version on this computer is more recent than the one on this installation disk." & Environment.NewLine &
                                                                    "This utility cannot be used to configure " & MainForm._appInfo.appName & "." & Environment.NewLine &
                                                                    "Please use the installation disk that came with the newer installation."

                                    System.Windows.Forms.MessageBox.Show(msgCase2, "Install", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                                    End
                            End Select
                        End If

                    Case "1"
                        ' Same rules as flag 0, repeated as its own branch.
                        If oldSPFlag <> -1 Then
                            Dim newVersionComparedToInstalledVersion As Integer = inst.compareVersions(oldSPVersion, newSpVersion)
                            Select Case newVersionComparedToInstalledVersion
                                Case -1

                                Case 0

                                    appInfo.isRepair = True
                                Case 1
                                    ' Don’t allow the installer to run

                                    Dim msgCase2 As String = "This installation version on this computer is more recent than the one on this installation disk." & Environment.NewLine &
                                                                     "This utility cannot be used to configure " & MainForm._appInfo.appName & "." & Environment.NewLine &
                                                                     "Please use the installation disk that came with the newer installation."

                                    System.Windows.Forms.MessageBox.Show(msgCase2, "Install", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                                    End
                            End Select
                        End If
                End Select
            Case 1
                Dim msgCase2 As String = "This installation version on this computer is more recent than the one on this installation disk." & Environment.NewLine &
                "This utility cannot be used to configure " & MainForm._appInfo.appName & "." & Environment.NewLine &
                "Please use the installation disk that came with the newer installation."

                System.Windows.Forms.MessageBox.Show(msgCase2, "Install", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                End
        End Select

        Return isPartialInstallMode
    End Function
End Class
