' Backs up an attached SQL Server database by detaching it, copying its data file and matching log
' file into a folder with the Win32 CopyFileEx call, and then reattaching it. formInitialize must
' run first, because it builds the server interface, works out the log path and default
' destination, and lays out the form. backupBtn_Click swaps the panels and runs backupDBSequence
' on the UI thread, which checks free space, detaches the database, calls createBackupDatabase,
' reattaches and reports the outcome. Cancellation travels through the shared m_CancelCopy field:
' cancelBtn_Click sets it and CopyProgress hands it back to CopyFileEx, while Application.DoEvents
' keeps the Cancel button clickable during the copies.
Imports System.IO
Imports belmemex.util

Public Class FormCreateBackup
    ''' <summary>
    ''' Auto picks the Unicode or ANSI entry point, and a nonzero return means the copy succeeded.
    ''' In this form a copy is stopped through the progress routine's return value.
    ''' </summary>
    Private Declare Auto Function CopyFileEx Lib "kernel32.dll" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal lpProgressRoutine As CopyProgressRoutine, ByVal lpData As Integer, ByVal lpBool As Integer, ByVal dwCopyFlags As Integer) As Integer
    ''' <summary>
    ''' Matches the native progress routine. Returning 0 lets the copy continue, and returning 1
    ''' cancels it so that CopyFileEx fails.
    ''' </summary>
    Private Delegate Function CopyProgressRoutine(ByVal totalFileSize As Long, ByVal totalBytesTransferred As Long, ByVal streamSize As Long, ByVal streamBytesTransferred As Long, ByVal dwStreamNumber As Integer, ByVal dwCallbackReason As Integer, ByVal hSourceFile As Integer, ByVal hDestinationFile As Integer, ByVal lpData As Integer) As Integer
    ''' <summary>
    ''' Shows a hand cursor over any of the five buttons, and the MouseLeave handler below puts the
    ''' default cursor back.
    ''' </summary>
    Private Sub pbInfo_MouseEnter(sender As Object, e As EventArgs) Handles cancelBtn.MouseEnter, closeBtn.MouseEnter, backupBtn.MouseEnter, destBtn.MouseEnter, openLocationBtn.MouseEnter
        Me.Cursor = Cursors.Hand
    End Sub
    Private Sub pbCal_MouseLeave(sender As Object, e As EventArgs) Handles cancelBtn.MouseLeave, closeBtn.MouseLeave, backupBtn.MouseLeave, destBtn.MouseLeave, openLocationBtn.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub
    Dim m_ApplicationMode As AppMode
    Dim m_MDF_full_path As String
    Dim m_LDF_full_path As String
    ''' <summary>
    ''' Starts as a timestamped folder beside the data file and is replaced by the folder chosen in
    ''' destBtn_Click.
    ''' </summary>
    Dim m_BackupFolderName As String

    Dim m_DB_Server As SQLSMO_Interface
    Dim m_ConnToken As ConnectionToken
    ''' <summary>
    ''' Holds 0 to continue or 1 once the user confirms a cancel, and is reset to 0 at the start of
    ''' each backup run.
    ''' </summary>
    Dim m_CancelCopy As Integer

    ''' <summary>
    ''' The destination group box is moved onto the transfer group box's position so that the two
    ''' can be swapped in place during a backup.
    ''' </summary>
    Public Sub formInitialize(application_mode As AppMode, mdf_full_path As String, connect_token As ConnectionToken)
        CenterToParent()
        Me.Size = New Size(537, 305)
        Me.backupLocationGB.Location = Me.transferGB.Location
        Me.transferGB.Visible = False
        m_DB_Server = New SQLSMO_Interface
        m_ConnToken = connect_token
        m_ApplicationMode = application_mode
        m_MDF_full_path = mdf_full_path
        ' The data path's extension is changed to ".ldf", whatever its case.
        m_LDF_full_path = Path.ChangeExtension(m_MDF_full_path, ".ldf")
        m_CancelCopy = 0
        m_DB_Server.initialize(m_ConnToken, False, -1)
        Me.openLocationBtn.Visible = False
        Me.cancelBtn.Visible = False
        ' The Cancel and Close buttons share one spot and are toggled so that only one of them
        ' shows at a time.
        Me.cancelBtn.Location = Me.closeBtn.Location
        ' The timestamp is taken once here, when the form is set up, not when the backup starts.
        m_BackupFolderName = generateBackupFoldername(m_MDF_full_path)
        Me.destinationTB.Text = m_BackupFolderName
        Me.infoLabel.Text = MultiLang.Translate("Running this utility will create a back up of the database that is attached.")
    End Sub

    ''' <summary>
    ''' Refuses to start while installations reports more than zero "ui" processes. Any exception in
    ''' this handler is swallowed without a message.
    ''' </summary>
    Private Sub backupBtn_Click(sender As Object, e As EventArgs) Handles backupBtn.Click

        Try
            Dim inst As New installations
            Dim processRunning As Integer = inst.numberOfProcessRunning("ui")
            If processRunning > 0 Then
                MessageBox.Show(MultiLang.Translate("MCEGold is running.Please close MCEGold and try again."), MultiLang.Translate("MCEGold Running"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Me.openLocationBtn.Visible = False
                Me.backupBtn.Enabled = False
                Me.cancelBtn.Visible = True
                Me.cancelBtn.Enabled = True
                Me.closeBtn.Visible = False
                Me.backupLocationGB.Visible = False
                Me.transferGB.Visible = True
                ' Runs to completion on the UI thread. The lines after it restore the idle layout
                ' whatever the outcome, and backupDBSequence catches its own exceptions.
                backupDBSequence()
                Me.backupBtn.Enabled = True
                Me.cancelBtn.Visible = False
                Me.closeBtn.Visible = True
                Me.backupLocationGB.Visible = True
                Me.transferGB.Visible = False
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The order is fixed: check space, detach, copy, then reattach. The report favours a cancel
    ''' first, then an attach failure, then the copy result.
    ''' </summary>
    Private Sub backupDBSequence()
        Try
            m_CancelCopy = 0
            Dim fileInf As FileInfo
            Dim fileSize As Long
            Dim driveLetter As String
            Dim driveSize As Long
            fileInf = New FileInfo(m_MDF_full_path)
            ' The required space is the sum of both files, so a 500 MB data file and a 100 MB log
            ' need 600 MB free. A missing log counts as zero.
            fileSize = fileInf.Length
            fileInf = New FileInfo(m_LDF_full_path)
            If fileInf.Exists Then
                fileSize += fileInf.Length
            End If
            ' This gives the root of the target path, such as "C:\" for a folder on drive C, even
            ' though the folder does not exist yet.
            driveLetter = IO.Directory.GetDirectoryRoot(m_BackupFolderName)
            driveSize = installations.getAvailableSpaceInDrives(driveLetter)
            If (driveSize < fileSize) Then
                Me.infoLabel.Text = MultiLang.Translate("There isn't enough hard drive space available to create a backup.")
            Else

                Dim bolSuccess As Boolean
                Dim bolAttach As Boolean
                bolSuccess = m_DB_Server.detachDB(m_ConnToken.Database, True)
                If (bolSuccess) Then
                    bolSuccess = createBackupDatabase(m_MDF_full_path, m_LDF_full_path)
                    ' Reattaching is tried after every successful detach, even when the copy
                    ' failed or was cancelled, so the database is put back wherever possible.
                    bolAttach = m_DB_Server.attachDB(m_ConnToken.Database, m_MDF_full_path, m_LDF_full_path)
                    If m_CancelCopy = 1 Then
                        Me.infoLabel.Text = MultiLang.Translate("Backup sequence cancelled by user.")
                        Try
                            ' A non-recursive delete removes the folder only when it is empty, and
                            ' any exception is ignored.
                            Directory.Delete(m_BackupFolderName)
                        Catch ex As Exception
                        End Try
                    Else
                        If Not bolAttach Then
                            Me.infoLabel.Text = MultiLang.Translate("Could not attach database.")
                        Else
                            If bolSuccess Then
                                Me.infoLabel.Text = MultiLang.TranslateFormat("Database backup successfuly created in folder :{0} - {1}{0}", Environment.NewLine, m_BackupFolderName)
                                Me.openLocationBtn.Visible = True
                            Else
                                Me.infoLabel.Text = MultiLang.Translate("Database backup could not create backup files")
                            End If
                        End If
                    End If

                Else
                    Me.infoLabel.Text = MultiLang.Translate("Could not detach database. Backup Sequence Aborted.")
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "Backup sequence")
            Me.infoLabel.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Produces "Backup_" followed by a timestamp to the second, inside the data file's folder. Two
    ''' calls within the same second therefore give the same name.
    ''' </summary>
    Private Function generateBackupFoldername(ByVal src_file As String) As String
        Dim backupFolderName As String
        Dim fileInf As FileInfo
        Dim datestr As String
        fileInf = New FileInfo(src_file)
        datestr = Date.Now.ToString("yyyy_MM_dd_HH.mm.ss")
        backupFolderName = Path.Combine(fileInf.DirectoryName, "Backup_" & datestr)

        Return backupFolderName
    End Function

    ''' <summary>
    ''' Copies the data file, and then the log file unless a cancel came in during the first copy.
    ''' The result is True only when the data copy returned nonzero and both the source and copied
    ''' log files exist. Because of that rule, a missing source log makes it return False.
    ''' </summary>
    Private Function createBackupDatabase(ByVal mdf_full_path As String, ByVal ldf_full_path As String) As Boolean
        Dim bolSuccess As Boolean = False
        Dim fileInf As FileInfo
        Dim newFullPath As String
        Dim newLDF As String

        Dim callback As CopyProgressRoutine

        callback = New CopyProgressRoutine(AddressOf CopyProgress)

        Try

            Me.filePB.Maximum = 2
            Me.filePB.Value = 0
            fileInf = New FileInfo(mdf_full_path)
            System.IO.Directory.CreateDirectory(m_BackupFolderName)
            newFullPath = Path.Combine(m_BackupFolderName, fileInf.Name)
            ' The file bar is advanced before each copy, so it reads 1 of 2 during the data file
            ' and 2 of 2 during the log.
            Me.filePB.Value += 1
            Me.infoLabel.Text = MultiLang.TranslateFormat("Creating backup of - {0} {1}", Environment.NewLine, mdf_full_path)
            Me.fileTransferLabel.Text = MultiLang.Translate("Backing up file 1 of 2")
            ' Lets the labels repaint before CopyFileEx blocks the thread.
            Application.DoEvents()

            Dim mdfCopied As Integer = CopyFileEx(mdf_full_path, newFullPath, callback, 0, m_CancelCopy, 0)

            ' Checked between the two copies, so a cancel during the data copy skips the log copy
            ' entirely.
            If m_CancelCopy = 0 Then
                Me.sizePB.Value = 0
                Me.filePB.Value += 1
                Me.infoLabel.Text = MultiLang.TranslateFormat("Creating backup of - {0} {1}", Environment.NewLine, ldf_full_path)
                Me.fileTransferLabel.Text = MultiLang.Translate("Backing up file 2 of 2")
                Application.DoEvents()
                fileInf = New IO.FileInfo(ldf_full_path)
                newLDF = Path.Combine(m_BackupFolderName, fileInf.Name)

                CopyFileEx(ldf_full_path, newLDF, callback, 0, m_CancelCopy, 0)
                If (mdfCopied <> 0 And IO.File.Exists(newLDF) And IO.File.Exists(ldf_full_path)) Then
                    bolSuccess = True
                End If
            End If


        Catch ex As Exception
            Debug.DisplayError(ex, "Copying database")
        End Try

        Return bolSuccess

    End Function

    Private Function CopyProgress(ByVal total_file_size As Long, ByVal total_bytes_transferred As Long, ByVal stream_size As Long, ByVal stream_bytes_transferred As Long, ByVal dw_stream_number As Integer, ByVal dw_callback_reason As Integer, ByVal h_source_file As Integer, ByVal h_destination_file As Integer, ByVal lp_data As Integer) As Integer
        ' Percent of the current file, so 250 of 1000 bytes shows 25. Because the bar is reset
        ' between files, each file fills it from empty.
        Me.sizePB.Value = Convert.ToInt32(total_bytes_transferred / total_file_size * 100)
        ' Sizes are bytes divided by 1000, so 1,536,000 bytes shows as 1536.
        Me.sizeTransferLabel.Text = MultiLang.TranslateFormat("Transfer Progress : ( {0} / {1} ) KB", total_bytes_transferred / 1000, total_file_size / 1000)
        Application.DoEvents()
        ' DoEvents above lets a pending Cancel click set the flag, so the next callback returns 1
        ' and stops the native copy.
        Return m_CancelCopy
    End Function

    Private Sub closeBtn_Click(sender As Object, e As EventArgs) Handles closeBtn.Click
        Me.Close()
    End Sub

    Private Sub openLocationBtn_Click(sender As Object, e As EventArgs) Handles openLocationBtn.Click
        ' Opens the destination folder in Windows Explorer.
        System.Diagnostics.Process.Start("explorer.exe", m_BackupFolderName)
    End Sub

    Private Sub cancelBtn_Click(sender As Object, e As EventArgs) Handles cancelBtn.Click
        ' The default button is No. A Yes answer only sets the flag, which takes effect at the
        ' next progress callback or at the check between files.
        If MessageBox.Show(MultiLang.Translate("Are you sure you want to cancel the database backup?"),
                            MultiLang.Translate("Cancel backup?"),
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                            MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            m_CancelCopy = 1
            Me.cancelBtn.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The chosen folder replaces the timestamped default, so the files are copied straight into
    ''' it. Any exception here is ignored.
    ''' </summary>
    Private Sub destBtn_Click(sender As Object, e As EventArgs) Handles destBtn.Click
        Dim note_path_dlg As FolderBrowserDialog = New FolderBrowserDialog()

        Try
            note_path_dlg.RootFolder = Environment.SpecialFolder.Desktop
            note_path_dlg.Description = MultiLang.Translate("Select the location for the back up database")
            note_path_dlg.ShowNewFolderButton = True
            If note_path_dlg.ShowDialog() = DialogResult.OK Then
                m_BackupFolderName = note_path_dlg.SelectedPath
                Me.destinationTB.Text = m_BackupFolderName
            End If
        Catch ex As Exception
        End Try


    End Sub
End Class
