Imports System.IO

''' <summary>
''' The uninstall window ModStart opens once the user has agreed: it removes the installation folder
''' (belmemexPath\installName; for a component, the component's folder given as pdmapath) file by
''' file with the installer library's deleteDirectory, showing each file and the progress, then
''' takes the installation out of the uninstall registry (removeFromUninstallRegistry). The library
''' is loaded from updater.dll by reflection, as ModStart loads it.
''' </summary>
Public Class MainForm

    Private _loc As Integer
    Private _updaterLocation As String = ""
    Private _belmemexPath As String = ""
    Private _installName As String = ""
    Private _isComponent As Boolean

    ''' <param name="loc">where the uninstaller runs from (ModStart: -1 full delete, else 0..2).</param>
    ''' <param name="updaterLocation">updater.dll beside the uninstaller.</param>
    ''' <param name="belmemexPath">the company folder, or the component's folder (pdmapath).</param>
    ''' <param name="installName">the installation's name; "" when ModStart was given arguments.</param>
    Public Sub formInitialize(ByVal loc As Integer, ByVal updaterLocation As String, ByVal belmemexPath As String, ByVal installName As String, ByVal isComponent As Boolean)
        _loc = loc
        _updaterLocation = updaterLocation
        _belmemexPath = belmemexPath
        _installName = installName
        _isComponent = isComponent
        statusLabel.Text = "Preparing to uninstall"
    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Application.DoEvents()
        runUninstall()
    End Sub

    Private Sub runUninstall()
        Try
            Dim installation As Object = Activator.CreateInstance(Reflection.Assembly.LoadFrom(_updaterLocation).GetType("updater.installations"))
            ' With arguments ModStart leaves the name empty: the setup.isn beside the uninstaller names what it removes.
            Dim registryName As String = _installName
            If registryName = "" Then registryName = installation.getInstallName(Path.Combine(Path.GetDirectoryName(_updaterLocation), "setup.isn"))
            Me.Text = "Uninstall " & registryName
            Dim installFolder As String = Path.Combine(_belmemexPath, _installName)
            If Directory.Exists(installFolder) Then
                installation.deleteDirectory(installFolder, uninstallProgressBar, statusLabel)
            End If
            installation.removeFromUninstallRegistry(registryName)
            statusLabel.Text = registryName & " has been removed from your system."
        Catch ex As Exception
            statusLabel.Text = "The uninstall could not be completed."
            MessageBox.Show(ex.Message, "Uninstaller", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        closeButton.Enabled = True
        closeButton.Focus()
    End Sub

    Private Sub closeButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles closeButton.Click
        Me.Close()
    End Sub

End Class
