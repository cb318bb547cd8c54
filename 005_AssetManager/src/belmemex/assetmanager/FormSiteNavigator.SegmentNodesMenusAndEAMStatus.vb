' Builds the segment TreeView from a site's segment objects, answers clicks and selection on it,
' rebuilds its right-click menu for each kind of node, and sends status requests for the selected
' segment's EAM over AzureBus. Each node carries a TreeSegmentNodeTagData in its Tag, and the
' mouse and selection handlers read that tag to call UpdateSelection and to pick menu items. All
' EAM requests get their EAC UUID through getCurrentEACUUIDFromSelectedSegment, which reads
' UI.activeSelection, so a segment must already be the active selection. Menu items depend on the
' _addAssetRight and _layoutRight flags, which are read only after checkRights has run.
Imports AssetManager.TagDataTreeList
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Data.SqlClient
Imports belmemex.util
Imports System.Drawing.Drawing2D
Imports System.Math
Imports ZenroLinVB

Namespace belmemex.assetmanager
Partial Public Class FormSiteNavigator
    Inherits BelmemexForm

#Region "Local Vars"

#Region "Right Click Menu Parms"

#End Region

#End Region 'Local Vars


#Region "Load Segment Tree"
    ''' <summary>
    ''' Reads site_info late-bound and makes a root node for every segment whose SegmentUUID equals
    ''' segment_uuid, so a duplicate UUID gives more than one root and no match adds nothing. It
    ''' then passes the child link's UUID, not the segment's own, to loadAllSegmentsChildrenNodes to
    ''' fill that root.
    ''' </summary>
    Private Sub loadAllSegments(ByVal site_code As String, ByVal segment_uuid As String, ByVal tree_view As TreeView, ByVal is_expanded As Boolean, ByVal site_info As Object)
        Cursor.Current = Cursors.WaitCursor
        For Each oSegSite In site_info.oSegment
            If oSegSite.SegmentUUID = segment_uuid Then
                loadAllSegmentsChildrenNodes(site_code, oSegSite.oChildLink.SegmentUUID, addSegmentNode(oSegSite, tree_view), is_expanded, site_info)
            End If
        Next
        ' Put back only after the loop ends; an exception from the late-bound calls leaves this
        ' line unreached.
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills the same tag fields as addSegmentNode but hangs the node under last_tree_node. The
    ''' folder test and the icons here can disagree with the root rule for the same segment.
    ''' </summary>
    Private Function addSegmentChildNode(ByVal site_seg As Object, ByVal last_tree_node As TreeNode) As TreeNode
        Dim segTNode As New TreeNode(site_seg.Tag)
        Dim tData As New TreeSegmentNodeTagData
        tData.name = site_seg.Tag
        tData.siteCode = site_seg.SegmentSite
        ' The node Id is the child link's SegmentUUID, matching what addSegmentNode stores, and it
        ' is the Id later passed to UpdateSelection.
        tData.Id = site_seg.oChildLink.SegmentUUID
        tData.segmentDBSite = site_seg.oSegmentType.SegmentDBSite
        tData.segmentDBID = site_seg.oSegmentType.SegmentDBID
        tData.segmentTypeCode = site_seg.oSegmentType.SegmentTypeCode
        tData.hasEAMAttached = site_seg.hasEAMAttached
        ' DirectCast only unboxes, so eamUUID must hold a boxed Guid or the cast throws.
        tData.eamUUID = DirectCast(site_seg.eamUUID, Guid)

        tData.nodeType = "segment"
        ' Here the icon and tData.isFolder follow site_seg.isFolder rather than the type-field pair
        ' used for root nodes.
        If site_seg.isFolder = True Then
            tData.isFolder = True
            ' Folders use image 1 and image 2 when selected; other segments use 9 or 10 for both
            ' states, chosen by hasDrive.
            segTNode.ImageIndex = 1
            segTNode.SelectedImageIndex = 2
        Else
            If site_seg.hasDrive = False Then
                segTNode.ImageIndex = 9
                segTNode.SelectedImageIndex = 9
            Else
                segTNode.ImageIndex = 10
                segTNode.SelectedImageIndex = 10
            End If
        End If
        tData.IsExpanded = False
        segTNode.Tag = tData
        last_tree_node.Nodes.Add(segTNode)
        Return segTNode
    End Function


    ''' <summary>
    ''' Adds a top-level node straight to tree_view. A segment counts as a folder only when its type
    ''' has exactly this SegmentDBSite together with SegmentDBID "0"; anything else is a plain
    ''' segment.
    ''' </summary>
    Private Function addSegmentNode(ByVal seg_site_obj As Object, ByVal tree_view As TreeView) As TreeNode
        Dim segTNode As New TreeNode(seg_site_obj.Tag)
        Dim tData As New TreeSegmentNodeTagData
        tData.nodeType = "segment"
        ' And, unlike AndAlso, evaluates both late-bound comparisons before the result is known.
        If seg_site_obj.oSegmentType.SegmentDBSite = "000003F0066FD34F" _
            And seg_site_obj.oSegmentType.SegmentDBID = "0" Then
            tData.isFolder = True
            segTNode.ImageIndex = 1
            segTNode.SelectedImageIndex = 2
        Else
            tData.isFolder = False
            If seg_site_obj.hasDrive = False Then
                segTNode.ImageIndex = 9
                segTNode.SelectedImageIndex = 9
            Else
                segTNode.ImageIndex = 10
                segTNode.SelectedImageIndex = 10
            End If
        End If
        tData.name = seg_site_obj.Tag
        tData.siteCode = seg_site_obj.SegmentSite
        tData.Id = seg_site_obj.oChildLink.SegmentUUID
        tData.segmentDBSite = seg_site_obj.oSegmentType.SegmentDBSite
        tData.segmentDBID = seg_site_obj.oSegmentType.SegmentDBID
        tData.segmentTypeCode = seg_site_obj.oSegmentType.SegmentTypeCode
        tData.hasEAMAttached = seg_site_obj.hasEAMAttached
        tData.eamUUID = DirectCast(seg_site_obj.eamUUID, Guid)

        tData.IsExpanded = False
        segTNode.Tag = tData
        tree_view.Nodes.Add(segTNode)
        Return segTNode
    End Function

#End Region

#Region "Segment Tree Navigation Code"

    ''' <summary>
    ''' Runs for every new selection, whether by mouse, keyboard or the SelectedNode assignment in
    ''' MouseDown. It expands the node and passes the segment's site code, Id, name and the full
    ''' paths of both trees to UpdateSelection.
    ''' </summary>
    Private Sub TreeViewSegment_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeViewSegment.AfterSelect
        Try
            Dim selected_node = TreeViewSegment.SelectedNode
            If selected_node Is Nothing Then
                Return
            End If
            Dim selSeg As TreeSegmentNodeTagData = selected_node.Tag
            selected_node.Expand()
            Dim seg_full_path = selected_node.FullPath
            ' Needs a selected node in TreeViewRS; with none, the exception goes to
            ' Debug.DisplayError and neither UpdateSelection nor the other forms are updated.
            Dim rs_full_path = TreeViewRS.SelectedNode.FullPath
            UpdateSelection(TagDataTreeList.itemTypes.segment, False, False,
                            selSeg.siteCode, selSeg.Id, "0000000000000000", "", "", selSeg.name, seg_full_path, rs_full_path)
            ' Other forms learn of the change only while _updateOtherForms is set.
            If _updateOtherForms Then
                UpdateSegmentActiveSelections(selSeg.siteCode, selSeg.Id)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Right button: selects the node under the pointer and builds the menu for its nodeType. Left
    ''' button: acts only when the node under the pointer is already selected. WinForms raises no
    ''' AfterSelect for that case, so this path re-sends the selection, with empty name and paths.
    ''' </summary>
    Private Sub TreeViewSegment_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeViewSegment.MouseDown
        Try
            If e.Button = MouseButtons.Right Then
                'This is the most accurate way I could figure out how to select just
                'the node that was right clicked.
                Dim selectedNode = TreeViewSegment.GetNodeAt(e.X, e.Y)
                ' Assigning SelectedNode raises AfterSelect before the menu is built. A click on
                ' empty space gives Nothing, which clears the selection and the menu.
                TreeViewSegment.SelectedNode = selectedNode
                If selectedNode Is Nothing Then
                    ClearRightClickMenu()
                    Return
                End If
                Dim tagData As TreeSegmentNodeTagData = selectedNode.Tag
                Dim itemType As String = tagData.nodeType
                Select Case itemType
                    Case "asset"
                        SetAssetRightClickMenu()
                    Case "segment"
                        SetSegmentRightClickMenu(tagData.isFolder)
                    Case "site"
                        SetSiteRightClickMenu()
                    Case Else
                        ClearRightClickMenu()
                End Select
            ElseIf e.Button = MouseButtons.Left Then
                Dim selectedNode = TreeViewSegment.GetNodeAt(e.X, e.Y)
                If selectedNode Is TreeViewSegment.SelectedNode Then
                    If selectedNode Is Nothing Then
                        Return
                    End If
                    Dim tagData As TreeSegmentNodeTagData = selectedNode.Tag
                    UpdateSelection(TagDataTreeList.itemTypes.segment, False, False,
                            tagData.siteCode, tagData.Id, "0000000000000000", "", "", "", "", "")
                    If _updateOtherForms Then
                        UpdateSegmentActiveSelections(tagData.siteCode, tagData.Id)
                    End If
                End If
            End If
        Catch pEx As Exception
            Debug.DisplayError(pEx, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the asset menu. Unlike the segment menu, missing rights leave items out rather than
    ''' disabling them. Add, Add From Model and Copy need _addAssetRight; Move, Delete and Edit plus
    ''' a separator need _layoutRight. Test history and warning settings always appear. The final
    ''' separator appears only with _layoutRight.
    ''' </summary>
    Private Sub SetAssetRightClickMenu()

        Try
            ClearRightClickMenu()
            checkRights()

            Dim mEdit As New MenuItem(MultiLang.Translate("Edit Asset"))
            AddHandler mEdit.Click, AddressOf editNamePlate_Click
            Dim mAdd As New MenuItem(MultiLang.Translate("Add Asset"))
            AddHandler mAdd.Click, AddressOf addAsset_Click
            Dim mAddModel As New MenuItem(MultiLang.Translate("Add Asset From Model"))
            AddHandler mAddModel.Click, AddressOf addAssetFromModel_Click

            Dim mMove As New MenuItem(MultiLang.Translate("Move Asset"))
            AddHandler mMove.Click, AddressOf moveAsset_Click

            Dim mCopy As New MenuItem(MultiLang.Translate("Copy Asset"))
            AddHandler mCopy.Click, AddressOf copyAsset_Click
            Dim mHistory As New MenuItem(MultiLang.Translate("Show Test History"))
            AddHandler mHistory.Click, AddressOf showTestHistory_Click

            Dim mWarning As New MenuItem(MultiLang.Translate("Show Warning Settings"))
            AddHandler mWarning.Click, AddressOf showWarningSettings_Click

            If _addAssetRight Then
                ContextMenu1.MenuItems.Add(mAdd)
                ContextMenu1.MenuItems.Add(mAddModel)
                ContextMenu1.MenuItems.Add(mCopy)
            End If
            If _layoutRight Then
                ContextMenu1.MenuItems.Add(mMove)
                ' Delete is created only here, inside the layout-rights branch.
                Dim mDel As New MenuItem(MultiLang.Translate("Delete Asset"))
                AddHandler mDel.Click, AddressOf removeAsset_Click
                ContextMenu1.MenuItems.Add(mDel)
                ContextMenu1.MenuItems.Add(mEdit)
                ContextMenu1.MenuItems.Add("-")
            End If
            ContextMenu1.MenuItems.Add(mHistory)
            ContextMenu1.MenuItems.Add(mWarning)
            If _layoutRight Then ContextMenu1.MenuItems.Add("-")

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the segment menu. Every item is added but disabled when its right is missing, so a
    ''' user without _layoutRight still sees the layout entries greyed out.
    ''' </summary>
    Private Sub SetSegmentRightClickMenu(ByVal is_segment_a_folder As Boolean)
        Try
            ClearRightClickMenu()
            checkRights()

            Dim mAdd As New MenuItem(MultiLang.Translate("Add Asset"))
            AddHandler mAdd.Click, AddressOf addAsset_Click
            mAdd.Enabled = _addAssetRight
            ContextMenu1.MenuItems.Add(mAdd)
            Dim mAddModel As New MenuItem(MultiLang.Translate("Add Asset From Model"))
            AddHandler mAddModel.Click, AddressOf addAssetFromModel_Click
            mAddModel.Enabled = _addAssetRight
            ContextMenu1.MenuItems.Add(mAddModel)
            ' For a folder node base_string becomes "Folder", so all four labels change together.
            ' With _layoutRight False, a folder shows "Add Folder", "Move Folder" and "Edit
            ' Folder" disabled, and its Add item calls addFolder_Click instead of
            ' addSegment_Click.
            Dim base_string As String = MultiLang.Translate("Segment")

            Dim mEdit As MenuItem
            If is_segment_a_folder = False Then
                ' The label joins two separately translated pieces, "Add " and the noun.
                mEdit = New MenuItem(MultiLang.Translate("Add ") & base_string)
                AddHandler mEdit.Click, AddressOf addSegment_Click
            Else
                base_string = MultiLang.Translate("Folder")
                mEdit = New MenuItem(MultiLang.Translate("Add ") & base_string)
                AddHandler mEdit.Click, AddressOf addFolder_Click
            End If
            mEdit.Enabled = _layoutRight

            Dim mEditSeg As New MenuItem(MultiLang.Translate("Edit ") & base_string)
            AddHandler mEditSeg.Click, AddressOf editSegment_Click
            mEditSeg.Enabled = _layoutRight

            Dim mMove As New MenuItem(MultiLang.Translate("Move ") & base_string)
            AddHandler mMove.Click, AddressOf moveSegment_Click
            mMove.Enabled = _layoutRight

            ContextMenu1.MenuItems.Add("-")
            ContextMenu1.MenuItems.Add(mEdit)
            ContextMenu1.MenuItems.Add(mMove)
            ' Delete is omitted in Review mode, checked with UI.getAppMode, while the status entry
            ' below checks UI.activeSelection.appMode instead.
            If UI.getAppMode <> AppMode.Review Then
                Dim mDel As New MenuItem(MultiLang.Translate("Delete ") & base_string)
                AddHandler mDel.Click, AddressOf removeSegment_Click
                mDel.Enabled = _layoutRight
                ContextMenu1.MenuItems.Add(mDel)
            End If
            ContextMenu1.MenuItems.Add(mEditSeg)
            If UI.activeSelection.appMode = AppMode.Live Then
                ContextMenu1.MenuItems.Add("-")

                Dim mGetEAMState As New MenuItem(MultiLang.Translate("PdMAEYE System Status"))
                AddHandler mGetEAMState.Click, AddressOf getEAMStateMenu_Click
                mGetEAMState.Enabled = _layoutRight
                ContextMenu1.MenuItems.Add(mGetEAMState)
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

#End Region

#Region "EAM Status"

    ''' <summary>
    ''' Uses the EAM UUID of the active selection's segment, so the result follows
    ''' UI.activeSelection rather than the tree's current node.
    ''' </summary>
    Public Function getCurrentEACUUIDFromSelectedSegment() As String
        Return getCurrentEACUUIDFromEAM(UI.activeSelection.Segment.eamUUID.ToString())
    End Function

    ''' <summary>
    ''' Takes eac_uuid from the first row of the first table returned by PdO.getEAMOnEACList. Any
    ''' failure gives "", and callers pass that string on unchanged. This includes a failed call, no
    ''' table, no row, or a missing column.
    ''' </summary>
    Private Function getCurrentEACUUIDFromEAM(ByVal eam_uuid As String) As String
        Dim eacUUID As String = ""
        Dim eamDataSet As New DataSet
        Try
            eamDataSet = PdO.getEAMOnEACList(eam_uuid)
            eacUUID = eamDataSet.Tables(0).Rows(0)("eac_uuid").ToString()
        Catch ex As Exception
            eacUUID = ""
        End Try
        Return eacUUID
    End Function

    Private Sub pingBusMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim eacUUID As String = getCurrentEACUUIDFromSelectedSegment()
        ' The ping goes to the EAC of the selected segment and carries the active agent's UUID and
        ' a fixed message body.
        Dim bodMessage As New eacDefinitions.bodInterface("pingStatus", "9.0", "1.0", UI.activeSelection.Agent.agent_uuid, "", eacUUID, "", "", "", """message"" : ""ping status""", False)
        AzureBus.SendMessage(bodMessage.getJsonString)
    End Sub

    ''' <summary>
    ''' Creates and initialises the status form and gives it the EAC UUID. It then sends the
    ''' getAllLiveEAMStatus request before the form is shown.
    ''' </summary>
    Private Sub getEAMStateMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim eamStatusForm As New FormEAC_EAMTestSchedulesStatus(References)
        eamStatusForm.setAssemblyLocationRef = References.Location
        eamStatusForm.init(True)
        eamStatusForm._eacUUID = getCurrentEACUUIDFromSelectedSegment()
        getAllLiveEAMStatus()
        eamStatusForm.Show(False)
    End Sub

    ''' <summary>
    ''' Sends a getAllLiveEAMStatus request to the selected segment's EAC with a fixed message body.
    ''' Errors from the selection lookup or the send are reported through Debug.DisplayError.
    ''' </summary>
    Public Sub getAllLiveEAMStatus()
        Dim eamDataSet As New DataSet
        Dim eacDataSet As New DataSet
        Try
            Dim eamUUID As String = UI.activeSelection.Segment.eamUUID.ToString()
            Dim eacUUID As String = getCurrentEACUUIDFromSelectedSegment()
            Dim eamStateJson As String = """eamState"":{""eam_uuid"":""" & eamUUID & """}"
            Dim bodMessage As New eacDefinitions.bodInterface("getAllLiveEAMStatus", "9.0", "1.0", UI.activeSelection.Agent.agent_uuid, "", eacUUID, "", "", "", """message"" : ""getAllLiveEAMStatus""", False)
            AzureBus.SendMessage(bodMessage.getJsonString)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Asks the selected segment's EAC for the state of that segment's EAM. The payload names the
    ''' EAM, so an eamUUID of X is sent as "eamState":{"eam_uuid":"X"}.
    ''' </summary>
    Public Sub getEAMStateCreateBusMessage()
        Dim eamDataSet As New DataSet
        Dim eacDataSet As New DataSet
        Try
            Dim eamUUID As String = UI.activeSelection.Segment.eamUUID.ToString()
            Dim eacUUID As String = getCurrentEACUUIDFromSelectedSegment()
            Dim eamStateJson As String = """eamState"":{""eam_uuid"":""" & eamUUID & """}"
            Dim bodMessage As New eacDefinitions.bodInterface("getEamState", "9.0", "1.0", UI.activeSelection.Agent.agent_uuid, "", eacUUID, "", "", "", eamStateJson, False)
            AzureBus.SendMessage(bodMessage.getJsonString)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Asks the selected segment's EAC for one task's state. A task_UUID of T1 becomes the payload
    ''' "task_uuid" : "T1", and is sent with the active agent's UUID. Exceptions are caught and
    ''' dropped without any message.
    ''' </summary>
    Public Sub getTaskStateCreateBusMessage(ByVal task_UUID As String)
        Try
            Dim eacUUID As String = getCurrentEACUUIDFromSelectedSegment()
            Dim taskJson As String = ""
            taskJson &= """task_uuid"" : """ & task_UUID & """, "
            Dim bodMessage As New eacDefinitions.bodInterface("getTaskState", "9.0", "1.0", UI.activeSelection.Agent.agent_uuid, "", eacUUID, "", "", "", taskJson, False)
            AzureBus.SendMessage(bodMessage.getJsonString)
        Catch ex As Exception
        End Try
    End Sub

#End Region


End Class

End Namespace
