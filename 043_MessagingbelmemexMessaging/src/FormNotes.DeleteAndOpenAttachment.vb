' Handles two FormNotes actions: deleting the selected message, and opening or saving an
' attachment chosen in ComboBox1. Deletion first refreshes the right flags through checkRights. It
' then reads the tags of the selected message type and subject, loads the message through PdO, and
' either removes it or marks it as trashed before calling refreshMsgScreen. Attachment handling
' writes the blob to the blob directory when no file is there yet, checks candidate paths with
' IsInsideFolder, and then opens or saves the file depending on the choice made in
' FormQuestionBox.
Imports System.ComponentModel
Imports FarPoint.Win.Spread
Imports belmemex.BaseGrid
Imports belmemex.util
Imports AxRICHTEXTLib
Imports System.IO
Imports System.Data.SqlTypes
Imports belmemex.EnhancedListView
Imports System.Math

Partial Public Class FormNotes
    Inherits BelmemexForm


    ''' <summary>
    ''' Requires one MenuListView item and one SubjectListView item to be selected; each refusal or
    ''' cancel exits before anything is changed.
    ''' </summary>
    Private Sub DeleteMsg()
        Dim rtn As Boolean
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim result As DialogResult
        Dim td As MsgTagData
        ' Must run before _editRight is tested, because checkRights is what sets that flag from
        ' the agent's MessageDelete right.
        checkRights()
        If _editRight = False Then
            MessageBox.Show(MultiLang.Translate("Not authorized to delete messages for assets in this site."),
                MultiLang.Translate("Authorization Denied"),
                MessageBoxButtons.OK,
                MessageBoxIcon.Error)
        Else

            If MenuListView.SelectedItems.Count < 1 Then
                MessageBox.Show(MultiLang.Translate("Please select a message type."),
                    MultiLang.Translate("Delete Message"),
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Information)
                Exit Sub
            End If

            If SubjectListView.SelectedItems.Count < 1 Then
                MessageBox.Show(MultiLang.Translate("Please select a message to delete."),
                    MultiLang.Translate("Delete Message"),
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Information)
                Exit Sub
            End If

            rtn = True
            ds = New DataSet
            Try
                ' Only the first selected subject is deleted, even when several are selected.
                td = DirectCast(SubjectListView.SelectedItems(0).Tag, MsgTagData)

                ' Event messages have their own lookup and removal calls and always get a
                ' permanent delete, whatever message class is selected in the menu.
                If td.mcegold_msg_type = messageTypes.EACEventMessages Then
                    ds = CType(PdO.getEventMsgListWithNoData(td.msg_UUID.ToString),
                         DataSet)

                    ' Zero rows means the message no longer exists, so the list is refreshed to
                    ' drop the stale entry instead of asking for confirmation.
                    If ds.Tables(0).Rows.Count = 0 Then
                        result = MessageBox.Show(MultiLang.Translate("This message has already been deleted."),
                            MultiLang.Translate("Delete Message"),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
                        refreshMsgScreen()
                        Exit Sub
                    End If
                    result = MessageBox.Show(MultiLang.TranslateFormat("This will permanently delete this message.{0}Are you sure you want to continue?",
                        Environment.NewLine),
                        MultiLang.Translate("Delete Message"),
                        MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question)
                    If result = DialogResult.No Then Exit Sub

                    Try
                        If ds.Tables(0).Rows.Count > 0 Then

                            rtn = PdO.removeEventMsg(ds)

                            If rtn = False Then
                                MessageBox.Show(MultiLang.Translate("ERROR! Unable to delete Message."),
                                    MultiLang.Translate("Error"),
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                            End If
                        End If

                    Catch ex As Exception
                        ' Rethrowing sends the error to the outer handler, which shows the generic
                        ' failure message and skips refreshMsgScreen.
                        Throw
                    End Try


                Else

                    ds = CType(PdO.getMsg(td.msg_UUID.ToString),
                         DataSet)

                    ' Class "1" is a soft delete: rows are updated through editMsg rather than
                    ' removed.
                    If MenuListView.SelectedItems(0).Tag.msg_class_id = "1" Then
                        If ds.Tables("q_belmemex_msg").Rows.Count = 0 Then
                            result = MessageBox.Show(MultiLang.Translate("This message has already been deleted."),
                                MultiLang.Translate("Delete Message"),
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Warning)
                            refreshMsgScreen()
                            Exit Sub
                        End If
                        result = MessageBox.Show(MultiLang.Translate("Are you sure you want to send this message to the trash can."),
                            MultiLang.Translate("Delete Message"),
                            MessageBoxButtons.YesNo,
                            MessageBoxIcon.Question)
                        If result = DialogResult.No Then Exit Sub

                        ' Every table in the message DataSet that has a status column is updated,
                        ' not only q_belmemex_msg, so related rows move together.
                        For Each dt In ds.Tables
                            If dt.Columns.Contains("rstat_type_code") Then
                                For Each dr In dt.Rows
                                    dr.Item("rstat_type_code") = 3
                                    ' Tables without lc_ispending, such as asset_label, get only
                                    ' the status change.
                                    If Not dt.Columns.Contains("lc_ispending") Then
                                        '--  asset_label has no lc_ispending column to set
                                    ElseIf UI.activeSelection.appMode = AppMode.SentTrash Then
                                        dr.Item("lc_ispending") = 2
                                    Else
                                        dr.Item("lc_ispending") = 0
                                    End If
                                Next
                            End If
                        Next

                        ' The edited DataSet is saved under the site code of the active selection.
                        PdO.editMsg(ds, UI.activeSelection.site.site_code)
                    ElseIf (MenuListView.SelectedItems(0).Tag.msg_class_id = "") And (MenuListView.SelectedItems(0).Tag.msg_type_id = "-1") Then
                        result = MessageBox.Show(MultiLang.TranslateFormat("This will permanently delete this message.{0}Are you sure you want to continue?",
                            Environment.NewLine),
                            MultiLang.Translate("Delete Message"),
                            MessageBoxButtons.YesNo,
                            MessageBoxIcon.Question)
                        If result = DialogResult.No Then Exit Sub
                        Try
                            If ds.Tables("q_belmemex_msg").Rows.Count > 0 Then

                                rtn = PdO.removeMsg(ds)

                                If rtn = False Then
                                    MessageBox.Show(MultiLang.Translate("ERROR! Unable to delete Message."),
                                MultiLang.Translate("Error"),
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
                                End If
                            End If

                        Catch ex As Exception
                            Throw
                        End Try
                    End If

                End If
                ' Runs after every branch that does not exit early, including a removal that
                ' reported failure.
                refreshMsgScreen()
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("ERROR! Failed to delete message."),
                    MultiLang.Translate("Error"),
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Selecting an attachment fetches it from the database into the blob directory if needed, then
    ''' asks whether to open or save it.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged

        Cursor.Current = Cursors.WaitCursor
        ' The name comes from the item's tag; strFile is built from this name before any database
        ' read.
        Dim filename As String = CStr(ComboBox1.SelectedItem.tag.attachment_name)
        Dim p As New Process
        Dim tempFolder As String
        tempFolder = Path.Combine(AssemblyLocation, "Temp")
        Dim dsBlob As New DataSet
        Dim image_data() As Byte

        'Read blob data from database and put it to Temporary blob images folder
        Dim strFile As String = Path.Combine(_blobDirectoryInfo.FullName, filename)
        ' A name that resolves outside the blob directory, for example one holding "..\", stops
        ' the handler before any file is written.
        If Not IsInsideFolder(_blobDirectoryInfo.FullName, strFile) Then
            Cursor.Current = Cursors.AppStarting
            Exit Sub
        End If
        ' An existing file in the blob directory is reused, so the blob is fetched from the
        ' database only the first time.
        If Not File.Exists(strFile) Then
            dsBlob = CType(PdO.getMsgBlobData(ComboBox1.SelectedItem.tag.msg_blob_data_id), DataSet)
            Try
                If dsBlob.Tables("q_belmemex_msg_blob_data").Rows.Count > 0 Then
                    With dsBlob.Tables("q_belmemex_msg_blob_data").Rows(0)
                        ' filename is replaced by the stored name, which is used for the
                        ' temp-folder path checks below, while strFile keeps the tag-based path.
                        filename = CStr(.Item("name"))
                        image_data = CType(.Item("image_data"), Byte())
                    End With
                Else
                    MessageBox.Show(MultiLang.Translate("No files found."),
                        MultiLang.Translate("Error"),
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error)
                    Cursor.Current = Cursors.AppStarting
                    Exit Sub
                End If

                ' File.Create overwrites any file already at strFile.
                Using fstream As FileStream = File.Create(strFile)
                    Dim bwriter As BinaryWriter = New BinaryWriter(fstream)
                    bwriter.Write(image_data)
                    bwriter.Close()
                End Using
            Catch ex As Exception
                ' The partial file is deleted so that the next selection retries the database read
                ' instead of reusing a broken file; errors from this cleanup are ignored.
                Try
                    If File.Exists(strFile) Then File.Delete(strFile)
                Catch
                End Try
                Cursor.Current = Cursors.AppStarting
                MessageBox.Show(MultiLang.Translate("Cannot open attachment. Please try again."),
                    MultiLang.Translate("Error"),
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error)
                Exit Sub
            End Try
        End If

        ' Both the concatenated form and the Path.Combine form are checked, because the open and
        ' save steps below build the path the first way and the Open With fallback builds it the
        ' second way.
        If Not IsInsideFolder(tempFolder, String.Concat(tempFolder, Path.DirectorySeparatorChar, filename)) OrElse
            Not IsInsideFolder(tempFolder, Path.Combine(tempFolder, filename)) Then
            Cursor.Current = Cursors.AppStarting
            Exit Sub
        End If

        Try
            Dim fileConditionQuest As New FormQuestionBox
            fileConditionQuest.AttachmentFileName = filename
            fileConditionQuest.forminitialize()
            fileConditionQuest.ShowDialog()

            ' Closing the question box without applying leaves the file unopened and unsaved.
            If fileConditionQuest.applyClicked Then
                If fileConditionQuest.FileCondition = "OPEN" Then
                    Try
                        ' The question box is disposed before the process starts, so it is not
                        ' kept open while the shell launches the file.
                        fileConditionQuest.Dispose()
                        p.StartInfo.FileName = String.Concat(tempFolder, Path.DirectorySeparatorChar, filename)
                        p.StartInfo.Verb = "Open"
                        p.StartInfo.CreateNoWindow = True
                        p.Start()
                    Catch errX As Win32Exception
                        ' Only the "no associated application" error falls back to the Windows
                        ' Open With dialog; any other native error is ignored here.
                        If errX.NativeErrorCode = ERROR_NO_APPLICATION_IS_ASSOCIATED_WITH_THE_SPECIFIED_FILE_FOR_THIS_OPERATION Then
                            Process.Start("rundll32.exe", "shell32.dll, OpenAs_RunDLL " & Path.Combine(tempFolder, filename))
                        End If
                    End Try
                ElseIf fileConditionQuest.FileCondition = "SAVE" Then
                    Try
                        Dim saveFileDialog1 As New SaveFileDialog()
                        saveFileDialog1.FileName = filename
                        saveFileDialog1.InitialDirectory = CStr(UI.GetFileSaveLocation)
                        saveFileDialog1.Filter = String.Concat(MultiLang.Translate("All files (*.*)"), "|*.*")
                        saveFileDialog1.Title = MultiLang.Translate("Save File As")
                        saveFileDialog1.RestoreDirectory = True

                        If saveFileDialog1.ShowDialog = DialogResult.OK Then
                            ' The chosen folder is remembered before the copy, so it is kept even
                            ' if the copy then fails.
                            UI.UpdateDefaultSaveLocation(saveFileDialog1.FileName)
                            ' The final argument True lets the copy overwrite an existing file the
                            ' user chose in the dialog.
                            File.Copy(String.Concat(tempFolder, Path.DirectorySeparatorChar, filename), saveFileDialog1.FileName, True)
                        End If
                    Catch errXX As Exception
                        MessageBox.Show(MultiLang.Translate("Cannot save file. Please try again."),
                                MultiLang.Translate("Save Attachment Error"),
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Hand)
                    End Try
                End If
            End If
        Catch eX As Win32Exception
            ' Only Win32Exception is caught here; other exceptions from the question box or its
            ' disposal propagate to the caller.
            MessageBox.Show(eX.Message)
        End Try

        ' Every early exit above also resets the cursor to AppStarting before leaving.
        Cursor.Current = Cursors.AppStarting

    End Sub

    '''<summary>
    ''' Checks rights 
    ''' </summary>

    Private Sub checkRights()
        ' Any exception is swallowed, so the four right flags keep whatever values they had before
        ' this call.
        Try
            ' Administrator mode gets all four rights without querying agentrights.
            If UI.activeSelection.appMode <> AppMode.Administrator Then
                _createRight = CBool(UI.activeselection.agentrights.checkRights(agentRightsEnum.MessageCreate))
                _editRight = CBool(UI.activeselection.agentrights.checkRights(agentRightsEnum.MessageDelete))
                _manageScheduleRight = CBool(UI.activeselection.agentrights.checkRights(agentRightsEnum.AssetScheduleManage))
                _updateScheduleRight = CBool(UI.activeselection.agentrights.checkRights(agentRightsEnum.AssetScheduleUpdate))
            Else
                _createRight = True
                _editRight = True
                _manageScheduleRight = True
                _updateScheduleRight = True
            End If
        Catch eX As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when candidate resolves to a path beneath baseFolder; any exception from
    ''' path resolution gives False.
    ''' </summary>
    Private Shared Function IsInsideFolder(baseFolder As String, candidate As String) As Boolean
        Try
            ' The base path is normalised to end in exactly one separator. For example
            ' "C:\app\Temp\" becomes "C:\app\Temp\", so a sibling such as "C:\app\TempOld\x" fails
            ' the prefix test.
            Dim basePath As String = Path.GetFullPath(baseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim fullPath As String = Path.GetFullPath(candidate)
            ' The candidate is fully resolved first, so "C:\app\Temp\..\x.txt" becomes
            ' "C:\app\x.txt" and fails the test. The comparison ignores case.
            Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the first selected MenuListView item, so at least one item must be selected. It is
    ''' True only when the class is "1" and the type is AssetSchedule; And evaluates both tests.
    ''' </summary>
    Private Function isSchedulerSelected() As Boolean
        If (MenuListView.SelectedItems(0).Tag.msg_class_id = "1") And (MenuListView.SelectedItems(0).Tag.msg_type_id = messageTypes.AssetSchedule) Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
