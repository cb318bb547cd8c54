' Backs a dialog that either links an existing controller to a site (add mode) or edits a
' controller's name and IP filter (edit mode), delegating all storage to the `_pdo` object.
' `formInitialize` must run first, because it fills `_pdo`, `_eacUUID`, `_siteCode` and `_eacDS`,
' which the button handlers read. An edit save runs in this order: the name check, IP validation,
' `editEAC`, then agent renaming and the whitelist update, then queuing a sync task, then removing
' EAMs outside the new subnet, and finally a bus message. The add path inserts an eac-on-site row,
' queues a syncReferences task and sends the same bus message.
Imports belmemex.util

Namespace belmemex.assetmanager
Public Class FormEACAddEdit

    ''' <summary>
    ''' Controller UUID given to `formInitialize`; in edit mode it keys every lookup and task built
    ''' on save.
    ''' </summary>
    Private _eacUUID As String = ""
    ''' <summary>
    ''' In edit mode this holds the single fetched controller row, whose name is changed and which
    ''' is then handed to `editEAC`.
    ''' </summary>
    Private _eacDS As DataSet
    Private _siteCode As String = ""
    ''' <summary>
    ''' Raw stored ip_filter captured in edit mode, so a save can tell whether the filter changed.
    ''' </summary>
    Private _initialIPFilter As String = ""
    Private _formMode As Integer = 0
    Private _pdo As Object

    Public Sub New(ByRef references As ReferenceObjects)
        MyBase.New(references, True)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' `form_mode` 0 keeps the add tab and 1 keeps the edit tab, because each branch removes the
    ''' other page; any other value leaves both tabs and loads no data.
    ''' </summary>
    Public Sub formInitialize(ByVal form_mode As Integer, ByRef pdo_ref As Object, ByVal site_code As String, ByVal eac_UUID As String)
        'center the form inside the main form
        CenterToParent()

        eacEntIDTB.ReadOnly = True
        eacNewEntIDTB.ReadOnly = True

        _pdo = pdo_ref
        _eacUUID = eac_UUID
        _siteCode = site_code


        ' Setting this radio state first means the list choice below raises CheckedChanged, so
        ' `addEACRBFromNewEntry_CheckedChanged` finishes with the combo enabled.
        addEACRBFromNewEntry.Checked = True
        _eacDS = New DataSet()

        Select Case form_mode
            Case 0 ' add mode

                TabControl1.TabPages.RemoveAt(1)
                updateEACBtn.Text = "Add New Controller"

                loadAvailableEACListComboBox()
                addEACRBFromList.Checked = True

                ' These inputs are disabled explicitly as well, so the new-entry fields stay off
                ' whatever state the radio handler left.
                eacNewNameTB.Enabled = False
                eacNewEntIDTB.Enabled = False
                eacNewUUIDTB.Enabled = False
                refreshUUIDBtn.Enabled = False
                _eacDS = _pdo.getEAMTemplate
                eacNewEntIDTB.Text = References.ActiveSelection.EnterpriseID


            Case 1 ' edit mode
                TabControl1.TabPages.RemoveAt(0)
                AddHandler ipFilterTB_0.KeyPress, AddressOf eacIpFilterTB_KeyPress
                AddHandler ipFilterTB_0.LostFocus, AddressOf eacIpFilterTB_LostFocus
                AddHandler ipFilterTB_1.KeyPress, AddressOf eacIpFilterTB_KeyPress
                AddHandler ipFilterTB_1.LostFocus, AddressOf eacIpFilterTB_LostFocus
                AddHandler ipFilterTB_2.KeyPress, AddressOf eacIpFilterTB_KeyPress
                AddHandler ipFilterTB_2.LostFocus, AddressOf eacIpFilterTB_LostFocus
                AddHandler ipFilterTB_3.KeyPress, AddressOf eacIpFilterTB_KeyPress
                AddHandler ipFilterTB_3.LostFocus, AddressOf eacIpFilterTB_LostFocus

                Text = "Edit Controller - " & eac_UUID
                updateEACBtn.Text = "Update Controller"
                eacUUIDTB.ReadOnly = True

                ' `Rows(0)` below assumes the lookup returned this controller; an empty result
                ' throws out of `formInitialize`.
                _eacDS = _pdo.getEACList(, eac_UUID)

                ' Dropping the site columns and calling AcceptChanges leaves a controller-only
                ' table with unchanged rows, so the name set at save time is its only pending
                ' edit.
                If _eacDS.Tables(0).Columns.Contains("site_code") Then _eacDS.Tables(0).Columns.Remove("site_code")
                If _eacDS.Tables(0).Columns.Contains("site_name") Then _eacDS.Tables(0).Columns.Remove("site_name")

                _eacDS.AcceptChanges()

                With _eacDS.Tables(0).Rows(0)
                    eacNameTB.Text = .Item("user_tag_ident").ToString
                    eacEntIDTB.Text = .Item("enterprise_id").ToString
                    eacUUIDTB.Text = .Item("UUID").ToString
                    eacLocalIPLabel.Text = .Item("local_ip").ToString
                    Dim ip_filter() As String = .Item("ip_filter").ToString.Split(".")
                    If ip_filter.Length > 3 Then
                        ipFilterTB_0.Text = ip_filter(0)
                        ipFilterTB_1.Text = ip_filter(1)
                        ipFilterTB_2.Text = ip_filter(2)
                        ipFilterTB_3.Text = ip_filter(3)
                    End If
                    _initialIPFilter = .Item("ip_filter").ToString
                End With
        End Select

    End Sub

    ''' <summary>
    ''' Fills the combo with active controllers not linked to any site, sorted by name; any failure
    ''' simply leaves the combo empty.
    ''' </summary>
    Private Sub loadAvailableEACListComboBox()
        Dim dsEACList As DataSet = New DataSet

        Try
            eacCB.Items.Clear()

            dsEACList = _pdo.getEACListNotLinkedToSites
            ' Only rows whose rstat_type_code is '1' are listed.
            Dim drEACRows() As DataRow = dsEACList.Tables(0).Select("rstat_type_code='1'", "user_tag_ident asc")

            For Each drEACRow As DataRow In drEACRows
                Dim cbItem As New eacCBItem(drEACRow.Item("enterprise_id").ToString, drEACRow.Item("UUID").ToString, drEACRow.Item("user_tag_ident").ToString)
                eacCB.Items.Add(cbItem)
                Application.DoEvents()
            Next

            ' Preselecting the first item lets the link button read `SelectedItem`; when the list
            ' is empty, `SelectedItem` is Nothing, and the UUID read there throws into that
            ' handler's error message.
            If eacCB.Items.Count > 0 Then
                eacCB.SelectedIndex = 0
            End If

        Catch ex As Exception
        ' don't care. any error results in an empty cb
        End Try
    End Sub
    ''' <summary>
    ''' Saves edits in stages; a rejected name, an invalid IP or a declined filter-change prompt
    ''' returns before anything is written.
    ''' </summary>
    Private Sub updateEACBtn_Click(sender As Object, e As EventArgs) Handles updateEACBtn.Click
        Dim removeEAM As Boolean = False
        Dim currentEACDS As DataSet = New DataSet
        Try
            ' Errors in this duplicate-name lookup are swallowed, so the save carries on without
            ' the check.
            currentEACDS = _pdo.getEACList
            Dim currentEACRows() As DataRow = currentEACDS.Tables(0).Select("uuid='" & _eacUUID & "'")

            If currentEACRows.Length > 0 Then
                Dim EacName As String = currentEACRows(0).Item("user_tag_ident").ToString.Trim
                'Check if there change. If changed check if existing am already used
                If eacNameTB.Text.Trim <> EacName Then
                    ' Single quotes are doubled because the name is placed inside a
                    ' DataTable.Select filter literal.
                    Dim selectCurrentEACRow() As DataRow = currentEACDS.Tables(0).Select("user_tag_ident='" & eacNameTB.Text.Trim.Replace("'", "''") & "'")

                    If selectCurrentEACRow.Length > 0 Then
                        ' Braces in the name are doubled so TranslateFormat reads them as text and
                        ' not as format placeholders.
                        MessageBox.Show(MultiLang.TranslateFormat("The Controller name '" & eacNameTB.Text.Trim.Replace("{", "{{").Replace("}", "}}") & "' already exists.{0}Please try another name", Environment.NewLine),
                                        MultiLang.Translate("Duplicate Names"),
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)
                        Return
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        ' Joins the four boxes; empty boxes give "...", which `isIPAddressValid` accepts.
        Dim ipAdddress = ipFilterTB_0.Text & "." & ipFilterTB_1.Text & "." & ipFilterTB_2.Text & "." & ipFilterTB_3.Text


        If (isIPAddressValid(ipAdddress) = False) Then
            MessageBox.Show(MultiLang.TranslateFormat("The IP address entered is Invalid.{0}Please check the IP and try again", Environment.NewLine),
                            MultiLang.Translate("IP Format"),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
            Return
        End If
        ipAdddress = ipAdddress.Trim
        If ipAdddress.Replace("000", "") = "..." Then ipAdddress = ""

        ' Any difference from the stored value, including the blank-to-zero normalisation, needs
        ' confirmation; the default button is No.
        If _initialIPFilter <> ipAdddress Then
            If MessageBox.Show(MultiLang.TranslateFormat("These was a change to the IP Filter. This may affect the PdMAEYEs available on the Controller.{0}Do you wish to continue?", Environment.NewLine),
                               MultiLang.Translate("IP Filter Change"),
                               MessageBoxButtons.YesNo,
                               MessageBoxIcon.Question,
                               MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then
                Return
            End If
            ' Recorded now but acted on only after the sync task is queued, so removals are queued
            ' behind it.
            removeEAM = True
        End If

        _eacDS.DataSetName = "update_eac"
        With _eacDS.Tables(0).Rows(0)
            .Item("user_tag_ident") = eacNameTB.Text.Trim
        End With

        ' This call is outside any Try, so an error here stops the agent, whitelist, task and bus
        ' steps that follow. The agent, whitelist and bus steps swallow their own errors.
        _pdo.editEAC(_eacDS)

        ' The agent and whitelist updates run before the task queue and catch their own errors, so
        ' a failure in either does not stop the save.
        updateEACAgent()
        updateEACIPWhitelist(ipAdddress)
        'add cmmand for task sync to queue
        Dim bodJson As New eacDefinitions.bodInterface("syncEacTableChanges", """eac_uuid"": """ & _eacUUID & """")
        Try
            ' `createEacTask` rethrows, so a queue failure shows this message and skips both the
            ' EAM removal and the bus message.
            createEacTask(_eacUUID, bodJson.getJsonString)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while trying to queue the Controller task - ") & ex.Message,
                            MultiLang.Translate("Error"),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
            Return
        End Try

        If removeEAM = True Then
            removeEAMFromEACViaIPFilter(ipAdddress)
        End If

        sendBusSyncTaskMessage(_eacUUID)

    End Sub
    Private Function isIPAddressValid(ByVal ip_address As String) As Boolean
        Dim ipValid As Boolean = False
        Try
            ' Strings made only of "000" groups and dots, or of dots alone, count as valid here
            ' and are cleared to empty by the caller.
            If ip_address.Replace("000", "") = "..." Then
                ipValid = True
            Else
                Dim ipOctets As String() = ip_address.Split(".")
                If ipOctets.Length >= 3 Then
                    For index = 0 To ipOctets.Length - 1
                        If IsNumeric(ipOctets(index)) = False Then
                            ipValid = False
                            Exit Try
                        End If
                        ' The octet string is converted to a number for this comparison; `Exit
                        ' Try` jumps to the Return with the result still False.
                        If ipOctets(index) > 255 Then
                            ipValid = False
                            Exit Try
                        End If
                    Next
                    ipValid = True
                End If
            End If

        Catch ex As Exception
            ipValid = False
        End Try

        Return ipValid
    End Function
    ''' <summary>
    ''' Renames the controller's agent to the new name plus " Controller"; for example, "Pump A"
    ''' becomes "Pump A Controller". The agent is left alone if none exists, and errors are ignored.
    ''' </summary>
    Private Sub updateEACAgent()
        Dim dsEACAgent As DataSet = New DataSet
        Try

            dsEACAgent = _pdo.getEACAgent(_eacUUID)
            If dsEACAgent.Tables(0).Rows.Count > 0 Then
                dsEACAgent.Tables(0).Rows(0).Item("user_tag_ident") = eacNameTB.Text.Trim & " Controller"
                _pdo.editEACAgent(dsEACAgent)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes the filter only when a whitelist row exists and its trimmed value differs, stamping
    ''' gmt_last_updated with the current UTC time.
    ''' </summary>
    Private Sub updateEACIPWhitelist(ByVal ip_filter As String)
        Dim dsEACIPWhitelist As DataSet = New DataSet
        Try
            dsEACIPWhitelist = _pdo.getEACIPWhitelist(_eacUUID)
            If dsEACIPWhitelist.Tables(0).Rows.Count > 0 Then


                If dsEACIPWhitelist.Tables(0).Rows(0).Item("ip_filter").ToString.Trim <> ip_filter Then
                    Dim dtDate As DateTime = Now
                    Dim utcTime As DateTime = dtDate.ToUniversalTime()
                    dsEACIPWhitelist.Tables(0).Rows(0).Item("ip_filter") = ip_filter
                    dsEACIPWhitelist.Tables(0).Rows(0).Item("gmt_last_updated") = General.convertTestDateTimeStandardFormat(utcTime, 0)
                    _pdo.editEACIPWhitelist(dsEACIPWhitelist)
                End If

            End If


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Removes every EAM on this controller whose connection info does not start with the filter's
    ''' first three octets, and queues a processRemoveEAM task for each one.
    ''' </summary>
    Private Sub removeEAMFromEACViaIPFilter(ByVal ip_filter As String)

        Dim eamDS As DataSet = New DataSet
        Dim eacDS As DataSet = New DataSet
        Dim eacsubnetIPAddress As String = ""

        Try
            Dim ipDetail As String() = ip_filter.Split(".")
            If ipDetail.Length >= 3 Then
                eacsubnetIPAddress = ipDetail(0) & "." & ipDetail(1) & "." & ipDetail(2) & "."
            Else
                eacsubnetIPAddress = ip_filter
            End If

            eacDS = References.Pdo.getEAMOnEACList(, _eacUUID)
            For Each dr As DataRow In eacDS.Tables(0).Rows
                If dr.Item("eam_conn_info").ToString.Trim.StartsWith(eacsubnetIPAddress) = False Then
                    Dim dsEAM As DataSet = New DataSet
                    Dim eamXmlDataValues As String = ""
                    Dim eam_UUID As String = dr.Item("eam_UUID").ToString.Trim
                    dsEAM = References.Pdo.getEAMOnEACList(eam_UUID)

                    eamXmlDataValues = dsEAM.GetXml
                    ' The EAM and its configuration are deleted before its task is queued; an
                    ' exception here ends the loop for the remaining rows without any message.
                    References.Pdo.removeEAMAndConfiguration(eam_UUID)
                    Dim bodJson As New eacDefinitions.bodInterface("processRemoveEAM", """eam_uuid"": """ & eam_UUID & """")

                    createEacTask(_eacUUID, bodJson.getJsonString)

                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Toggles between the combo and the new-entry fields; it runs on every change of the Checked
    ''' state, including the settings made in `formInitialize`.
    ''' </summary>
    Private Sub addEACRBFromNewEntry_CheckedChanged(sender As Object, e As EventArgs) Handles addEACRBFromNewEntry.CheckedChanged
        If addEACRBFromNewEntry.Checked = True Then
            eacCB.Enabled = False
            eacNewNameTB.Enabled = True
            eacNewEntIDTB.Enabled = True
        Else
            eacCB.Enabled = True
            eacNewNameTB.Enabled = False
            eacNewEntIDTB.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Links the controller selected in the combo to `_siteCode`, then queues a syncReferences task
    ''' and signals the bus. Any error, such as having no selection, ends in one error message.
    ''' </summary>
    Private Sub addEACToSiteBtn_Click(sender As Object, e As EventArgs) Handles addEACToSiteBtn.Click
        Dim gmtNow As String
        Dim utcDateTime As DateTime
        Dim dsResults As DataSet = New DataSet
        Dim dsEACOnSite As DataSet
        Dim drData As DataRow
        Dim eacUUID As String = ""
        Dim eacGUID As Guid = New Guid
        Dim insertEACFlag As Boolean = False
        Dim addNewEAC As Boolean = False
        Dim bodMessage As eacDefinitions.bodInterface


        Try
            utcDateTime = Now.ToUniversalTime()
            gmtNow = General.convertTestDateTimeStandardFormat(utcDateTime, 0)
            addNewEAC = True

            Dim selectedItem As eacCBItem = eacCB.SelectedItem
            eacUUID = selectedItem.UUID

            If addNewEAC = True Then
                ' The template supplies the table shape; one new row describing the link is added
                ' and passed to `createEACOnSite`.
                dsEACOnSite = _pdo.getEACOnSiteTemplate

                drData = dsEACOnSite.Tables(0).NewRow
                drData.Item("eac_UUID") = eacUUID
                drData.Item("site_code") = _siteCode
                drData.Item("gmt_last_updated") = gmtNow
                drData.Item("last_upd_db_site") = _siteCode
                ' Written as 1, the same value `createEacTask` uses for its rows.
                drData.Item("last_upd_db_id") = 1
                drData.Item("rstat_type_code") = 1
                drData.Item("lc_IsPending") = 0

                dsEACOnSite.Tables(0).Rows.Add(drData)

                _pdo.createEACOnSite(dsEACOnSite, dsResults)

                'compose sync reference command for eac
                Dim commandContent As String = "{ ""syncReferences"": { ""dataArea"": {""sync"": { },""References"": { } }}}"
                Dim dsData As DataSet = New DataSet
                bodMessage = New eacDefinitions.bodInterface(commandContent)

                createEacTask(eacUUID, bodMessage.getJsonString)

                sendBusSyncTaskMessage(eacUUID)

                MessageBox.Show(MultiLang.Translate("Controller linked to site successfully"),
                                MultiLang.Translate("Controller success"),
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while trying to link this Controller to the site - ") & ex.Message,
                            MultiLang.Translate("Error"),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
        End Try


    End Sub
    'purpose of this function is to create a task to be sent to the eac to sync the references from the references tables
    Private Sub createEacTask(ByVal eac_uuid As String,
                              ByVal json_task_data_value As String)
        Dim gmtNow As String
        Dim utcDateTime As DateTime
        Dim dsResults As DataSet = New DataSet
        Dim drData As DataRow
        Dim dsTaskQueue As DataSet = New DataSet

        Try

            utcDateTime = Now.ToUniversalTime()
            gmtNow = General.convertTestDateTimeStandardFormat(utcDateTime, 0)

            ' The fetched queue serves only for its table shape; clearing and accepting the rows
            ' leaves the new row as the only pending insert.
            dsTaskQueue = _pdo.getEACTaskQueue(, , , , , , , , , True, )

            dsTaskQueue.Tables(0).Rows.Clear()
            dsTaskQueue.AcceptChanges()

            drData = dsTaskQueue.Tables(0).NewRow

            drData.Item("eac_uuid") = eac_uuid
            drData.Item("gmt_request_time") = gmtNow
            ' Requires an active agent on `UI.activeSelection`; otherwise this throws and is
            ' rethrown to the caller.
            drData.Item("org_agent_site") = UI.activeSelection.Agent.agent_org_site
            drData.Item("agent_uuid") = UI.activeSelection.Agent.agent_uuid
            ' All values are written as strings; the task starts with completed "0" and
            ' lc_isPending "1".
            drData.Item("priority") = "10"
            drData.Item("completed") = "0"
            drData.Item("gmt_last_updated") = gmtNow
            drData.Item("last_upd_db_site") = ""
            drData.Item("last_upd_db_id") = "1"
            drData.Item("rstat_type_code") = "1"
            drData.Item("lc_isPending") = "1"
            drData.Item("data_value") = json_task_data_value


            dsTaskQueue.Tables(0).Rows.Add(drData)

            _pdo.createEACTaskQueue(dsTaskQueue, dsResults)

        Catch ex As Exception
            ' Rethrown so that each caller decides how a queue failure is reported.
            Throw
        End Try

    End Sub
    'purpose of this function is to send a message on the bus to wake up the eac for it to sync the tables
    Private Sub sendBusSyncTaskMessage(ByVal eac_uuid As String)
        Dim bodMsg As eacDefinitions.bodInterface
        Try

            ' Addresses the message to `eac_uuid`, sent from the active agent.
            bodMsg = New eacDefinitions.bodInterface("syncTaskOnly", "9.0", "1.0", UI.activeSelection.Agent.agent_uuid, "", eac_uuid, "", "", "", """message"" : ""sync status""", False)

            ' Send errors are swallowed, so a save or a link still reports success even if the
            ' wake-up message never goes out.
            References.AzureBus.SendMessage(bodMsg.getJsonString)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub refreshUUIDBtn_Click(sender As Object, e As EventArgs) Handles refreshUUIDBtn.Click
        Try
            ' The button is disabled in add mode, so this only fills the new-UUID box when it is
            ' enabled.
            eacNewUUIDTB.Text = generateGUID()
        Catch ex As Exception

        End Try
    End Sub

    Private Function generateGUID() As String
        Return Guid.NewGuid().ToString()
    End Function

    Private Sub cancelBtn_Click(sender As Object, e As EventArgs) Handles cancelBtn.Click
        Close()
    End Sub

    Private Sub cancelBtn2_Click(sender As Object, e As EventArgs) Handles cancelBtn2.Click
        Close()
    End Sub


    Private Sub eacIpFilterTB_LostFocus(sender As Object, e As EventArgs)
        Try
            Dim myPort As String

            ' Converts the box text to an Integer and discards it; any conversion error is caught,
            ' so leaving the box has no visible effect.
            myPort = (CType(sender, TextBox)).Text.ToString
            Dim portInteger As Integer = CInt(myPort)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Accepts only backspace and the digits 0 to 9; setting Handled blocks every other key, so the
    ''' dots come from the layout and not from typing.
    ''' </summary>
    Private Sub eacIpFilterTB_KeyPress(sender As Object, e As KeyPressEventArgs)

        Try
            Dim characters() As Char = {ControlChars.Back, "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}

            Dim HashSetChar As New HashSet(Of Char)(characters)

            If HashSetChar.Contains(e.KeyChar) = False Then

                e.Handled = True

            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Moves focus to the next octet box once the current one holds three characters; the last box
    ''' has no next box.
    ''' </summary>
    Private Sub eacIpFilterTB_KeyUp(sender As Object, e As KeyEventArgs)

        Try
            Dim currentTextBox As TextBox = CType(sender, TextBox)

            If currentTextBox.Text.Length = 3 Then

                Select Case currentTextBox.Name
                    Case "ipFilterTB_0"
                        ipFilterTB_1.Focus()
                    Case "ipFilterTB_1"
                        ipFilterTB_2.Focus()
                    Case "ipFilterTB_2"
                        ipFilterTB_3.Focus()
                    Case "ipFilterTB_3"

                End Select

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Combo entry that carries a controller's enterprise id and UUID; `ToString` returns the name,
    ''' so the combo shows names while the link handler reads UUID.
    ''' </summary>
    Public Class eacCBItem
        Public USERTAGIDENT As String
        Public ENTID As String
        Public UUID As String

        Sub New(ByVal ent_id As String, eac_uuid As String, user_tag_ident As String)
            USERTAGIDENT = user_tag_ident
            ENTID = ent_id
            UUID = eac_uuid
        End Sub
        Public Overrides Function ToString() As String
            Return USERTAGIDENT
        End Function
    End Class
End Class
End Namespace
