' Copies an application's files into the intended installation folder, using encoded XML index
' files read through encoder.getEncodedXMLFile. beginTransfer is the entry point and takes one of
' two paths. For a full install it builds a table of components, sizes the progress bar from the
' index's file rows and unzips each component's archive. For a component install it hands the work
' to updater.update, which stages files in a temp folder before applying them. Both paths then
' prune empty folders; full installs also copy installer transfer files and setup.isn into a
' Utility folder. MainForm must be assigned before beginTransfer, because nearly every step reads
' its app and license info.
Imports System.IO
Imports System.Data
Imports System.Windows.Forms
Imports updater

Public Class FormFileTransfer
    ''' <summary>
    ''' Set to True by pauseTransfer and cancelTransfer and cleared by resumeTransfer; exposed
    ''' through the pause property.
    ''' </summary>
    Private _pause As Boolean = False
    ''' <summary>
    ''' Read by beginTransfer after the staging step. This is separate from MainForm._cancel, which
    ''' stops the unzip loop and the final steps.
    ''' </summary>
    Private _cancel As Boolean = False


    ''' <summary>
    ''' Declared without an As clause, so callers see Object; the setter converts the value when it
    ''' stores it in the Boolean field.
    ''' </summary>
    Public Property pause

        Get
            Return _pause
        End Get

        Set(ByVal value)
            _pause = value
        End Set

    End Property


    Public Property cancel

        Get
            Return _cancel
        End Get

        Set(ByVal value)
            _cancel = value
        End Set

    End Property


    Public MainForm As ObroTo
    ''' <summary>
    ''' Overwritten in beginTransfer from MainForm._appInfo.isnPath before loadRegComponents runs,
    ''' because loadNonRegComps reads it.
    ''' </summary>
    Public isnFilePath As String

    Public Sub beginTransfer()

        Dim intendedInstallationPath As String

        Try

            Dim sourceIndexIsnPath As String
            Dim localZenlaRiaIsnPath As String
            Dim destinationIndexDS As New DataSet
            Dim sourceIndexDS As New DataSet
            Dim sourceAppFolderPath As String
            Dim sourceInstallFolderPath As String
            Dim updaterPath As String
            Dim tempFolderPath As String
            Dim newUpdaterPath As String
            Dim newSetupIsnPath1 As String
            Dim sourceSetupIsn As String
            Dim sourceUpdaterPath As String
            Dim filterPath As String

            Dim installationOb As New installations
            Dim fileListOb As New updater.update

            Me.headerLabel.Text = "The necessary files are being copied. This may take a few minutes."

            ' Both installation branches and the final Utility steps build their target paths from
            ' this value.
            intendedInstallationPath = MainForm.getIntendedInstallationPath
            isnFilePath = MainForm._appInfo.isnPath

            ' This index.isn sits under a folder named after the app beside the installer. It
            ' supplies the "component" table that maps folder names to archive references.
            localZenlaRiaIsnPath = Path.Combine(Application.StartupPath, MainForm._appInfo.appName, "index.isn")
            sourceAppFolderPath = Path.Combine(Application.StartupPath, MainForm._appInfo.appName)

            Dim installDirectoriesDT As DataTable
            Dim dColumn As DataColumn

            ' Select Case True runs the first Case whose condition is True, so full installs take
            ' the first branch and component installs fall to Case Else.
            Select Case True
                Case Not Me.MainForm._appInfo.isComponentInstall
                    ' destinationIndexDS is loaded from the index.isn next to the installer and is
                    ' used only to find archives. sourceIndexDS comes from isnPath and supplies
                    ' the "folders" and "files" tables.
                    encoder.getEncodedXMLFile(localZenlaRiaIsnPath, destinationIndexDS)
                    encoder.getEncodedXMLFile(isnFilePath, sourceIndexDS)

                    ' The folders are created before any archive is unzipped into them.
                    createFolderPaths(sourceIndexDS, intendedInstallationPath)

                    ' These two columns are the ones that loadNonRegComps and loadRegComponents
                    ' fill and that the later lookups filter on.
                    installDirectoriesDT = New DataTable("components")
                    dColumn = New DataColumn("component_name")
                    installDirectoriesDT.Columns.Add(dColumn)

                    dColumn = New DataColumn("component_folder")
                    installDirectoriesDT.Columns.Add(dColumn)

                    loadRegComponents(Me.MainForm._appInfo.depRifPath, installDirectoriesDT, Me.MainForm._licenseKeyInfo.AppMode)
                    Me.MainForm._fileMoveStarted = True
                    ' The maximum is the number of "files" rows for the listed components; for
                    ' example, components with 30 and 12 rows give 42.
                    Me.fileTransferPB.Maximum = getProgressBarLength(installDirectoriesDT, sourceIndexDS)

                    unzipAndTransferFilesFromIndexDS(installDirectoriesDT, destinationIndexDS, sourceAppFolderPath, intendedInstallationPath)

                Case Else

                    updaterPath = Path.Combine(intendedInstallationPath, "Utility")
                    filterPath = Path.Combine(Application.StartupPath, "updater.dll")

                    newUpdaterPath = Path.Combine(updaterPath, "updater.dll")
                    newSetupIsnPath1 = Path.Combine(updaterPath, "setup.isn")
                    tempFolderPath = Path.Combine(MainForm._appInfo.appPath, "temp")

                    Dim sourceRegFiles(0) As String

                    sourceRegFiles(0) = Path.Combine(Application.StartupPath, "comp.reg")

                    sourceSetupIsn = Path.Combine(Application.StartupPath, "setup.isn")
                    sourceInstallFolderPath = Path.Combine(Application.StartupPath, MainForm._appInfo.appName)
                    sourceIndexIsnPath = Path.Combine(sourceInstallFolderPath, "index.isn")
                    sourceUpdaterPath = Application.StartupPath

                    fileListOb.setInstallPath(intendedInstallationPath)
                    Application.DoEvents()

                    ' Staging runs only when initializeTables returns True and at least one file
                    ' needs updating. Applying from temp still runs with a count of zero unless
                    ' this form's cancel flag is set.
                    If fileListOb.initializeTables(sourceSetupIsn, sourceRegFiles, sourceIndexIsnPath, tempFolderPath, Me.MainForm._appInfo.appmode, newSetupIsnPath1, "", "-1") Then

                        If fileListOb.getUpdateFileCount > 0 Then
                            Application.DoEvents()
                            fileListOb.copyToTempFiles(sourceInstallFolderPath, sourceUpdaterPath, fileTransferPB, transferLabel, Me)
                        End If

                        If Me._cancel = False Then

                            fileListOb.updateFromTempFiles(fileTransferPB, transferLabel)
                            Me.cleanUpFolder(tempFolderPath)
                        End If
                    End If

            End Select

            ' Runs on both branches, even after a cancel. Only empty directories are removed, so
            ' appPath stays if anything remains in it.
            Me.cleanUpFolder(Me.MainForm._appInfo.appPath)
            If Me.MainForm._cancel = False Then

                Dim setupIsnPath As String = ""
                Dim utilFolderIsnPath As String = ""
                Dim utilFolderPath As String
                Dim extraFilesFolderLocation As String

                utilFolderPath = Path.Combine(intendedInstallationPath, "Utility")
                extraFilesFolderLocation = Path.Combine(utilFolderPath, "redistributables")

                ' Component installs skip this block and go straight to "Transfer Complete".
                If Not Me.MainForm._appInfo.isComponentInstall Then

                    Me.transferLabel.Text = "Initializing "
                    Me.fileTransferPB.Value = 0
                    copyInstallerTransferFiles(Me.isnFilePath, intendedInstallationPath)

                    createFolder(utilFolderPath)
                    setupIsnPath = Path.Combine(Application.StartupPath, "setup.isn")
                    utilFolderIsnPath = Path.Combine(utilFolderPath, "setup.isn")
                    ' The copy overwrites any setup.isn already in Utility.
                    File.Copy(setupIsnPath, utilFolderIsnPath, True)
                    installationOb.setReadOnly(utilFolderIsnPath, False)

                End If

                Me.transferLabel.Text = "Transfer Complete"
            End If

        Catch ex As Exception
            ' Any exception from either branch, including ones rethrown by
            ' copyInstallerTransferFiles or thrown for a missing archive, ends here. It marks the
            ' main form cancelled and is not rethrown.
            Me.MainForm.cancel = True
            MessageBox.Show("An error occurred during the installation : " + Environment.NewLine + ex.Message + Environment.NewLine + "The installation will be cancelled.", "Installation Error")
        End Try

    End Sub


    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Each row of "installer_transfer_files" names a file in the startup folder and a relative
    ''' target folder. Its overwrite column chooses between skip, replace or merge. A missing table
    ''' copies nothing, and the first failing row aborts the rest.
    ''' </summary>
    Public Sub copyInstallerTransferFiles(ByVal isnPath As String, ByVal localZenlaRiaPath As String)

        Dim destinationPath As String
        Dim oldpath As String
        Dim transferOb As New Installations
        Dim isnDS As New DataSet
        Dim encoded As Boolean


        Try
            encoder.getEncodedXMLFile(isnPath, isnDS)

            If isnDS.Tables.Contains("installer_transfer_files") Then
                For Each row As DataRow In isnDS.Tables("installer_transfer_files").Rows()
                    ' A failure on one row stops the loop and is passed to the caller.
                    Try
                        Dim overwrite As Integer = 0

                        oldpath = Path.Combine(Application.StartupPath, row("name"))
                        ' For example, path "bin" and name "a.dll" give
                        ' localZenlaRiaPath\bin\a.dll.
                        destinationPath = Path.Combine(localZenlaRiaPath, row("path") & Path.DirectorySeparatorChar & row("name"))

                        ' A missing destination always falls to mode 1, so the overwrite column is
                        ' read only for files that already exist.
                        If File.Exists(destinationPath) Then
                            overwrite = CInt(row("overwrite"))
                        Else
                            overwrite = 1
                        End If

                        ' Overwrite values other than 0, 1 and 2 leave the row untouched.
                        Select Case overwrite
                            Case 0 'Do not overwrite
                                If Not File.Exists(destinationPath) Then
                                    File.Copy(oldpath, destinationPath, True)
                                    transferOb.setReadOnly(destinationPath, False)
                                End If
                            Case 1
                                ' If the source file is missing, the row is skipped without error.
                                If File.Exists(oldpath) Then
                                    If File.Exists(destinationPath) Then
                                        transferOb.setReadOnly(destinationPath, False)
                                    End If
                                    File.Copy(oldpath, destinationPath, True)
                                    transferOb.setReadOnly(destinationPath, False)
                                End If
                            Case 2
                                ' A null encoded column means plain XML, and the same flag is
                                ' passed for both files.
                                If Not row("encoded") Is DBNull.Value Then
                                    encoded = CBool(row("encoded"))
                                Else
                                    encoded = False
                                End If
                                transferOb.updateOldDSWithNewerDS(oldpath, destinationPath, encoded, encoded)
                        End Select
                    Catch ex As Exception
                        Throw
                    End Try
                Next
            End If

        Catch ex As Exception
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' For each component row, finds the "component" row whose name equals component_folder and
    ''' unzips the archive named by its reference. Components with no matching row are skipped. A
    ''' missing archive throws and stops the whole transfer.
    ''' </summary>
    Private Sub unzipAndTransferFilesFromIndexDS(ByVal regComponents As DataTable, ByVal indexDs As DataSet, ByVal sourceFolder As String, ByVal destFolder As String)

        For Each regComp As DataRow In regComponents.Rows()

            Dim zipFilePath As String
            Dim componentFolderRows() As DataRow

            componentFolderRows = indexDs.Tables("component").Select("name='" & regComp("component_folder") & "'")

            If componentFolderRows.Length > 0 Then
                zipFilePath = Path.Combine(sourceFolder, componentFolderRows(0)("reference"))

                If File.Exists(zipFilePath) Then
                    updater.compression.UnzipAll(zipFilePath, destFolder, fileTransferPB, transferLabel, Me.MainForm)
                Else
                    Throw New Exception("File path : " & zipFilePath & " could not be found")
                End If

                Application.DoEvents()
                ' Checked after each component is unzipped, so a cancel takes effect between
                ' archives.
                If Me.MainForm._cancel Then
                    Exit For
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' The result is only a progress-bar scale, not a byte count; a component listed twice is
    ''' counted twice.
    ''' </summary>
    Private Function getProgressBarLength(ByVal regComponents As DataTable, ByVal isnDS As DataSet) As Integer

        Dim rows() As DataRow
        Dim length As Integer = 0

        For Each regCompRow As DataRow In regComponents.Rows()
            rows = isnDS.Tables("files").Select("component='" & regCompRow("component_folder") & "'")
            length += CInt(rows.Length)
        Next

        Return length

    End Function

    ''' <summary>
    ''' Errors while creating the folder are ignored, so a later copy into it is where a failure
    ''' would appear.
    ''' </summary>
    Public Sub createFolder(ByVal path As String)
        If Not Directory.Exists(path) Then
            Try
                Directory.CreateDirectory(path)
            Catch ex As Exception

            End Try
        End If
    End Sub


    ''' <summary>
    ''' Copies folders listed in "root_transfer_folders" from the parent of the startup folder into
    ''' destFolder. installations is Object, so copyDirectory is bound at run time. Errors on a
    ''' single row are swallowed; only a failure outside the loop shows a message.
    ''' </summary>
    Public Sub addRootTransferFolders(ByVal destFolder As String, ByRef isnDS As DataSet, ByRef installations As Object)

        Dim overwrite As Boolean
        Dim oldPath As String
        Dim newPath As String

        Try
            If isnDS.Tables.Contains("root_transfer_folders") Then

                For Each row As DataRow In isnDS.Tables("root_transfer_folders").Rows()

                    Try
                        overwrite = False
                        oldPath = Directory.GetParent(Application.StartupPath).ToString

                        oldPath = Path.Combine(oldPath, row("name"))
                        newPath = Path.Combine(destFolder, row("path") & Path.DirectorySeparatorChar & row("name"))

                        ' A missing target is always copied, but an existing one is replaced only
                        ' when overwrite is "1".
                        If Directory.Exists(newPath) Then
                            If row("overwrite") = "1" Then
                                overwrite = True
                            End If
                        Else
                            overwrite = True
                        End If

                        If overwrite Then
                            If Directory.Exists(oldPath) Then
                                If Directory.Exists(newPath) Then
                                    ' The existing folder and its contents are removed before copying.
                                    Directory.Delete(newPath, True)
                                End If
                                installations.copyDirectory(oldPath, newPath)
                            End If

                        End If

                    Catch ex As Exception
                    End Try

                Next
            End If

        Catch ex As Exception
            MessageBox.Show("Failed adding Root transfer folders")
        End Try

    End Sub

    ''' <summary>
    ''' Fills regComps with one row per distinct component folder. Non-registered components come
    ''' first for full installs, then folders from each reg file selected for the install mode. If
    ''' regSelectFile does not exist, nothing is added at all, including the non-registered
    ''' components, so the progress maximum is 0 and nothing is unzipped.
    ''' </summary>
    Public Sub loadRegComponents(ByVal regSelectFile As String, ByRef regComps As DataTable, ByVal installationMode As Integer)


        Dim regDS As DataSet
        Dim compDS As DataSet
        Dim allRows() As DataRow
        Dim op() As DataRow
        Dim regInstallationString As String
        Dim compFolder() As String
        Dim componentFolder As String
        Dim compRow As DataRow

        If File.Exists(regSelectFile) Then
            regDS = New DataSet
            compDS = New DataSet

            If Not Me.MainForm._appInfo.isComponentInstall Then
                loadNonRegComps(regComps)
            End If

            encoder.getEncodedXMLFile(regSelectFile, regDS)
            ' Only selection rows whose install_mode matches the mode as text are used.
            allRows = regDS.Tables("reg_file_selection").Select("install_mode='" & installationMode & "'")

            If allRows.Length > 0 Then
                For Each row As DataRow In allRows
                    Try

                        compDS = New DataSet
                        encoder.getEncodedXMLFile(Path.Combine(Application.StartupPath, row("file")), compDS)
                        Try
                            ' The string stays "-1" for HD and SHD modes; other modes replace it
                            ' with the model name found in model.def for the license's ModelId.
                            ' Any failure here is ignored, and the reg data is used without
                            ' editRegDS's changes.
                            regInstallationString = "-1"
                            Dim installationOb As New installations
                            Dim updateOb As New updater.update
                            If Not Me.MainForm._appInfo.appmode = App_Mode.HD And Not Me.MainForm._appInfo.appmode = App_Mode.SHD Then
                                regInstallationString = installationOb.getModelNameFromModelRefID(Path.Combine(Application.StartupPath, "model.def"), Me.MainForm._licenseKeyInfo.ModelId)
                            End If
                            updateOb.editRegDS(compDS, installationMode, "", regInstallationString)
                        Catch ex As Exception
                        End Try

                        For Each assemblyRow As DataRow In compDS.Tables("assembly").Rows()
                            ' The folder is the first non-empty segment among the first two. For
                            ' example, "\Charts\x.dll" gives "Charts", "Charts\x.dll" gives
                            ' "Charts", and "\" gives "".
                            compFolder = assemblyRow("InterfaceLocation").ToString.Split(Path.DirectorySeparatorChar)

                            If compFolder(0) = "" Then
                                If compFolder.Length >= 2 AndAlso compFolder(1) <> "" Then
                                    componentFolder = compFolder(1)
                                Else
                                    componentFolder = ""
                                End If
                            Else
                                componentFolder = compFolder(0)
                            End If

                            ' Folders already present, including ones from non_reg_comps, are not
                            ' added again.
                            op = regComps.Select("component_folder='" & componentFolder & "'")

                            If op.Length = 0 Then
                                compRow = regComps.NewRow()
                                compRow("component_name") = assemblyRow("ComponentName")
                                compRow("component_folder") = componentFolder
                                regComps.Rows.Add(compRow)
                            End If
                        Next

                    Catch ex As Exception
                        ' A bad reg file is reported, and the loop moves on to the next selection
                        ' row.
                        MessageBox.Show("Transfer Files: " & ex.Message)
                    End Try
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Rows are added without a duplicate check. Because they are added before the reg components,
    ''' a reg component with the same folder is skipped.
    ''' </summary>
    Public Sub loadNonRegComps(ByRef regCompTable As DataTable)

        Dim isnDs As New DataSet
        Dim dRow As DataRow

        encoder.getEncodedXMLFile(isnFilePath, isnDs)
        For Each regCompRow As DataRow In isnDs.Tables("non_reg_comps").Rows()
            dRow = regCompTable.NewRow()
            dRow("component_name") = regCompRow("component_name")
            dRow("component_folder") = regCompRow("component_folder")
            regCompTable.Rows.Add(dRow)
        Next

    End Sub

    ''' <summary>
    ''' Each folderPath is taken relative to destPath; folders that cannot be created are ignored.
    ''' </summary>
    Public Sub createFolderPaths(ByVal ds As DataSet, ByVal destPath As String)
        Dim folderPath As String
        For Each row As DataRow In ds.Tables("folders").Rows()
            folderPath = Path.Combine(destPath, row("folderPath").ToString)
            If Not Directory.Exists(folderPath) Then
                Try
                    Directory.CreateDirectory(folderPath)

                Catch ex As Exception

                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Depth-first: children are pruned first, then this folder is deleted only if it is now empty.
    ''' For example, with a\b empty and a\c holding f.txt, b is removed while c and a remain. All
    ''' errors, including a missing root, are swallowed.
    ''' </summary>
    Public Sub cleanUpFolder(ByVal folderPath As String)

        Try

            Dim di As New DirectoryInfo(folderPath)
            Dim newDIRow As DirectoryInfo

            If di.GetDirectories.Length > 0 Then
                For Each newDIRow In di.GetDirectories
                    cleanUpFolder(newDIRow.FullName)
                Next
            End If

            If (di.GetFiles.Length = 0) And (di.GetDirectories.Length = 0) Then
                Directory.Delete(folderPath)
            End If


        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Clears cancel so a paused transfer is not treated as cancelled. DoEvents lets pending UI
    ''' messages run so the change is seen promptly.
    ''' </summary>
    Public Sub pauseTransfer()
        Me._pause = True
        Me._cancel = False
        Application.DoEvents()
    End Sub

    Public Sub resumeTransfer()
        Me._pause = False
        Me._cancel = False
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Sets both flags, so a cancel also reads as paused.
    ''' </summary>
    Public Sub cancelTransfer()
        Me._pause = True
        Me._cancel = True
        Application.DoEvents()
    End Sub


End Class
