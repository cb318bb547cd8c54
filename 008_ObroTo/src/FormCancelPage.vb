' Undoes an installation when the user cancels, and reports progress in statusLabel.
' formInitialize reads MainForm._appInfo and MainForm._pageName, so MainForm must be set before
' the call. It first moves the Sentinel_Temp folder in the system directory back to Sentinel. Then
' it deletes the installed files through updater.installations.deleteDirectory.
Imports System.Data
Imports updater
Public Class FormCancelPage

#Region "Variables"
    Public MainForm As ObroTo
#End Region

#Region "Form Methods"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub formInitialize()
        Dim sysDir As String = System.Environment.SystemDirectory
        Dim sentinelDir As String = IO.Path.Combine(sysDir, "Sentinel")
        Dim sentinelTemp As String = IO.Path.Combine(sysDir, "Sentinel_Temp")
        Dim sDirPath As String = MainForm._appInfo.appPath

        Dim updaterClass As New updater.installations()

        Try
            statusLabel.Text = "Removing files from the local hard drive."

            If IO.Directory.Exists(sentinelTemp) Then
                Try
                    ' Errors from restoring the folder, for example when Sentinel already exists,
                    ' are ignored so that file removal still runs.
                    IO.Directory.Move(sentinelTemp, sentinelDir)
                Catch ex As Exception
                End Try
            End If
            If IO.Directory.Exists(sDirPath) Then
                Dim dirs() As String = IO.Directory.GetDirectories(sDirPath)
                ' A component install removes only the folders listed in the "folders" table of
                ' setup.isn, each one under appPath\appName. This happens only on the File
                ' Transfer or Component Installation page.
                If MainForm._appInfo.isComponentInstall Then

                    Dim setupFile As String = IO.Path.Combine(Application.StartupPath, "setup.isn")
                    Dim currentFolderXml As New DataSet
                    Dim currentFolder As String = ""
                    encoder.getEncodedXMLFile(setupFile, currentFolderXml)

                    If MainForm._pageName = "File Transfer" Or MainForm._pageName = "Component Installation" Then
                        For Each row As DataRow In currentFolderXml.Tables("folders").Rows
                            currentFolder = IO.Path.Combine(sDirPath, MainForm._appInfo.appName & IO.Path.DirectorySeparatorChar & row.Item("folderPath"))
                            If IO.Directory.Exists(currentFolder) Then
                                updaterClass.deleteDirectory(currentFolder, Nothing, statusLabel)
                            End If
                        Next
                    End If
                Else
                    ' If appPath holds more than one subfolder, only appPath\appName is deleted.
                    ' For example, with subfolders appName and Data, the count is 2, so Data is
                    ' kept. With one subfolder or none, all of appPath is deleted.
                    If dirs.Length > 1 Then
                        sDirPath = IO.Path.Combine(sDirPath, MainForm._appInfo.appName)
                    End If
                    If IO.Directory.Exists(sDirPath) Then
                        updaterClass.deleteDirectory(sDirPath, Nothing, statusLabel)
                    End If
                End If
            End If
            statusLabel.Text = "All files removed from the local hard drive." & Environment.NewLine & "The installation has been cancelled."
        Catch ex As Exception
            ' Any error stops the cleanup, and its message replaces the status text.
            statusLabel.Text = ex.Message
        End Try

    End Sub
#End Region

End Class
