' Runs an on-demand test request for the selected segment and maintains the navigator's context
' menu, list panel and current-selection fields. runEAMTest works from the active segment to its
' assets, then to the EAM on that segment, then to the EAC linked to that EAM. It fills one row of
' a task-queue template with those identifiers and the test setup XML, and hands the row to PdO to
' create the queue entry. The returned task identifier is stored on the active segment, and a sync
' message goes out on AzureBus when that object exists. After a pause, getEAMStateCreateBusMessage
' is called. The smaller routines rebuild the right-click menu, forward menu clicks to
' _assetInterface, switch panel docking, and copy the active selection into the form's _current*
' fields.
Imports System.IO
Imports eacDefinitions
Imports belmemex.util


Namespace belmemex.assetmanager
Partial Public Class FormSiteNavigator
    Inherits Global.belmemex.util.BelmemexForm

#Region " Controls "

#End Region

#Region " Form Scope Variables "
#End Region

    ''' <summary>
    ''' Any exception in the lookup, queue or messaging chain is caught at the end, which hides the
    ''' capture panel, resets progress and shows a translated message; nothing is rethrown to the
    ''' caller.
    ''' </summary>
    Public Sub runEAMTest(test_type_id As Integer)
        pnlEAMCapture.Visible = True
        progressBarEAMCapture.Value = 0
        lblEAMStatus.Text = "Initializing..."

        Dim save_results_on_site As String = ""
        Dim save_results_on_segment_uuid As String = ""
        Dim save_results_on_eam_uuid As String = ""
        Dim save_results_on_eac_uuid As String = ""
        Dim asset_eac_uuid As String = ""
        Dim tmp_id As String = ""
        Dim dsEAM As New DataSet
        Dim dsTaskQueueTemplate As New DataSet
        Dim dsEACTaskQueueDef As New DataSet
        Dim dsNewEACEAMState As New DataSet
        Dim test_req_path_def As String = IO.Path.Combine(_assemblyLocation, "req", "eam_test_setup.xml")
        Dim gmt_request_time As String = ""

        Dim currentSharedTaskUUID = ""

        Try
            Dim requestedTime As DateTime = System.DateTime.Now.ToUniversalTime
            ' The UTC time is formatted once and reused for both gmt_request_time and
            ' gmt_last_updated, so a new task row has matching request and update stamps.
            gmt_request_time = General.convertTestDateTimeStandardFormat(requestedTime.ToString)
            save_results_on_site = UI.activeSelection.Segment.segment_site
            save_results_on_segment_uuid = UI.activeSelection.Segment.segment_uuid
            dsEAM = PdO.getAssetsOnSegmentList(save_results_on_site, save_results_on_segment_uuid, , False, tmp_id)

            asset_eac_uuid = dsEAM.Tables("asset_on_segment").Rows(0).Item("asset_UUID").ToString

            ' The rest runs only when the segment list returned at least one row; with none, the
            ' method returns quietly and the panel keeps showing "Initializing...".
            If dsEAM.Tables(0).Rows.Count > 0 Then
                dsEAM = New DataSet
                ' Each lookup keeps only its first row: the segment gives eam_uuid, and that EAM
                ' gives eac_UUID, so with several matches the first one wins.
                dsEAM = PdO.getEAMOnSegment(save_results_on_segment_uuid)
                save_results_on_eam_uuid = dsEAM.Tables(0).Rows(0).Item("eam_uuid").ToString
                dsEAM = New DataSet
                dsEAM = PdO.getEAMOnEACList(save_results_on_eam_uuid)
                save_results_on_eac_uuid = dsEAM.Tables(0).Rows(0).Item("eac_UUID").ToString

                ' The resolved EAC is written onto the shared active selection, where other code
                ' reading UI.activeSelection can see it.
                UI.activeSelection.EAC.UUID = save_results_on_eac_uuid

                '////////////////Add Test Requirement Setup ///////////////////////////////
                Dim dsTestSetup As New DataSet
                ' The channel test setup is fetched only when none is cached, so later runs reuse
                ' the stored DataSet.
                If UI.activeSelection.Test.test_setup Is Nothing Then
                    UI.activeSelection.Test.test_setup = PdO.getChannelTestSetupForEAMByChannel(UI.activeSelection.segment.channelUUID, "(31)")
                End If

                dsTestSetup = UI.activeSelection.Test.test_setup

                dsTaskQueueTemplate = PdO.getEACTaskQueueTemplate()

                ' NewRow only creates a row with the template's schema; it is not part of the
                ' table until Rows.Add below, which must happen before createEACTaskQueue reads
                ' the template.
                Dim newRow = dsTaskQueueTemplate.Tables(0).NewRow
                newRow.Item("eam_uuid") = save_results_on_eam_uuid
                newRow.Item("eac_uuid") = save_results_on_eac_uuid
                newRow.Item("gmt_request_time") = gmt_request_time
                newRow.Item("belmemex_as_sect_id") = UI.activeSelection.test.belmemex_as_sect_id
                newRow.Item("test_type_id") = test_type_id

                newRow.Item("org_agent_site") = UI.activeSelection.Agent.agent_org_site
                newRow.Item("agent_uuid") = UI.activeSelection.Agent.agent_uuid
                newRow.Item("priority") = "0"
                newRow.Item("completed") = "0"
                newRow.Item("requires_internet") = "0"

                newRow.Item("gmt_last_updated") = gmt_request_time
                newRow.Item("last_upd_db_site") = save_results_on_site
                newRow.Item("last_upd_db_id") = "1"
                newRow.Item("rstat_type_code") = "1"
                newRow.Item("lc_isPending") = "1"

                newRow.Item("eam_action_type") = "6"

                newRow.Item("segment_uuid") = UI.activeSelection.Segment.segment_uuid
                ' The whole test setup DataSet travels as its XML text in data_value.
                newRow.Item("data_value") = dsTestSetup.GetXml.ToString
                UI.activeSelection.Test.test_type_id = test_type_id

                dsTaskQueueTemplate.Tables(0).Rows.Add(newRow)

                '///////////////////insert eac_task table/////////////////////////////////'
                PdO.createEACTaskQueue(dsTaskQueueTemplate, dsEACTaskQueueDef)
                ' createEACTaskQueue fills dsEACTaskQueueDef, and the first column of its first
                ' row is taken as the new task's GUID string.
                If dsEACTaskQueueDef.Tables(0).Rows.Count > 0 Then
                    currentSharedTaskUUID = dsEACTaskQueueDef.Tables(0).Rows(0).Item(0).ToString
                    Try
                        ' If assigning the single on-demand task GUID throws, the catch stores the
                        ' same GUID as a one-element taskList instead.
                        UI.activeSelection.Segment.currentOnDemandTestTaskUUID = Guid.Parse(currentSharedTaskUUID)
                    Catch ex As Exception
                        Dim tList As New List(Of Guid)
                        tList.Add(Guid.Parse(currentSharedTaskUUID))
                        UI.activeSelection.Segment.taskList = tList
                    End Try

                    ' The sync notice is sent only when a bus object exists; otherwise the task is
                    ' still queued, just without a message.
                    If AzureBus IsNot Nothing Then
                        Dim msgObj = New bodInterface("syncTaskOnly",
                                          "9.0",
                                          "1.0",
                                          UI.activeSelection.Agent.agent_uuid,
                                          "",
                                          save_results_on_eac_uuid,
                                          "",
                                          "",
                                          "",
                                          """message"" : ""sync status""",
                                          False)
                        AzureBus.SendMessage(msgObj.getJsonString)
                    End If

                End If

                ' The calling thread waits three seconds before getEAMStateCreateBusMessage runs,
                ' and a form on the UI thread does not respond during that time.
                System.Threading.Thread.Sleep(3000)

                getEAMStateCreateBusMessage()

            End If

        Catch ex As Exception
            pnlEAMCapture.Visible = False
            progressBarEAMCapture.Value = 0

            MessageBox.Show(MultiLang.TranslateFormat("Error setting up PdMAEYE test - {0}", ex.Message))

        End Try
    End Sub

    ''' <summary>
    ''' The menu is cleared first, so repeated calls rebuild it instead of stacking duplicate
    ''' entries; the folder and segment items are added only when checkRights leaves _layoutRight
    ''' set.
    ''' </summary>
    Private Sub SetSiteRightClickMenu()
        Try
            ClearRightClickMenu()

            'Check editing rights
            checkRights()


            ' start rights checks
            If _layoutRight Then
                'Add menu entries for right capabilities.
                Dim mnuItem7 As New MenuItem(MultiLang.Translate("Add Folder"))
                AddHandler mnuItem7.Click, AddressOf Me.addFolder_Click

                Dim mnuItem8 As New MenuItem(MultiLang.Translate("Add Segment"))
                AddHandler mnuItem8.Click, AddressOf Me.addSegment_Click

                ContextMenu1.MenuItems.Add(mnuItem7)
                ContextMenu1.MenuItems.Add(mnuItem8)
            End If
        Catch ex As Exception
            DisplayError(ex)
        End Try
    End Sub

    Private Sub editNamePlate_Click(sender As Object, e As EventArgs) Handles MenuItem1.Click
        _assetInterface.editNamePlate()
    End Sub

    Private Sub showTestHistory_Click(sender As Object, e As EventArgs) Handles MenuItem2.Click
        _assetInterface.showTestHistory()
    End Sub

    Private Sub showWarningSettings_Click(sender As Object, e As EventArgs) Handles MenuItem3.Click
        ' The asset's own flag picks the dialog. lc_aa_local_as "1" opens asset-level settings;
        ' otherwise a non-empty lc_aa_tmp_id opens global settings; otherwise model settings open.
        ' For example, "0" with an empty tmp id reaches the model call, which takes one extra
        ' empty-string argument.
        With UI.activeselection.asset
            If (.lc_aa_local_as = "1") Then
                _assetInterface.showWarningSettings(True, "", "", "", "", "", "")
            ElseIf (.lc_aa_tmp_id <> "") Then
                _assetInterface.showGlobalWarningSettings(True, "", "", "", "", "", "")
            Else
                _assetInterface.showModelWarningSettings(True, "", "", "", "", "", "", "")
            End If
        End With
    End Sub

    Private Sub addFolder_Click(sender As Object, e As EventArgs)
        _assetInterface.addFolder()
    End Sub

    Private Sub addSegment_Click(sender As Object, e As EventArgs)
        _assetInterface.addSegment()
    End Sub

    Private Sub removeSegment_Click(sender As Object, e As EventArgs)
        _assetInterface.removeSegment()
    End Sub

    Private Sub moveSegment_Click(sender As Object, e As EventArgs)
        _assetInterface.moveSegment()
    End Sub

    Private Sub editSegment_Click(sender As Object, e As EventArgs)
        _assetInterface.editSegment()
    End Sub

    Private Sub addAsset_Click(sender As Object, e As EventArgs)
        _assetInterface.addAsset(Nothing)
    End Sub

    Private Sub addAssetFromModel_Click(sender As Object, e As EventArgs)
        _assetInterface.addAssetFromModel()
    End Sub

    Private Sub removeAsset_Click(sender As Object, e As EventArgs)
        _assetInterface.removeAsset()
    End Sub

    Private Sub moveAsset_Click(sender As Object, e As EventArgs)
        _assetInterface.moveAsset()
    End Sub

    Private Sub copyAsset_Click(sender As Object, e As EventArgs)
        _assetInterface.copyAsset()
    End Sub

    Private Sub ClearRightClickMenu()
        ContextMenu1.MenuItems.Clear()
    End Sub

    ''' <summary>
    ''' Switches the list panel. Hiding it lets the tree fill the space if shown, else the sites
    ''' panel. Showing it docks both tree and sites left, and shows the splitter only when one of
    ''' them is visible.
    ''' </summary>
    Private Sub ToggleListViewPanel()
        If _showList = True Then
            ' turn list off
            PanelFpsControls.Visible = False
            Splitter2.Visible = False
            If _showTree = True Then
                PanelTree.Dock = DockStyle.Fill
            ElseIf _showSites = True Then
                PanelSites.Dock = DockStyle.Fill
            End If
            _showList = False
        Else
            ' turn list on
            PanelFpsControls.Visible = True
            If _showTree Or _showSites Then
                Splitter2.Visible = True
            End If
            PanelTree.Dock = DockStyle.Left
            PanelSites.Dock = DockStyle.Left
            _showList = True
        End If

    End Sub
    Private Sub UpdateCurrentSelectionByActiveSelection()

        Try
            ' Nothing changes when no node type is set. The name is lowercased, so "Segment" and
            ' "segment" both match, and any other type leaves the current selection fields as they
            ' were.
            If UI.activeselection.nodetype Is Nothing Then Exit Sub

            Select Case UI.activeselection.nodeType.ToString.ToLower
                Case "site"
                    _currentItemType = TagDataTreeList.itemTypes.site
                    ' A site selection passes "0" as its segment, the same placeholder
                    ' UpdateCurrentSelectItems uses for a missing segment.
                    UpdateCurrentSelectItems(UI.activeSelection.site.site_code, "0")
                Case "segment"
                    _currentItemType = TagDataTreeList.itemTypes.segment
                    UpdateCurrentSelectItems(UI.activeSelection.segment.segment_site, UI.activeSelection.segment.segment_uuid)
                Case "asset"
                    _currentItemType = TagDataTreeList.itemTypes.asset
                    ' The asset branch reads its keys from ActiveAsset rather than from
                    ' UI.activeSelection.
                    UpdateCurrentSelectItems(ActiveAsset.asset_segmentsite, ActiveAsset.asset_segment_uuid, ActiveAsset.asset_org_site, ActiveAsset.asset_UUID)
            End Select
        Catch ex As Exception
            DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' UseDefault prefixes two directory separators to the display path for the current site and
    ''' segment. On Windows, for example, this gives "\\" followed by the path. Options other than
    ''' UseDefault and UseString show only the two separators.
    ''' </summary>
    Private Sub setLocationBar(Optional bar_option As OptionsLocationBar = OptionsLocationBar.UseString, Optional location_bar_text As String = "")

        Try
            Select Case bar_option
                Case OptionsLocationBar.UseDefault
                    TextLocationBar.Text = Path.DirectorySeparatorChar + Path.DirectorySeparatorChar + GetPathForDisplay(PdO, _currentSiteCode, _currentSegmentUUID.ToString)
                Case OptionsLocationBar.UseString
                    TextLocationBar.Text = location_bar_text
                Case Else
                    TextLocationBar.Text = Path.DirectorySeparatorChar + Path.DirectorySeparatorChar
            End Select

        Catch ex As Exception
            DisplayError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Name parameters are stored as given, so callers that omit them, as every call in this file
    ''' does, reset the stored names to empty strings.
    ''' </summary>
    Private Sub UpdateCurrentSelectItems(Optional site_code As String = "", Optional segment_uuid As String = "0", Optional Asset_org_site As String = "0000000000000000", Optional Asset_UUID As String = "", Optional Site_Name As String = "", Optional Segment_Name As String = "")

        _currentSiteCode = site_code
        ' Nothing or empty input becomes "0" for the segment and org site and "" for the asset
        ' UUID. The 16-zero org-site default applies only when the argument is omitted; an
        ' explicit "" still becomes "0".
        _currentSegmentUUID = IIf((segment_uuid Is Nothing) Or (segment_uuid = ""), "0", segment_uuid)
        _currentAssetOrgSite = IIf((Asset_org_site Is Nothing) Or (Asset_org_site = ""), "0", Asset_org_site)
        _currentAssetUUID = IIf((Asset_UUID Is Nothing) Or (Asset_UUID = ""), "", Asset_UUID)

        _currentSiteName = Site_Name
        _currentSegmentName = Segment_Name

    End Sub

End Class
End Namespace
