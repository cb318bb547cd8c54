Imports belmemex.util
Imports system.util
Imports AssetManager.ZenroLin
Imports AssetManager.belmemex.assetmanager.FormEACTestHistory
Imports eacDefinitions

Namespace belmemex.assetmanager
Partial Public Class FormEACTestHistory
    Inherits Global.belmemex.util.BelmemexForm
#Region "Globals"

#End Region

    Private Sub setCurrentTestTypeCount(Optional right_tab_attribs As belmemexTechSummaryAttribs = Nothing, Optional number_of_test As Int32 = 0)
        'Calculate and show the number of tests in the graph
        Dim totalTestNumber As Int32 = 0
        Dim selectedTab As belmemexTechSummaryAttribs
        Dim numberOfTests As Int32 = 0
        ' With no attributes passed, the count comes from the current right tab. With no count
        ' passed, the label shows "n/0".
        If right_tab_attribs Is Nothing Then
            selectedTab = _rightTabAttribs
        Else
            selectedTab = right_tab_attribs
        End If

        numberOfTests = number_of_test 'The number of tests originating from the master spreadsheet may be different than the number of tests selected (when viewing from last baseline)
        totalTestNumber = selectedTab.numberOfTests

        numberOfTestsNumLabel.Text = totalTestNumber & "/" & numberOfTests

        ' _memberSpreadSender is an Object, so parent.tag and Sheets are resolved late, at run
        ' time. Its parent's Tag must hold a belmemexTechSummaryAttribs.
        If _memberSpreadSender IsNot Nothing Then 'Make sure that the memberSpreadSender variable gets initialized
            If _memberSpreadSender.parent.tag IsNot Nothing Then

                Dim techSummaryAttrib As belmemexTechSummaryAttribs = _memberSpreadSender.parent.tag

                ' The label is recounted from the spreadsheet only when the sender's tab matches
                ' the selected tab on section, tech class and test type. Otherwise the text set
                ' just above stays.
                If techSummaryAttrib.belmemex_as_sect_id = selectedTab.belmemex_as_sect_id And techSummaryAttrib.belmemex_tech_class_id = selectedTab.belmemex_tech_class_id And techSummaryAttrib.test_type_id = selectedTab.test_type_id Then
                    Dim totalColumnsBeforeEdit As Int32 = _memberSpreadSender.Sheets(0).Columns.Count
                    totalTestNumber = totalColumnsBeforeEdit - getHiddenColumnCount()
                    ' When visible columns (column count minus hidden) come to exactly 500, the
                    ' count is recalculated from the passed test count instead. For example, 520
                    ' columns with 20 hidden gives 500, so with number_of_test = 130 the label
                    ' reads 110/130.
                    If totalTestNumber = 500 Then
                        totalTestNumber = numberOfTests - getHiddenColumnCount()
                    End If
                    numberOfTestsNumLabel.Text = totalTestNumber & "/" & numberOfTests
                End If
            End If
        Else 'Default case when memberSpreadSender has not been initialzied (just grab the number of tests reported by the master spreadsheet)
            ' The same 500 rule applies here, to the count taken from the tab attributes.
            If totalTestNumber = 500 Then
                totalTestNumber = numberOfTests - getHiddenColumnCount()
            End If
            numberOfTestsNumLabel.Text = totalTestNumber & "/" & numberOfTests
        End If
    End Sub

    Private Sub btnEMAX_Click(sender As Object, e As EventArgs)

        ' The button's Tag carries the tech class; sender is read late-bound.
        Dim attr_val_id As ZenroLin.BelmemexTechClass = sender.tag
        LoadTechClassTypePanel(attr_val_id)
    End Sub

    Private Sub btnMCE_Click(sender As Object, e As EventArgs)
        Dim attr_val_id As ZenroLin.BelmemexTechClass = sender.tag
        LoadTechClassTypePanel(attr_val_id) 'This Case calls for a specifiy tech type not blinded by switch statement.
    End Sub

    Private Sub btnSetSelected(button As Button)
        button.FlatAppearance.BorderSize = 2
        button.FlatAppearance.BorderColor = Color.LightSlateGray
        button.BackColor = Color.SkyBlue
    End Sub

    Private Sub btnSetUnselected(button As Button)
        button.FlatAppearance.BorderSize = 1
        button.FlatAppearance.BorderColor = Color.Gray
        button.BackColor = Color.LightSteelBlue
    End Sub

    Private Sub LoadTechClassTypePanel(ByVal tech_type_id As ZenroLin.BelmemexTechClass)
        ' The data graph menu is only available for the EMAX tech class.
        If tech_type_id = ZenroLin.BelmemexTechClass.EMAX Then
            dataGraphMenuItem.Enabled = True
        Else
            dataGraphMenuItem.Enabled = False
        End If
        ' These flags are set before startLoading so that the load sees them.
        _isBaselineCalculated = True
        _firstNumTestsRunOnce = True
        _comboSelection = tech_type_id
        startLoading()
    End Sub

    Private Sub SaveToExcel()

        Dim export = New HistoryExportToExcel(References)
        ' The export uses the selected right tab, whose Tag must be a belmemexTechSummaryAttribs or
        ' CType throws.
        Dim tab_index = _rightTabControl.SelectedIndex
        Dim techTabPage = _rightTabControl.TabPages.Item(tab_index)
        Dim tabAttribs = CType(techTabPage.tag, belmemexTechSummaryAttribs)
        Dim selection = New ZenroLin.SelectionIdentifier(_assetOrgSiteVal, _assetUUIDVal)
        export.Export(selection, Text, tabAttribs)
    End Sub


    ''' <summary>
    ''' The two view items act as a radio pair. The previously checked item takes this item's old
    ''' state, this item flips, and it then becomes the item the next toggle flips.
    ''' _showAllTestsLastToggleButtonRef must be set before the first toggle.
    ''' </summary>
    Private Sub ViewFromLastBaseline(sender As System.Windows.Forms.ToolStripMenuItem)
        Dim radioBtn As System.Windows.Forms.ToolStripMenuItem = sender
        _firstNumTestsRunOnce = True
        showAllTests(False)
        If _showAllTestsLastToggleButtonRef IsNot radioBtn Then
            _showAllTestsLastToggleButtonRef.Checked = radioBtn.Checked
            radioBtn.Checked = Not radioBtn.Checked
        End If
        showAllTests(False)
        _showAllTestsLastToggleButtonRef = sender
    End Sub

    Private Sub ViewAllTests(sender As System.Windows.Forms.ToolStripMenuItem)
        Dim radioBtn As System.Windows.Forms.ToolStripMenuItem = sender
        _firstNumTestsRunOnce = True
        If _showAllTestsLastToggleButtonRef IsNot radioBtn Then
            _showAllTestsLastToggleButtonRef.Checked = radioBtn.Checked
            radioBtn.Checked = Not radioBtn.Checked
        End If
        showAllTests(True)
        _showAllTestsLastToggleButtonRef = sender
    End Sub

    Private Sub ViewModelWarnings()
        ' The data object and UI references are passed on every call, so the dialog works against
        ' this form's current selection.
        _assetInterface.setpdoRef(_pdo)
        _assetInterface.setUiRef(_ui)
        _assetInterface.showModelWarningSettings(True, "", "", "", "", "", "", "")
    End Sub

    Private Sub ViewGlobalWarnings()
        _assetInterface.setpdoRef(_pdo)
        _assetInterface.setUiRef(_ui)
        _assetInterface.showGlobalWarningSettings(True, "", "", "", "", "", "")
    End Sub

    'This method will be called when the date range dialog is selected or a UI_DataGraphScopeRadio event is triggered
    'This method will pass the eam with a min and max time to gather trending information for a time interval
    Sub TestHistoryDateRangeTask(ByVal min_gmt_event As String, ByVal max_gmt_event As String)
        Dim dsEAC = New DataSet
        Dim dsEAMTaskQueue = New DataSet
        Dim dsEACTaskQueue = New DataSet 'This represents the new request to tell the EAM to start a long term trend (Task Queue Object)
        Dim row As DataRow
        Dim eacUUIDVal = Guid.NewGuid
        Dim json As String = ""
        Dim timeVal As DateTime
        Dim date_string As String = ""
        Dim eamUUID As String = ""
        Dim eacUUID As String = ""
        Try
            ' One UTC timestamp serves as both the request time and the last-updated time.
            timeVal = DateTime.Now.ToUniversalTime()
            date_string = convertTestDateTimeStandardFormat(timeVal.ToString, 0)
            dsEAC = _pdo.getAssetsOnSegmentList(_ui.activeSelection.Segment.segment_site, _ui.activeSelection.Segment.segment_uuid)
            ' A request is only queued when the segment has assets. The first EAM row and first
            ' EAC row are used. If either lookup returns no rows, Rows(0) throws and the catch
            ' below reports that the request was not queued.
            If dsEAC.Tables(0).Rows.Count > 0 Then
                dsEAC = New DataSet
                dsEAC = _pdo.getEAMOnSegment(_ui.activeSelection.Segment.segment_uuid)
                eamUUID = dsEAC.Tables(0).Rows(0)("eam_uuid").ToString
                dsEAC = New DataSet
                dsEAC = _pdo.getEAMOnEACList(eamUUID)
                eacUUID = dsEAC.Tables(0).Rows(0)("eac_UUID").ToString
                'Add info to json relating to the request
                'Construct the contents of the message (body) and json (header os json object)
                json &= """task_uuid"" : """ & eacUUIDVal.ToString & """, "
                json &= """asset_uuid"" : """ & _ui.activeSelection.asset.asset_uuid & """, "
                json &= """section_id"" : """ & _ui.activeSelection.TestHistory.belmemex_as_sect_id & """, "
                json &= """test_type_id"" : """ & _ui.activeSelection.TestHistory.test_type_id & """, "
                json &= """min_gmt_event"" : """ & min_gmt_event & """, "
                json &= """max_gmt_event"" : """ & max_gmt_event & """, "
                json &= """message"" : ""getHistoryChart"" "
                Dim messageObject = New bodInterface("getHistoryChart", "9.0", "1.0", _ui.activeSelection.Agent.agent_uuid, "", "", "", "", "", json, False)
                'Create a new eac object and send the request to the database and subsequently to the eam
                dsEACTaskQueue = _pdo.getEACTaskQueueTemplate
                'Add a new clean empty row to the Queue
                row = dsEACTaskQueue.Tables(0).NewRow
                ' This task_uuid is the same Guid written into the JSON above, so the queued row
                ' and its message name the same task.
                row("task_uuid") = eacUUIDVal.ToString
                row("eac_uuid") = eacUUID
                row("gmt_request_time") = date_string
                row("belmemex_as_sect_id") = "1"
                row("org_agent_site") = _ui.activeSelection.Agent.agent_org_site
                row("agent_uuid") = _ui.activeSelection.Agent.agent_uuid
                row("priority") = "0" 'Set the priority to high
                row("completed") = "0" 'Set the completed flag - this will be changed by the EAM upon completion
                row("gmt_last_updated") = date_string
                row("last_upd_db_site") = _ui.activeSelection.Segment.segment_site
                row("last_upd_db_id") = "1"
                row("rstat_type_code") = "1"
                row("lc_isPending") = "1"
                row("eam_action_type") = "1"
                row("data_value") = messageObject.getJsonString
                dsEACTaskQueue.Tables(0).Rows.Add(row)
                _pdo.transferEACTaskQueue(dsEACTaskQueue)
                ' The sync message goes on the bus only after the transfer returns without
                ' throwing.
                If dsEACTaskQueue.Tables(0).Rows.Count > 0 Then
                    'This will send a gate request to the bus (We are about to send a sync request to the database, if this was
                    'created remotedly, then this will not replicate to the calling agent. One cannot send data/synce requests to both the originating agent and the monitoring agent, to do this
                    'requires a sync loop of some kind that is delibrate and not as a result of an asume procedure.

                    'pend the bus for the sync agent request, then send the sync request.
                    Dim msg = New bodInterface("syncTaskOnly", "9.0", "1.0", _ui.activeSelection.Agent.agent_uuid, "", "", "", "", "", """message"" : ""sync status""", False)
                    _azureBus.SendMessage(msg.getJsonString)
                End If
            End If
        Catch ex As Exception
            'Tell the user the chart request was not queued
            MessageBox.Show("The history chart request could not be queued: " & ex.Message)
        End Try
    End Sub

    Private Sub RefreshTests()
        Try
            Dim myOpts = New FormDateRangeOptions
            Dim dlgResult As DialogResult = myOpts.ShowDialog()
            ' If the dialog is cancelled, the range already stored on the tab attributes is
            ' requested again.
            If dlgResult = Windows.Forms.DialogResult.OK Then
                ' Both bounds are stored as UTC strings in the current culture's default format.
                _rightTabAttribs.min_gmt = myOpts.min.ToUniversalTime.ToString
                _rightTabAttribs.max_gmt = myOpts.max.ToUniversalTime.ToString
            End If
            TestHistoryDateRangeTask(_rightTabAttribs.min_gmt, _rightTabAttribs.max_gmt)
        Catch ex As Exception
            ' On any failure the range is cleared, but the view is still refreshed below.
            _rightTabAttribs.min_gmt = ""
            _rightTabAttribs.max_gmt = ""
        End Try
        showAllTests(False)
        Dim iByGraphType As Integer = _leftTabControl.SelectedIndex
        ' _viewedTests is indexed by the left tab's position, so it needs an entry for every left
        ' tab.
        Dim iTest As Integer = _viewedTests(iByGraphType)
    End Sub

    Private Sub ViewAssetWarnings()
        _assetInterface.setpdoRef(_pdo)
        _assetInterface.setUiRef(_ui)
        _assetInterface.showWarningSettings(False, _assetOrgSiteVal, _assetUUIDVal, _assetName, _asDBID, _asDBSite, _asTypeCode)
    End Sub

    Private Sub addToBaselineEACTaskQueue(ByVal asset_uuid As String)

        Dim eamUUID As String = ""
        Dim eacUUID As String = ""
        Dim aBody As String = ""
        Dim ds = New DataSet
        Dim dsDownsyncObject = New DataSet
        Dim date_string As String = ""
        Dim timeVal As DateTime
        Dim eac_uuid = Guid.NewGuid
        Try
            timeVal = DateTime.Now.ToUniversalTime
            date_string = convertTestDateTimeStandardFormat(timeVal.ToString, 0)
            'Get the eam uuid
            dsDownsyncObject = _pdo.getEAMOnSegment(_ui.activeSelection.Segment.segment_uuid)
            ' Nothing is queued or sent unless the segment has an EAM row. A missing EAC row
            ' throws, and the catch reports it.
            If dsDownsyncObject.Tables(0).Rows.Count > 0 Then
                eamUUID = dsDownsyncObject.Tables(0).Rows(0)("eam_uuid").ToString
                dsDownsyncObject = New DataSet
                dsDownsyncObject = _pdo.getEAMOnEACList(eamUUID)
                eacUUID = dsDownsyncObject.Tables(0).Rows(0)("eac_UUID").ToString
                'Add the baseline request message to the eac object (then construct a json payload(aBody) and then eac task queue object(ds) with a body(aBody)
                aBody = "{  ""downsyncAssetBaselines"": {""dataArea"": {""downsync"": { },""AssetBaselines"": { ""asset_uuid"": """ & asset_uuid & """ } } } }"
                'create actual queue object
                ds = _pdo.getEACTaskQueue(, , , , , , , , , True, )
                ds.Tables(0).Rows.Clear()
                ds.AcceptChanges()
                Dim row As DataRow = ds.Tables(0).NewRow
                'Clean row data
                row("task_uuid") = eac_uuid.ToString
                row("eac_uuid") = eacUUID
                row("eam_uuid") = eamUUID
                row("gmt_request_time") = date_string
                row("org_agent_site") = _ui.activeSelection.Agent.agent_org_site
                row("agent_uuid") = _ui.activeSelection.Agent.agent_uuid
                row("priority") = "1" 'Set the priority to high
                row("completed") = "0" 'Set the completed flag - this will be changed by the EAM upon completion
                row("gmt_last_updated") = date_string
                row("last_upd_db_site") = _ui.activeSelection.Segment.segment_site 'this should be changed only when replicating remote tasks to here, here is the master
                row("last_upd_db_id") = "1"
                row("rstat_type_code") = "1"
                row("lc_isPending") = "1"
                row("eam_action_type") = "1"
                row("data_value") = aBody
                'End of new row construction
                ds.Tables(0).Rows.Add(row)
                _pdo.transferEACTaskQueue(ds)
                'Send messages to the azure bus (alert the client that a sync is needed)
                sendBusSyncTaskMessage()
            End If
        Catch ex As Exception
            'Tell the user the baseline request was not queued
            MessageBox.Show("The baseline request could not be queued: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This builds the same sync message that TestHistoryDateRangeTask sends inline, so a change to
    ''' one should be made to both.
    ''' </summary>
    Private Sub sendBusSyncTaskMessage()
        'This will send a gate request to the bus (We are about to send a sync request to the database, if this was
        'created remotedly, then this will not replicate to the calling agent. One cannot send data/synce requests to both the originating agent and the monitoring agent, to do this
        'requires a sync loop of some kind that is delibrate and not as a result of an asume procedure.

        'pend the bus for the sync agent request, then send the sync request.
        Dim msg = New bodInterface("syncTaskOnly", "9.0", "1.0", _ui.activeSelection.Agent.agent_uuid, "", "", "", "", "", """message"" : ""sync status""", False)
        _azureBus.SendMessage(msg.getJsonString)
    End Sub
End Class
End Namespace
