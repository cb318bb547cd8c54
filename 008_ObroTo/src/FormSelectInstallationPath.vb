' Dialog that lets the user choose the application's install folder and writes the result into the
' owning ObroTo form's _appInfo.appPath, along with a virtual directory name for web service
' installs. MainForm must be set before formInitialize runs, because initialization, the folder
' picker and the name box all write through it. The text box is disabled, so the folder picker is
' the only way to change the path after initialization.
Imports System.Windows.Forms

Public Class FormSelectInstallationPath
    Public MainForm As ObroTo

    Sub CloseForm()
        ' The back reference is cleared before closing and disposing, so the form must not be used
        ' again after this call.
        MainForm = Nothing
        Me.Close()
        Me.Dispose()

    End Sub

    Sub formInitialize(Optional ByVal installationPath As String = "")
        Me.CenterToScreen()
        installationPathTB.Enabled = False
        Me.Text = MainForm._appInfo.appName & " Installation Path"
        headerLabel.Text = "Please select the " & MainForm._appInfo.appName & " installation path."
        If MainForm._isWebServiceInstall = True Then
            virtualNameTB.Visible = True
            virtualNameLB.Visible = True
        End If

        ' A non-empty argument is shown in the box and stored as appPath. Only an empty
        ' argument fills in the default.
        If installationPath <> "" Then
            installationPathTB.Text = installationPath
            MainForm._appInfo.appPath = installationPath
        Else
            Dim strBelmeMex As String = "BelmeMex Corporation"
            ' Adding a separator to the system folder and taking its root gives the system drive,
            ' so C:\Windows becomes C:\ and the default appPath is C:\ joined with the fixed
            ' folder name.
            Dim startpath As String = System.IO.Path.GetPathRoot(System.Environment.GetFolderPath(Environment.SpecialFolder.System) & System.IO.Path.DirectorySeparatorChar)
            MainForm._appInfo.appPath = System.IO.Path.Combine(startpath, strBelmeMex)
            installationPathTB.Text = System.IO.Path.Combine(startpath, strBelmeMex)
        End If

    End Sub

    Private Sub pathSelectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pathSelectButton.Click
        Using dlg As New FolderBrowserDialog
        With dlg
            .RootFolder = Environment.SpecialFolder.Desktop
            .SelectedPath = installationPathTB.Text
            .Description = "Select the installation directory"
            If .ShowDialog = DialogResult.OK Then
                installationPathTB.Text = .SelectedPath
                ' The box shows the folder exactly as picked, but appPath gets the fixed folder
                ' name appended unless the pick already ends with it, ignoring case. Picking
                ' D:\Apps stores D:\Apps plus that folder name.
                If Not .SelectedPath.ToLower.EndsWith("belmemex corporation") Then
                    MainForm._appInfo.appPath = System.IO.Path.Combine(.SelectedPath, "BelmeMex Corporation")
                Else
                    MainForm._appInfo.appPath = .SelectedPath
                End If
            End If
        End With
        End Using
    End Sub

    Private Sub applyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub virtualNameTB_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles virtualNameTB.TextChanged

        ' Each edit copies the text to the main form at once; the box is shown only for web
        ' service installs.
        MainForm._virtualDirectoryName = virtualNameTB.Text

    End Sub
End Class
