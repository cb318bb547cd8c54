' Edits one EAM record or adds a new one linked to an EAC; formInitialize must run first, since it
' stores the caller's _pdo object and agent and site details, drops a tab page by mode and, in
' edit mode, loads the record into the boxes and mode combo. The update button runs editEAM, which
' copies edited fields into the loaded DataSet, saves it through _pdo, queues a sync task for the
' EAC and appends a history row. The add button creates a new EAM row, links it to _eacUUID and
' records history. Every timestamp written comes from getNowGMTString.
Imports belmemex.eac
Imports belmemex.general
Imports belmemex.util

Public Class FormEAMAddEdit

    ''' <summary>
    ''' Key used by editEAM for the assignment check, the sync payload and the history row; it stays
    ''' empty when the form opens in add mode.
    ''' </summary>
    Private _eamUUID As String = ""                                                 ' for edit mode
    Private _eacUUID As String = ""
    Private _eamDS As DataSet                                                       ' object that gets updated or gets created and updated on EAC
    Private _agentOrgSite As String = ""                                            ' who is logged in
    Private _agentUUID As String = ""                                               ' who is logged in
    Private _siteCode As String = ""                                                ' on which site they are logging into 
    Private _formMode As Integer = 0                                                ' determine if opened as edit or add new
    Private _pdo As Object                                                          ' the primary data object interface 
    ''' <summary>
    ''' Set only in edit mode, from the combo item chosen at load, so it holds "1" or "3" even if
    ''' the stored value matched neither.
    ''' </summary>
    Private _initialMultiMode As String                                             ' the edit act as reference if the multimode was changes on edit
    ''' <summary>
    ''' editEAM sets this after its save call whatever that call returned; the add-to-EAC path never
    ''' sets it.
    ''' </summary>
    Public CHANGES_MADE As Boolean = False                                           ' to track if changes were made to this form for the parent to check 

    Public Sub formInitialize(form_mode As Integer, ByRef pdo_obj As Object, agent_org_site As String, agent_uuid As String,
                              Optional eam_uuid As String = "", Optional eac_uuid As String = "",
                              Optional site_code As String = "")
        Me.CenterToParent()

        '-- set common components
        eamSerialNumTB.ReadOnly = True
        eamMultiModeCB.Enabled = True

        _pdo = pdo_obj
        _agentOrgSite = agent_org_site
        _agentUUID = agent_uuid
        _eamUUID = eam_uuid
        _eacUUID = eac_uuid
        _siteCode = site_code
        addEAMRBFromNewEntry.Checked = True

        ' Must run before the Select below, because the edit branch searches eamMultiModeCB's
        ' items for the stored mode.
        Call buildMultiModeCBs()

        '-- initialize data objects
        _eamDS = New DataSet
        eamSerialNumTB.ReadOnly = True
        eamNameTB.ReadOnly = True
        eamIPTB.ReadOnly = True

        ' Modes 0 and 1 drop the first tab page and mode 3 drops the second; any other value keeps
        ' both pages.
        Select Case form_mode
            Case 0, 1                                    ' add-new/edit single 
                TabControl1.TabPages.RemoveAt(0)

                If form_mode = 0 Then
                    Me.Text = "Add New PdMAEYE"
                    cmdBtn.Text = "Add New PdMAEYE"

                    ' In add mode the DataSet is the template from _pdo, the boxes stay blank and
                    ' _initialMultiMode is left unset.
                    _eamDS = _pdo.getEAMTemplate()
                Else
                    Me.Text = "Edit PdMAEYE - " & eam_uuid
                    cmdBtn.Text = "Update PdMAEYE"

                    _eamDS = _pdo.getEAMList(eam_uuid)
                    ' Only the first row of the first table is read, so an empty result throws
                    ' here.
                    With _eamDS.Tables(0).Rows(0)
                        eamNameTB.Text = .Item("user_tag_ident").ToString
                        eamSerialNumTB.Text = .Item("serial").ToString
                        eamUserSerialNumTB.Text = .Item("user_serial").ToString
                        eamIPTB.Text = .Item("conn_info").ToString

                        ' find the list 
                        Dim selected_idx As Integer = 0
                        Dim multi_mode_bitem As multiModeBItem
                        ' Finds the combo item whose MULTI_MODE equals the stored value, e.g.
                        ' stored "3" selects index 1 (Trio); an unmatched value keeps index 0
                        ' (Single, "1"), which then also becomes the initial mode.
                        For item_idx As Integer = 0 To eamMultiModeCB.Items.Count - 1
                            multi_mode_bitem = eamMultiModeCB.Items(item_idx)
                            If multi_mode_bitem.MULTI_MODE = .Item("multi_mode").ToString Then
                                selected_idx = item_idx
                                Exit For
                            End If
                        Next
                        eamMultiModeCB.SelectedIndex = selected_idx
                        multi_mode_bitem = eamMultiModeCB.SelectedItem
                        _initialMultiMode = multi_mode_bitem.MULTI_MODE
                    End With
                End If
            Case 3
                TabControl1.TabPages.RemoveAt(1)
        End Select
    End Sub


    Private Sub buildMultiModeCBs()
        ' add new entry combo box
        eamMultiModeCB.Items.Clear()
        ' Each combo gets its own item instances; index 0, Single with value "1", is the default
        ' in both, so a selection always exists.
        Dim multiModeB As New multiModeBItem("Single", "1")
        eamMultiModeCB.Items.Add(multiModeB)
        multiModeB = New multiModeBItem("Trio", "3")
        eamMultiModeCB.Items.Add(multiModeB)
        eamMultiModeCB.SelectedIndex = 0    ' default value

        ' add from existing entry combo box 
        eamNewMultiModeCB.Items.Clear()
        multiModeB = New multiModeBItem("Single", "1")
        eamNewMultiModeCB.Items.Add(multiModeB)
        multiModeB = New multiModeBItem("Trio", "3")
        eamNewMultiModeCB.Items.Add(multiModeB)
        eamNewMultiModeCB.SelectedIndex = 0 ' default value
    End Sub

    Private Sub cmdBtn_Click(sender As Object, e As EventArgs) Handles cmdBtn.Click
        Call editEAM()
    End Sub

    Private Sub editEAM()
        Dim msg As String

        Dim multi_mode_bitem As multiModeBItem = eamMultiModeCB.SelectedItem
        ' VB's string <> treats Nothing as an empty string, so when _initialMultiMode was never
        ' set, any selection counts as a change and the link check runs.
        If multi_mode_bitem.MULTI_MODE <> _initialMultiMode Then
            ' check for links once the multimode changed 
            Dim link_eam_ds As New DataSet

            link_eam_ds = _pdo.getEAMAssignments(_eamUUID)

            ' A single assignment row with a non-null segment_uuid aborts before anything is
            ' written; rows whose segment_uuid is null do not block.
            If link_eam_ds.Tables(0).Select("segment_uuid is not null").Length > 0 Then
                MessageBox.Show(MultiLang.TranslateFormat("There are segments linked to this PdMAEYE.{0}Please unlink those before proceeding", Environment.NewLine),
                                MultiLang.Translate("Existing Links"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If

        ' Only name, user serial and mode are copied back; serial and IP boxes are read-only, so
        ' the loaded values pass through unchanged.
        With _eamDS.Tables(0).Rows(0)
            .Item("user_tag_ident") = Me.eamNameTB.Text.Trim
            .Item("user_serial") = Me.eamUserSerialNumTB.Text.Trim
            .Item("multi_mode") = multi_mode_bitem.MULTI_MODE
        End With

        msg = MultiLang.Translate("PdMAEYE Updated")
        ' The result only picks the message; the sync task, CHANGES_MADE and history below run
        ' either way.
        If Not _pdo.editEAM(_eamDS) Then
            msg = MultiLang.Translate("PdMAEYE Update FAILED")
        End If

        MessageBox.Show(msg, MultiLang.Translate("Update"),
                        MessageBoxButtons.OK, MessageBoxIcon.Information)

        '-- update EAC
        Dim eacBOD As New eacDefinitions.bodInterface("processSyncEAMTableInfo",
                                                      """eam_uuid"": """ + _eamUUID + """")
        ' The payload pairs the command name with a JSON fragment; for _eamUUID "A1" the fragment
        ' is "eam_uuid": "A1".
        Call createEacTask(_eacUUID, eacBOD.getJsonString)

        ' record as change to eam 
        CHANGES_MADE = True
        ' Action type 3 marks an update (the add path uses 1); the payload is the whole edited
        ' DataSet as XML.
        addToEAMHistory(_eamUUID, _eamDS.GetXml, 3)
EndRoutine:
    End Sub

    Private Sub createEacTask(eac_uuid As String, data_value_json_format As String)
        Try
            Dim eacTask_ds As New DataSet
            Dim eamOnEAC_ds As New DataSet
            Dim eacTask_dr As DataRow
            Dim nowDate As String = getNowGMTString()

            ' The fetched DataSet serves only for its table schema: clearing rows and calling
            ' AcceptChanges leaves the row added below as the only pending change when it is
            ' saved.
            eacTask_ds = _pdo.getEACTaskQueue(, , , , , , , , , True, )
            eacTask_ds.Tables(0).Rows.Clear()
            eacTask_ds.AcceptChanges()

            eacTask_dr = eacTask_ds.Tables(0).NewRow
            eacTask_dr.Item("eac_uuid") = eac_uuid
            eacTask_dr.Item("gmt_request_time") = nowDate
            eacTask_dr.Item("org_agent_site") = _agentOrgSite
            eacTask_dr.Item("agent_uuid") = _agentUUID
            ' The task starts as incomplete and pending (completed "0", lc_isPending "1"), with
            ' request and last-updated times equal.
            eacTask_dr.Item("priority") = "10"
            eacTask_dr.Item("completed") = "0"
            eacTask_dr.Item("gmt_last_updated") = nowDate
            ' Unlike the history row, this one leaves last_upd_db_site empty instead of using
            ' _siteCode.
            eacTask_dr.Item("last_upd_db_site") = ""
            eacTask_dr.Item("last_upd_db_id") = "1"
            eacTask_dr.Item("rstat_type_code") = "1"
            eacTask_dr.Item("lc_isPending") = "1"
            eacTask_dr.Item("data_value") = data_value_json_format

            eacTask_ds.Tables(0).Rows.Add(eacTask_dr)
            ' Any exception in this method is caught and dropped, so a failed queue write leaves
            ' no trace and editEAM continues.
            _pdo.createEACTaskQueue(eacTask_ds, eamOnEAC_ds)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds one history row from the template, stamped with the agent, site and current UTC time,
    ''' and saves it through _pdo.
    ''' </summary>
    Private Sub addToEAMHistory(eam_uuid As String, data_value As String, action_type As Integer)
        Try
            Dim eamHistory_ds As New DataSet
            Dim eamHistory_dr As DataRow
            Dim nowDate As String = getNowGMTString()

            '-- get template and define row
            eamHistory_ds = _pdo.getEAMHistoryTemplate()

            '-- add necessary fields
            eamHistory_dr = eamHistory_ds.Tables(0).NewRow
            eamHistory_dr.Item("eam_UUID") = eam_uuid
            eamHistory_dr.Item("event_date") = nowDate
            eamHistory_dr.Item("action_type") = action_type
            eamHistory_dr.Item("data_value") = data_value
            eamHistory_dr.Item("org_agent_site") = _agentOrgSite
            eamHistory_dr.Item("agent_uuid") = _agentUUID
            eamHistory_dr.Item("gmt_last_updated") = nowDate
            eamHistory_dr.Item("last_upd_db_site") = _siteCode
            eamHistory_dr.Item("last_upd_db_id") = "0"
            eamHistory_dr.Item("rstat_type_code") = "1"
            eamHistory_dr.Item("lc_IsPending") = "0"
            eamHistory_ds.Tables(0).Rows.Add(eamHistory_dr)

            ' save
            If _pdo.createEAMHistory(eamHistory_ds) Then
                Debug.WriteLine("couldn't add eam history")
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "error adding to eam history")
        End Try
    End Sub

    Private Sub addEAMRBFromNewEntry_CheckedChanged(sender As Object, e As EventArgs) Handles addEAMRBFromNewEntry.CheckedChanged
        ' The radio button decides which inputs are usable: the existing-entry combo or the new
        ' name and serial boxes.
        If Me.addEAMRBFromNewEntry.Checked Then
            eamCB.Enabled = False
            eamNewNameTB.Enabled = True
            eamNewSerialNumTB.Enabled = True
        Else
            eamCB.Enabled = True
            eamNewNameTB.Enabled = False
            eamNewSerialNumTB.Enabled = False
        End If
    End Sub

    Private Sub addEAMToEACBtn_Click(sender As Object, e As EventArgs) Handles addEAMToEACBtn.Click
        Try
            ' Only the new-entry option writes anything here.
            If addEAMRBFromNewEntry.Checked Then
                Dim eamOnEAC_ds As New DataSet
                Dim nowDate As String = getNowGMTString()

                ' first add to the eam and eam_on_eac tables 
                '    -----------------    add to eam table
                Dim eam_ds As DataSet = _pdo.getEAMTemplate()
                Dim eam_dr As DataRow = eam_ds.Tables(0).NewRow
                eam_dr.Item("user_tag_ident") = Me.eamNewNameTB.Text.Trim
                eam_dr.Item("serial") = Me.eamNewSerialNumTB.Text.Trim
                eam_dr.Item("user_serial") = Me.eamNewUserSerialNumTB.Text.Trim
                eam_dr.Item("conn_info") = eamNewIPTB.Text.Trim
                ' The cast cannot meet an empty selection because buildMultiModeCBs always selects
                ' index 0.
                eam_dr.Item("multi_mode") = CType(eamNewMultiModeCB.SelectedItem, multiModeBItem).MULTI_MODE
                eam_dr.Item("gmt_last_updated") = nowDate
                eam_dr.Item("last_upd_db_site") = _siteCode
                eam_dr.Item("last_upd_db_id") = 1
                eam_dr.Item("rstat_type_code") = 1
                eam_dr.Item("lc_IsPending") = 0
                eam_ds.Tables(0).Rows.Add(eam_dr)

                ' Must run before the link row is built: createEAM fills eamOnEAC_ds with the new
                ' unit's key (name and value).
                _pdo.createEAM(eam_ds, eamOnEAC_ds)
                ' The new key is read from the "value" column of the first row that createEAM
                ' placed in eamOnEAC_ds.
                Dim new_eam_uuid As String = eamOnEAC_ds.Tables(0).Rows(0).Item("value").ToString()

                '    -----------------    add to eam_on_eac table
                eam_ds = _pdo.getEAMOnEACTemplate()
                eam_dr = eam_ds.Tables(0).NewRow
                ' Links the new key to the EAC key given to formInitialize.
                eam_dr.Item("eam_UUID") = new_eam_uuid
                eam_dr.Item("eac_UUID") = _eacUUID
                eam_dr.Item("gmt_last_updated") = nowDate
                eam_dr.Item("last_upd_db_site") = _siteCode
                eam_dr.Item("last_upd_db_id") = 1
                eam_dr.Item("rstat_type_code") = 1
                eam_dr.Item("lc_IsPending") = 0
                eam_ds.Tables(0).Rows.Add(eam_dr)

                ' The catch below swallows failures from either create call, so the EAM row can be
                ' stored with no link row or history row.
                _pdo.createEAMOnEAC(eam_ds, eamOnEAC_ds)

                ' The history payload is the link row's XML, not the unit row.
                addToEAMHistory(new_eam_uuid, eam_ds.GetXml(), 1)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Function getNowGMTString() As String
        ' Converting to UTC keeps every written timestamp independent of the local time zone
        ' before General.convertTestDateTimeStandardFormat formats it.
        Dim nowDate As Date = Now.ToUniversalTime
        Return General.convertTestDateTimeStandardFormat(nowDate)
    End Function

    Private Sub cancelBtn_Click(sender As Object, e As EventArgs) Handles cancelBtn.Click
        Me.Close()
    End Sub

    Private Sub eamUserSerialNumTB_KeyPress(sender As Object, e As KeyPressEventArgs) Handles eamUserSerialNumTB.KeyPress
        ' only allow numbers or letters
        If Not [Char].IsLetterOrDigit(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub cancelBtnFromNew_Click(sender As Object, e As EventArgs) Handles cancelBtnFromNew.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Combo item pairing a display name with the multi_mode value that is stored in the record and
    ''' compared against _initialMultiMode.
    ''' </summary>
    Public Class multiModeBItem
        Public MODE_NAME As String
        Public MULTI_MODE As String

        Public Sub New(mode_name As String, multi_mode As String)
            Me.MODE_NAME = mode_name
            Me.MULTI_MODE = multi_mode
        End Sub

        ''' <summary>
        ''' The combo shows ToString, so users see "Single" or "Trio" while MULTI_MODE holds "1" or
        ''' "3".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return MODE_NAME
        End Function
    End Class

End Class
