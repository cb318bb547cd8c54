' Records a schedule audit for an asset. The user supplies a subject, a note, an audit type and
' optional file attachments. Saving first stores the note and its attachments as an asset message,
' and only if that succeeds creates a schedule audit row that carries the new message's UUID.
' Callers set the asset, schedule, status, class, directory and assembly-location properties and
' pass the UI and data-access objects through setUiRef and setpdoRef before forminitialize, which
' reads all of them. Pending attachments live as rows of the temporary blob table's "item" table
' until the save copies them into the message template.
Imports System.ComponentModel
Imports System.Text
Imports System.IO
Imports util = belmemex.util

Public Class FormAudit
    ''' <summary>
    ''' Both references are late-bound Objects, so members such as activeSelection or getMsgTemplate
    ''' are resolved at run time and a wrong member name fails only when that line runs.
    ''' </summary>
    Private _ui As Object
    Private pdo As Object

    Private _assetUUID As String
    Private _assetOrgSite As String
    Private _assetName As String
    ''' <summary>
    ''' These start as "" rather than Nothing because fillAuditTemplate compares the schedule id
    ''' with "", and _msgUUID stays "" until a save finds the new message's UUID.
    ''' </summary>
    Private _msgClassID As String = ""
    Private _msgUUID As String = ""
    Private _scheduleID As String = ""
    Private _assemblyLocation As String
    Private _belmemexAsSectID As String
    Private _testTypeID As String
    Private _dateCreated As String
    ''' <summary>
    ''' loadAuditTypes leaves out the audit type whose code equals this value, so it must be set
    ''' before forminitialize.
    ''' </summary>
    Private _currentStatus As Integer
    ''' <summary>
    ''' Folder that DeleteAttachment deletes the attachment file from; deleting before setDirectory
    ''' is called throws inside DeleteAttachment and only shows "Delete attachment failed."
    ''' </summary>
    Private _blobDirInfo As DirectoryInfo
    Private _setMsgInfo As Boolean = False

    ''' <summary>
    ''' Gates the audit step in the toolbar handler; SaveNotesInfo and DeleteAttachment both set it.
    ''' </summary>
    Private _isMsgSaved As Boolean = False
    Private _blobXSDisSaved As Boolean = False
    Private _blobfileisSaved As Boolean = False

    ''' <summary>
    ''' Replaced in setMsgTemplate by the template pdo.getMsgTemplate returns; SaveNotesInfo adds
    ''' the message, asset-message and blob rows to it before sending it.
    ''' </summary>
    Private _msgTemplateDataSet As New DataSet
    ''' <summary>
    ''' Gets its schema from msg_blob_temp_data.xsd in forminitialize; its "item" table holds one
    ''' row per pending attachment, and the "name" column is what duplicate checks and deletes look
    ''' up.
    ''' </summary>
    Private _tempNotesBlobDataSet As New DataSet
    Private _notesBlobDataSet As New DataSet
    Private _notesDataSet As New DataSet
    ''' <summary>
    ''' Stays Nothing until forminitialize loads it; loadTests and fillAuditTemplate read only its
    ''' first schedule row.
    ''' </summary>
    Private _dsSchedule As DataSet = Nothing


    Private _content As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public WriteOnly Property setDirectory() As DirectoryInfo
        Set(ByVal Value As DirectoryInfo)
            _blobDirInfo = Value
        End Set
    End Property

    Public Property scheduleID() As String
        Get
            Return _scheduleID
        End Get
        Set(ByVal Value As String)
            _scheduleID = Value
        End Set
    End Property
    Public Property currentStatus() As Integer
        Get
            Return _currentStatus
        End Get
        Set(ByVal Value As Integer)
            _currentStatus = Value
        End Set
    End Property

    Public Property asset_UUID() As String
        Get
            Return _assetUUID
        End Get
        Set(ByVal Value As String)
            _assetUUID = Value
        End Set
    End Property


    Public Property asset_org_site() As String
        Get

            Return _assetOrgSite

        End Get
        Set(ByVal Value As String)
            _assetOrgSite = Value
        End Set

    End Property

    Public Property asset_name() As String
        Get
            Return _assetName
        End Get
        Set(ByVal Value As String)
            _assetName = Value
        End Set
    End Property
    Public Property setMsgInfo() As String
        Get
            Return _setMsgInfo
        End Get
        Set(ByVal Value As String)
            _setMsgInfo = Value
        End Set
    End Property
    Public Property msgClassID() As String
        Get
            Return _msgClassID
        End Get
        Set(ByVal Value As String)
            _msgClassID = Value
        End Set
    End Property


    ''' <summary>
    ''' Base folder against which the "Req" schema and data files are resolved.
    ''' </summary>
    Public WriteOnly Property setAssemblyLocation As String
        Set(ByVal value As String)
            _assemblyLocation = value
        End Set

    End Property
    Public Sub setUiRef(ByRef UI As Object)
        _ui = UI
    End Sub
    Public Sub setpdoRef(ByRef pdo As Object)
        Me.pdo = pdo
    End Sub

    ''' <summary>
    ''' Readies the audit of schedule scheduleID: the tester and asset labels, the message template,
    ''' the attachment table, the audit types offered and the schedule's tests.
    ''' </summary>
    Public Sub forminitialize()
        ' setMsgTemplate and loadAuditTypes catch their own errors, but a failure reading the
        ' schema file or the schedule skips every later step and is reported once through
        ' DisplayError.
        Try
            lblTester.Text = _ui.activeSelection.agent.agent_name
            lblAsset.Text = _assetName
            setMsgTemplate()
            _tempNotesBlobDataSet.ReadXml(System.IO.Path.Combine(_assemblyLocation, "Req", "msg_blob_temp_data.xsd"))
            loadAuditTypes()
            ' Tests are listed only when util.General.isValidDatatable accepts the returned
            ' schedule table, so an unknown schedule id leaves the list empty without an error.
            _dsSchedule = pdo.getAssetScheduleList(_scheduleID)
            If util.General.isValidDatatable(_dsSchedule, "q_belmemex_as_schedule") Then loadTests()
        Catch ex As Exception
            util.Debug.DisplayError(ex, "FormAudit.forminitialize")
        End Try
    End Sub

    ''' <summary>The note of the audit, with its attachments, saved to the asset (class msgClassID, type ScheduleAudit).</summary>
    Private Sub SaveNotesInfo()
        Try
            Dim return_ds As New DataSet
            ' UTC in the sortable "s" pattern plus a fixed nine-digit fraction, giving the shape
            ' yyyy-MM-ddTHH:mm:ss.000000000.
            _dateCreated = Date.Now.ToUniversalTime.ToString("s") + ".000000000"
            _content = rtbMessage.Text
            Global.Messaging.clsMsgUtil.InsertMessageRow(_msgTemplateDataSet, _ui.activeSelection.appMode, _ui.activeSelection.agent.agent_org_site, _ui.activeSelection.agent.agent_uuid, _msgClassID, CInt(messageTypes.ScheduleAudit), rtbMessage.Text, txtSubject.Text, _dateCreated)
            Global.Messaging.clsMsgUtil.InsertAssetMsgRow(_msgTemplateDataSet, _ui.activeSelection.appMode, _assetOrgSite, _assetUUID)
            ' Every pending attachment is copied into the template, so the message and its blobs
            ' go to the server in the one CreateAssetMsg call.
            For Each rowBlob As DataRow In _tempNotesBlobDataSet.Tables("item").Rows
                Global.Messaging.clsMsgUtil.InsertMsgBlobRow(_msgTemplateDataSet, _ui.activeSelection.appMode, rowBlob)
            Next
            ' On failure the pending attachments are cleared, so the user has to attach them again
            ' before another save.
            _isMsgSaved = pdo.CreateAssetMsg(_msgTemplateDataSet, return_ds, _ui.activeSelection.site.site_code)
            If _isMsgSaved Then
                ' This UUID is what fillAuditTemplate writes into the audit row's msg_UUID column.
                _msgUUID = FindMsgUUID(return_ds)
            Else
                MessageBox.Show(util.MultiLang.Translate("Creating Asset Message Failed!"))
                _tempNotesBlobDataSet.Tables("item").Rows.Clear()
            End If
        Catch ex As Exception
            ' Forcing False here keeps the toolbar handler from creating an audit for a message
            ' that may not exist.
            MessageBox.Show(util.MultiLang.Translate("Failed to save message info!"))
            _isMsgSaved = False
        End Try
    End Sub

    ''' <summary>The UUID the new note was given: from the insert's reply, else the asset's newest note.</summary>
    Private Function FindMsgUUID(ByVal return_ds As DataSet) As String
        ' Reply tables are searched in order, and within each one msg_UUID is tried before UUID; a
        ' table that has both columns and at least one row yields its msg_UUID.
        If return_ds IsNot Nothing Then
            For Each table As DataTable In return_ds.Tables
                For Each column_name As String In {"msg_UUID", "UUID"}
                    If table.Columns.Contains(column_name) AndAlso table.Rows.Count > 0 Then Return table.Rows(0)(column_name).ToString
                Next
            Next
        End If
        ' Fallback when the reply carries no UUID: the asset's message list sorted by gmt_created
        ' descending, taking the top row; this relies on the created-time strings sorting as text
        ' in time order.
        Dim list As DataSet = pdo.getAssetMsgList(_assetOrgSite, , _assetUUID)
        If util.General.isValidDatatable(list, "q_belmemex_asset_msg_list") Then
            Dim rows = list.Tables("q_belmemex_asset_msg_list").Select("", "gmt_created DESC")
            Return rows(0)("msg_UUID").ToString
        End If
        Return ""
    End Function

    ''' <summary>
    ''' One audit row in the template: the schedule (scheduleID, or where none was given, as by
    ''' "composeScheduleAudit", the schedule whose tests the window lists), its asset, the chosen
    ''' audit type (its code, site and id, which the audit list joins on), the agent, the time and the note.
    ''' </summary>
    Private Sub fillAuditTemplate(ByRef ds As DataSet)
        ' Each combo item is a ComboBox whose Tag holds its audit type row, as built in
        ' loadAuditTypes; callers must ensure an item is selected, which the toolbar handler
        ' checks.
        Dim audit_type As DataRow = CType(CBAuditTypes.SelectedItem, ComboBox).Tag
        Dim table As DataTable = ds.Tables("as_schedule_audit")
        Dim schedule_id As String = _scheduleID
        ' With no schedule id set, the id comes from the first row of the loaded schedule; if that
        ' is missing too, the audit row gets "".
        If schedule_id = "" AndAlso util.General.isValidDatatable(_dsSchedule, "q_belmemex_as_schedule") Then
            schedule_id = _dsSchedule.Tables("q_belmemex_as_schedule").Rows(0).Item("as_schedule_id").ToString
        End If
        ' The same id is offered under both as_sched_id and as_schedule_id, and the loop below
        ' writes only keys the template table has as columns, so either column name is filled and
        ' absent columns are skipped without error.
        Dim values As New Dictionary(Of String, Object) From {
            {"as_sched_id", schedule_id}, {"as_schedule_id", schedule_id},
            {"asset_UUID", _assetUUID}, {"asset_org_site", _assetOrgSite},
            {"as_sched_audit_type_code", audit_type("sched_audit_type_code")},
            {"as_sched_audit_db_site", audit_type("sched_audit_db_site")}, {"as_sched_audit_db_id", audit_type("sched_audit_db_id")},
            {"by_agent_uuid", _ui.activeSelection.agent.agent_uuid}, {"by_agent_site", _ui.activeSelection.agent.agent_org_site},
            {"gmt_audit", Date.Now.ToUniversalTime.ToString("s")}, {"msg_UUID", _msgUUID}}
        Dim row As DataRow = table.NewRow
        For Each pair In values
            If table.Columns.Contains(pair.Key) Then row(pair.Key) = pair.Value
        Next
        table.Rows.Add(row)
    End Sub

    Private Sub loadTests()
        Dim ds As New DataSet
        Dim ms As New MemoryStream
        Dim bytes As Byte()
        LBtests.Items.Clear()
        LBtests.DisplayMember = "Text"
        ' schedule_detail holds XML text; it is encoded to UTF-8 and the stream is rewound to
        ' position 0 so ReadXml starts reading at the first byte.
        bytes = System.Text.Encoding.UTF8.GetBytes(_dsSchedule.Tables("q_belmemex_as_schedule").Rows(0).Item("schedule_detail"))
        ms.Write(bytes, 0, bytes.Length)
        ms.Position = 0
        ds.ReadXml(ms)
        ' Test types for the schedule's own asset supply the display name for each scheduled
        ' action.
        Dim belmemex_as_sect_ds As DataSet = pdo.getBelmeMexTestTypesByAssetList(_dsSchedule.Tables("q_belmemex_as_schedule").Rows(0).Item("asset_org_site"), _dsSchedule.Tables("q_belmemex_as_schedule").Rows(0).Item("asset_UUID").ToString)
        Dim filter As String
        Dim drx As DataRow
        For Each dr As DataRow In ds.Tables("actions").Rows
            ' An action is matched on three keys together; the first match is used, and an action
            ' with no match throws, which forminitialize reports, leaving the list partly filled.
            filter = String.Format("belmemex_tech_class_id='{0}' AND belmemex_as_sect_id='{1}' AND test_type_id='{2}'", dr.Item("belmemex_tech_class_id"), dr.Item("belmemex_as_sect_id"), dr.Item("test_type_id"))
            drx = belmemex_as_sect_ds.Tables("q_belmemex_test_type_by_asset_id").Select(filter)(0)
            ' Items are added in the order of the "actions" rows, each pairing the action row with
            ' the matched test name.
            Dim xlb As New testListBoxItem(dr, drx.Item("test_name"))
            LBtests.Items.Add(xlb)

        Next
        LBtests.DisplayMember = "Text"
    End Sub
    Private Sub loadAuditTypes()
        Try
            Dim ds As DataSet = pdo.getScheduleAuditTypeList

            CBAuditTypes.Items.Clear()
            For Each dr As DataRow In ds.Tables("ref_BelmeMex_schedule_audit_type").Rows
                Dim op As Integer = CInt(dr.Item("sched_audit_type_code"))
                ' A type is offered only when lc_isUsed is true and its code differs from the
                ' current status.
                If dr.Item("lc_isUsed") = True And (Not (op = _currentStatus)) Then
                    ' In msg_inbox mode only code 13 passes; in other modes every type that passed
                    ' above is offered. For example, in inbox mode with a current status of 13 the
                    ' list is empty.
                    If _ui.activeselection.appmode <> util.AppMode.msg_inbox Or op = 13 Then
                        ' ComboBox objects serve as items so Text can be shown and Tag can carry
                        ' the type row that fillAuditTemplate reads.
                        Dim cb As New ComboBox
                        cb.Visible = True
                        cb.Text = dr.Item("name")
                        cb.Tag = dr
                        cb.DisplayMember = "Text"
                        CBAuditTypes.Items.Add(cb)
                    End If
                End If
            Next
            CBAuditTypes.DisplayMember = "Text"
        Catch ex As Exception
            MessageBox.Show(util.MultiLang.Translate("Error loading audit types.") & " " & ex.Message, util.MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Function createAudit(Optional ByVal configID As String = "") As Boolean
        Dim ds_reply As New DataSet
        Try
            ' A fresh template is fetched on each call; the reply dataset is not inspected, so
            ' True means only that no exception was thrown.
            Dim ds As DataSet = pdo.getAssetscheduleAuditTemplate
            fillAuditTemplate(ds)
            pdo.createAsScheduleAudit(ds, ds_reply, _ui.activeSelection.site.site_code)
            Return True
        Catch ex As Exception
            ' Any failure is shown to the user and reported to the caller as False.
            MessageBox.Show(util.MultiLang.Translate("Error creating the schedule audit.") & " " & ex.Message, util.MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    Private Sub setMsgTemplate()
        Try
            Dim dsMsgTemplate As New DataSet
            ' getMsgTemplate returns the template and fills dsMsgTemplate with field rows; the
            ' "title" and "data_value" rows go into the Tags that the KeyPress handlers read the
            ' "max" limit from.
            _msgTemplateDataSet = pdo.getMsgTemplate(_msgClassID, messageTypes.ScheduleAudit, dsMsgTemplate)
            Dim drs() As DataRow = dsMsgTemplate.Tables("msg").Select("name='title'")
            txtSubject.Tag = drs(0)
            drs = dsMsgTemplate.Tables("msg").Select("name='data_value'")

            ' If either row is missing, drs(0) throws before the controls are enabled, and only
            ' the error box is shown.
            rtbMessage.Tag = drs(0)
            txtSubject.Enabled = True
            rtbMessage.Enabled = True
        Catch ex As Exception
            MessageBox.Show(util.MultiLang.Translate("Error loading the message template.") & " " & ex.Message, util.MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) _
                                     Handles ToolBar1.ButtonClick
        Cursor.Current = Cursors.WaitCursor

        If e.Button Is savebutton Then
            Try


                ' Checks run in the order subject, note, audit type, and each failed check returns
                ' with the form still open.
                If txtSubject.Text.Trim = "" Then
                    MessageBox.Show(util.MultiLang.Translate("Please enter in a Message Subject."), util.MultiLang.Translate("Audit Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                If rtbMessage.Text.Trim = "" Then
                    MessageBox.Show(util.MultiLang.Translate("Please enter in a Message."), util.MultiLang.Translate("Audit Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                If CBAuditTypes.SelectedIndex = -1 Then
                    MessageBox.Show(util.MultiLang.Translate("Please select an ""Audit Type"" from the ComboBox."), util.MultiLang.Translate("Audit Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If


                ' The audit is created only after the message save succeeds; if the audit step
                ' fails, the message stays saved and the form stays open.
                SaveNotesInfo()

                If _isMsgSaved = True Then
                    If createAudit("") Then
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Me.Close()
                    End If
                End If

            Catch
                MessageBox.Show(util.MultiLang.Translate("Save failed!"), util.MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        ElseIf e.Button Is attachbutton Then
            Try
                AttachFile()
            Catch
                MessageBox.Show(util.MultiLang.Translate("Add Attachment failed!"), util.MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        ElseIf e.Button Is deletebutton Then
            Try
                ' The delete button requires a non-empty list and a selection; the Delete key path
                ' calls DeleteAttachment without these checks.
                If attachbox.Items.Count > 0 Then
                    If attachbox.SelectedItems.Count > 0 Then
                        DeleteAttachment()
                    Else
                        MessageBox.Show(util.MultiLang.Translate("Please select an attachment to delete."), util.MultiLang.Translate("No Attachment Selected"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show(util.MultiLang.Translate("There are no attachment's to delete."), util.MultiLang.Translate("Missing Attachment Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch
                MessageBox.Show(util.MultiLang.Translate("Delete Attachment failed!"), util.MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        ElseIf e.Button Is exitbutton Then
        End If
        Cursor.Current = Cursors.AppStarting
    End Sub
    Private Sub AttachFile()
        Dim blobData As String = ""
        Dim openFD As New OpenFileDialog()
        Dim filePath As String = Nothing
        Dim fileIndex As Integer = 0
        Dim fileName As String = Nothing
        Try
            openFD.RestoreDirectory = True
            If openFD.ShowDialog = DialogResult.OK Then
                'Creates the filePath variable from the openFD  
                filePath = openFD.FileName
                'Creates the BlobContent variable from the attach method
                blobData = attach(filePath)
                'Checks to see if the BlobContent is empty
                If blobData Is Nothing Then
                    'Error popup if BlobContent is empty
                    MessageBox.Show(util.MultiLang.Translate("ERROR! Can only add the file once as an attachment."), util.MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                Else
                    ' Splitting on both "/" and the platform separator leaves the file name as the
                    ' last piece, e.g. C:\docs\a.pdf gives a.pdf.
                    Dim fileNameArray As String() = filePath.Split("/"c, System.IO.Path.DirectorySeparatorChar)
                    Dim file_name As String = ""
                    fileIndex = fileNameArray.Length - 1
                    file_name = fileNameArray(fileIndex)
                    ' Single quotes are doubled for the Select expression, so O'Neil.txt is
                    ' matched as name = 'O''Neil.txt'.
                    Dim DuplDrs() As DataRow = _tempNotesBlobDataSet.Tables("item").Select("name = '" & file_name.Replace("'", "''") & "'")
                    If DuplDrs.Length > 0 Then
                        MessageBox.Show(util.MultiLang.Translate("Cannot attach file with duplicate name. Please try again."), util.MultiLang.Translate("File Attachment"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                    AddDataToTEMPBlob(blobData, filePath)
                    ' The name is listed only if AddDataToTEMPBlob actually added the row, since
                    ' that method returns early after showing its own message; this keeps the list
                    ' box and the table in step.
                    If _tempNotesBlobDataSet.Tables("item").Select("name = '" & file_name.Replace("'", "''") & "'").Length > 0 Then
                        attachbox.Items.Add(file_name)
                    End If
                End If
            End If
        Catch
            If blobData Is Nothing Then
                MessageBox.Show(util.MultiLang.Translate("ERROR! Can only add the file once as an attachment."), util.MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(util.MultiLang.Translate("Add Attachment failed!"), util.MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try
    End Sub

    Private Sub attachBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles attachbox.KeyUp
        If e.KeyCode = Keys.Delete Then
            DeleteAttachment()
        End If
    End Sub

    Private Sub DeleteAttachment()

        Dim index As Integer
        Dim filePath As String = ""
        Try

            Cursor.Current = Cursors.WaitCursor

            index = attachbox.SelectedIndex
            ' The row is found by the selected name with quotes doubled; with nothing selected the
            ' name is "" and no row matches.
            Dim drs() As DataRow = _tempNotesBlobDataSet.Tables("item").Select("name='" & Replace(CStr(attachbox.SelectedItem), "'", "''") & "'")
            If drs.Length > 0 Then
                Dim filename As String = drs(0).Item("name")
                filePath = System.IO.Path.Combine(_blobDirInfo.FullName, filename)
                drs(0).Delete()
                attachbox.Items.RemoveAt(index)
                ' Removes the row, the list entry and any file of the same name in the blob
                ' folder; File.Delete does not throw when that file does not exist.
                File.Delete(filePath)
            End If

            ' Accepts pending changes and writes them to msg_blob_data.xsd; success sets both
            ' flags to True and a write failure sets both to False.
            _notesBlobDataSet.AcceptChanges()
            Try
                _notesBlobDataSet.WriteXml(System.IO.Path.Combine(_assemblyLocation, "Req", "msg_blob_data.xsd"))
                _isMsgSaved = True
                _blobXSDisSaved = True
            Catch
                MessageBox.Show(util.MultiLang.Translate("Error with loading: ") & System.IO.Path.Combine(_assemblyLocation, "Req", "msg_blob_data.xsd"))
                _blobXSDisSaved = False
                _isMsgSaved = False
            End Try

        Catch
            MessageBox.Show(util.MultiLang.Translate("Delete attachment failed."))
        End Try
        Cursor.Current = Cursors.AppStarting
    End Sub
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' Places the form at a fixed screen position once the base load has run.
        Left = 200
        Top = 200
    End Sub


    ' Convert a string into an array of bytes
    Public Shared Function ConvertStringToByteArray(ByVal stringToConvert As String) As Byte()
        ' UnicodeEncoding yields UTF-16 little-endian without a byte order mark, two bytes per
        ' character, so "AB" becomes 4 bytes.
        Return (New UnicodeEncoding).GetBytes(stringToConvert)
    End Function 'ConvertStringToByteArray


    Private Sub AddDataToTEMPBlob(ByVal Blob As String, ByVal FilePath As String)

        Dim fileIndex As Integer = 0
        Dim arrayIndex As Integer = 0
        Dim file_name As String = ""
        Dim file_ext As String = ""
        Dim drNew As DataRow

        ' Blob must be Base64 text; anything else throws out of this method, and AttachFile then
        ' shows "Add Attachment failed!" because blobData is not Nothing.
        Dim blob_bytes As Byte() = Convert.FromBase64String(Blob)
        ' Attachment times use the plain "s" pattern without the fraction that message times get.
        _dateCreated = Date.Now.ToUniversalTime.ToString("s")
        Dim strName As String() = FilePath.Split("/"c, System.IO.Path.DirectorySeparatorChar)

        'file name isolation
        fileIndex = strName.Length - 1
        file_name = strName(fileIndex)

        'file character isolation (parce extension)
        Try
            ' The extension is the last dot-separated part, e.g. report.v2.pdf gives pdf, and a
            ' name with no dot such as README gives "".
            strName = file_name.Split(".")
            fileIndex = strName.Length - 1

            'if search positive, file_ext = last extension.
            If fileIndex > 0 Then
                file_ext = strName(fileIndex)
            Else
                file_ext = ""
            End If
        Catch
            MessageBox.Show(util.MultiLang.Translate("Error with saving the file extension."))
            Cursor.Current = Cursors.AppStarting
            Return
        End Try

        'create datarow for blob
        Try
            ' Relies on the name, extension, gmt_created and image_data columns defined by the
            ' temporary blob schema.
            drNew = _tempNotesBlobDataSet.Tables("item").NewRow

            drNew("name") = file_name
            drNew("extension") = file_ext
            drNew("gmt_created") = _dateCreated
            drNew("image_data") = blob_bytes
            _tempNotesBlobDataSet.Tables("item").Rows.Add(drNew)

        Catch
            MessageBox.Show(util.MultiLang.Translate("Error with saving Message Blob Data."))
            Cursor.Current = Cursors.AppStarting
            Return
        End Try
    End Sub
    Private Sub txtSubject_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtSubject.KeyPress
        Try
            Dim dr As DataRow = sender.tag
            ' The limit comes from the template row in the Tag; at max characters any key except
            ' Backspace is refused. With max 50 and 50 characters typed, "x" is dropped but
            ' Backspace still works. Any error, such as a missing Tag, is swallowed and leaves
            ' typing unlimited.
            Dim max As Integer = dr.Item("max")
            If sender.Text.Length >= max And e.KeyChar <> Chr(Keys.Back) Then e.Handled = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub rtbMessage_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles rtbMessage.KeyPress
        Try
            ' Same length rule as the subject, using the limit from the "data_value" row.
            Dim dr As DataRow = sender.tag
            Dim max As Integer = dr.Item("max")
            If sender.Text.Length >= max And e.KeyChar <> Chr(Keys.Back) Then e.Handled = True
        Catch ex As Exception

        End Try
    End Sub
End Class
