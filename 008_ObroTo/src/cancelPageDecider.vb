' Handles user requests to cancel either a clean installation or an update. Both entry points
' store the executor and main form they receive, then ask for confirmation in a Yes/No message
' box. For a clean install, confirming shows a cancel page on the main form, unless a component is
' still being installed. For an update, the update form is paused while the user decides, and then
' any renamed sentinel folder is moved back.
Imports System.IO
Public Class CancelPageDecider
    Public MainForm As ObroTo
    Public InstallationExecutor As CleanInstallationExecutor
    Public UpdateExecutor As UpdateInstallationExecutor
    Public test As CleanInstallationExecutor.currentPage
    ''' <summary>
    ''' Folder path under a special folder chosen by numeric enumeration value; cancelInstall
    ''' restores it from _renameSentinelPath.
    ''' </summary>
    Public _sentinelPath As String = Path.Combine(Environment.GetFolderPath(CType(37, Environment.SpecialFolder)), "Sentinel")
    Public _renameSentinelPath As String = _sentinelPath & "_Temp"

    ''' <summary>
    ''' The fields are set before cancelInstall runs because cancelInstall reads UpdateExecutor from
    ''' the field.
    ''' </summary>
    Public Sub CancelUpdateInstallation(ByRef updateExecutorClass As UpdateInstallationExecutor, ByRef mainform As ObroTo)
        Me.MainForm = mainform
        UpdateExecutor = updateExecutorClass
        cancelInstall()
    End Sub

    Public Sub CancelCleanInstallation(ByRef installationExecutorClass As CleanInstallationExecutor, ByRef mainForm As ObroTo)
        InstallationExecutor = installationExecutorClass
        Me.MainForm = mainForm
        Dim result As DialogResult = MessageBox.Show("The installation has not been completed. " + Environment.NewLine + _
                                                     "Are you sure you wish to cancel the installation?",
                                                     "Cancel Installation?",
                                                     MessageBoxButtons.YesNo,
                                                     MessageBoxIcon.Question)
        If result = Windows.Forms.DialogResult.Yes Then
            ' Only the formInstallations page checks for a component in progress; every other page
            ' sets _cancel and shows the cancel page at once.
            Select Case installationExecutorClass._currentPage
                Case CleanInstallationExecutor.currentPage.formInstallations
                    If installationExecutorClass._currentForm._currentlyInstalling Then
                        installationExecutorClass._currentForm.infoLabel.text = _
                            "A component is currently being installed." + Environment.NewLine + _
                            "Please cancel the installation before continuing."
                        ' The request is refused here: _cancel is cleared and the label tells the
                        ' user to stop the running component first.
                        mainForm._cancel = False
                    Else
                        loadCancelPage()
                    End If

                Case Else
                    mainForm._cancel = True
                    loadCancelPage()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Reached only from CancelCleanInstallation, which sets InstallationExecutor. The close button
    ''' takes the cancel button's position so that it appears in its place.
    ''' </summary>
    Private Sub loadCancelPage()
        Try
            MainForm.closePB.Location = MainForm.cancelPB.Location
            MainForm.closePB.Visible = True
            MainForm.cancelPB.Visible = False
            MainForm.nextPB.Visible = False
            MainForm.Text = MainForm._appInfo.appName + " Version " + MainForm._appInfo.appIsnVersion + " Installation - Cancelled"
            Dim cancelForm As New FormCancelPage
            cancelForm.MainForm = MainForm
            cancelForm.formInitialize()
            InstallationExecutor.resetAndAddPanelToMainForm(cancelForm.PanelChild, cancelForm)
        Catch ex As Exception

        End Try

    End Sub

    Public Sub cancelInstall()
        Dim result As Boolean

        ' The form is paused before the dialog opens. Answering No clears both pause and cancel so
        ' that the update resumes.
        UpdateExecutor._currentForm.pause = True

        result = (MessageBox.Show("Do you want to cancel Update?", "Cancel update?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes)

        If result Then
            UpdateExecutor._currentForm.cancel = True
        Else
            UpdateExecutor._currentForm.pause = False
            UpdateExecutor._currentForm.cancel = False
            UpdateExecutor._currentForm.statusLabel.Text = "Canceling update. This may take a few minutes ..."
        End If

        'Check if a _Temp folder exists and if it does restore it back to original name
        result = (Directory.Exists(_renameSentinelPath))

        ' Runs whatever the user answered, renaming the _Temp folder back to _sentinelPath. An
        ' exception from the move is caught and ignored.
        If result Then
            Try
                Directory.Move(_renameSentinelPath, _sentinelPath)
            Catch ex As Exception

            End Try
        End If
    End Sub
End Class
