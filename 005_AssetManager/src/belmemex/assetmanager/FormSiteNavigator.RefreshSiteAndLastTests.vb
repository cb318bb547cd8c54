Imports belmemex.Interfaces
Imports uc_site_navigator
Imports belmemex.util
Imports belmemex.util.events


Namespace belmemex.assetmanager
    Partial Public Class FormSiteNavigator
        Inherits Global.belmemex.util.BelmemexForm

        ' Holds the preview pane object

        'Used to find specific node


        ''' <summary>
        ''' Reloads the navigator for the selected segment node's site and id, or for the given
        ''' arguments when either of those is missing. Returns False only when the fallback reload
        ''' throws; any other exception is logged and True is returned.
        ''' </summary>
        Public Function refreshSite(ByVal segment_site As String, _
                                    ByVal segment_uuid As String) As Boolean
            Dim res As Boolean = True
            Try
                Dim sel As TreeNode = TreeViewSegment.SelectedNode
                ' With no node selected in TreeViewSegment, this throws and the outer handler logs
                ' it, so no reload happens.
                Dim seg_data As TreeSegmentNodeTagData = CType(sel.Tag, TreeSegmentNodeTagData)

                ' The message box blocks until it is dismissed, so the reload below always waits
                ' for the user.
                MessageBox.Show(MultiLang.Translate("Refreshing Site Navigator"), MultiLang.Translate("Site Navigator"), _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Or evaluates both checks. Either one being Nothing is enough to switch to the
                ' caller's arguments.
                If seg_data.siteCode Is Nothing Or seg_data.Id Is Nothing Then
                    Try
                        If Not clsFormRef.FormSiteNavigator Is Nothing Then
                            clsFormRef.FormSiteNavigator.ReloadFolderAndDisplaySegment(segment_site, segment_uuid, OptionsLocationBar.UseDefault)
                        End If
                    Catch ex As Exception
                        Debug.DisplayError(ex, "")
                        res = False
                    End Try
                Else
                    clsFormRef.FormSiteNavigator.ReloadFolderAndDisplaySegment(seg_data.siteCode, seg_data.Id, OptionsLocationBar.UseDefault)

                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
            Return res
        End Function

        Private Sub menuItemAddFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemAddFolder.Click
            ' this can be called from other places
            ' make sure right or left context menu has proper items and values assigned to those items before calling

            Try

                Me._assetInterface.addFolder()
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("An error occurred while attempting to add a folder!"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Debug.DisplayError(ex, "")
            End Try
        End Sub
        Private Sub menuItemAddSegment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemAddSegment.Click
            ' this can be called from other places
            ' make sure right or left context menu has proper items and values assigned to those items before calling

            Try

                Me._assetInterface.addSegment()

            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("An error occurred while attempting to add a Segment!"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Debug.DisplayError(ex, "")
            End Try
        End Sub
#Region "Segment Tree Region"
        ''' <summary>
        ''' A right click on a site reloads the segment tree and sets up the add menus. A left click
        ''' loads a site only when the clicked node is already the selection in TreeViewRS.
        ''' </summary>
        Private Sub TreeViewRS_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewRS.NodeMouseClick
            Try

                If e.Button = System.Windows.Forms.MouseButtons.Right Then
                    ' get selected node else there will be an exception when trying to right click on empty space
                    Dim selected_node As TreeNode = e.Node
                    Dim node_data As TreeRSNodeTagData
                    node_data = CType(selected_node.Tag, TreeRSNodeTagData) ' cast Tag to new data type

                    ' when right click occurs force an update of the segment tree for this site
                    ' don't want to show a break in the button bar until the site changes 
                    If node_data.nodeType = "site" Then
                        loadSegmentTree(node_data.siteCode)
                        ' Same arguments as the left-click branch, so both clicks leave an
                        ' identical selection for the site.
                        UpdateSelection(TagDataTreeList.itemTypes.segment, False, False, node_data.siteCode, CStr(0), "0000000000000000", "", "", "", "", "")
                        ' when right click occurs on a new site change the current site districts, oil types
                        UpdateSiteActiveSelections(node_data.siteCode)
                    End If
                    ' otherwise leave it alone
                    ' this sub assigns the selected node
                    If selected_node Is Nothing Then
                        ClearRightClickMenu()
                        Exit Sub
                    End If

                    ' The menu states are read after checkRights, so they reflect any change it
                    ' makes to _layoutRight.
                    Me.checkRights()

                    Me.menuItemAddFolder.Enabled = Me._layoutRight
                    Me.menuItemAddSegment.Enabled = Me._layoutRight

                ElseIf e.Button = System.Windows.Forms.MouseButtons.Left Then
                    ' GetNodeAt returns Nothing over empty space, and that also clears the site
                    ' tree's selection.
                    Dim selected_node As TreeNode = Me.TreeViewRS.GetNodeAt(e.X, e.Y) ' use x and y from event to get node
                    Me.TreeViewRS.SelectedNode = selected_node
                    ' Stop unless the node under the cursor is the one TreeViewRS reports as
                    ' selected.
                    If Not Me.TreeViewRS.SelectedNode Is selected_node Then
                        Exit Sub
                    End If

                    ' this handles a left click on a site item
                    Dim node_data As TreeRSNodeTagData
                    node_data = CType(selected_node.Tag, TreeRSNodeTagData) ' cast Tag to new data type

                    If node_data.nodeType = "site" Then

                        loadSegmentTree(node_data.siteCode)
                        UpdateSelection(TagDataTreeList.itemTypes.segment, False, False, node_data.siteCode, CStr(0), "0000000000000000", "", "", "", "", "")
                        If Me._updateOtherForms Then
                            UpdateSiteActiveSelections(node_data.siteCode)
                        End If

                    ElseIf node_data.nodeType = "region" Then
                    End If

                End If ' else left click


            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End Sub

        ' Nested class that defines data handled by Tag property.
        ' A class within a class.
        Private Class TreeRSNodeTagData
            Public nodeType As String ' region, site, break
            ''' <summary>
            ''' A String field given False holds the text "False", not a Boolean.
            ''' </summary>
            Public loaded As String = False ' has this folder been loaded yet
            Public siteCode As String
            Public name As String
            Public Id As String
        End Class
#End Region

#Region "Tree View Segment Region"
        ' client code will set node.Tag property to an instance of this class
        Private Class TreeSegmentNodeTagData
            Public nodeType As String ' folder, segment
            Public siteCode As String
            Public name As String
            Public Id As String
            Public segmentDBSite As String
            Public segmentDBID As String
            Public segmentTypeCode As String

            Public IsExpanded As Boolean 'is the node expanded >> put this information in the tag at the tablecode level
            Public isFolder As Boolean 'or segment

            Public hasEAMAttached As Boolean 'to tell if the segment has an eam attached 
            Public eamUUID As Guid
        End Class
#End Region

#Region "Test History Button Region"
        '''<summary>
        ''' Try getting the TestHistory class for PL by looping through selection's process_layer object
        ''' </summary>
        Private Sub btnLastMCE_Click(sender As Object, e As EventArgs)
            ' maint (1)
            Me._previewPane.OpenTestHistoryForTechType(1)
        End Sub

        ''' <summary>
        ''' Try getting the TestHistory class for PL by looping through selection's process_layer object
        ''' </summary>
        Private Sub btnLastEmax_Click(sender As Object, e As EventArgs)
            ' maint (2)
            Me._previewPane.OpenTestHistoryForTechType(2)
        End Sub

        'Handle new event RegisterTestHistory from process layer
        Public Sub RefreshLastTestTaken(ByVal selection_id As String, _
                                        Optional ByVal summary_dataset As DataSet = Nothing, _
                                        Optional ByRef ui_ref As Object = Nothing)

            Dim LastTest = Nothing

            Dim lastMceTestDate = New UpdateLastMceTestDate.lastMceTestDateArgs()
            Dim lastEmaxTestDate = New UpdateLastEmaxTestDate.lastEmaxTestDateArgs()

            Dim asset_org_site As String

            ' ui_ref is ByRef, so falling back to Me.UI also changes the caller's variable.
            If ui_ref Is Nothing Then
                ui_ref = Me.UI
            End If

            If Not ui_ref Is Nothing Then
                asset_org_site = ui_ref.activeselection.asset.asset_org_site
            Else
                ' Used only when both ui_ref and Me.UI are Nothing. The dataset must then have
                ' table q_belmemex_as_sum with at least one row.
                asset_org_site = summary_dataset.Tables("q_belmemex_as_sum").Rows(0)("asset_org_site")
            End If

            lastEmaxTestDate.AssetUUID = selection_id
            lastEmaxTestDate.AssetOrgSite = Me.ActiveAsset.asset_org_site

            lastMceTestDate.AssetUUID = selection_id
            lastMceTestDate.AssetOrgSite = Me.ActiveAsset.asset_org_site


            'since the site navigator raises the register test history event we can no longer rely on getting the ActiveAsset first from the preview pane
            'this ActiveAsset should point at the (parent) asset assigned to this machine
            'just grab the last test event from the process layer in this active selection
            Dim oPL = If(ui_ref Is Nothing, Nothing, ui_ref.getComponentRef("ProcessLayer"))

            Dim LastTest_temp
            Try

                ' If reading Test throws, LastTest stays Nothing and no date events are raised.
                LastTest_temp = oPL.Test
                LastTest = oPL.LastTestClassEvent

                ' This replaces the LastTestClassEvent value. If getLastTestEvents throws,
                ' LastTest keeps that earlier value.
                LastTest = LastTest_temp.getLastTestEvents(Me.ActiveAsset.asset_org_site, Me.ActiveAsset.asset_UUID)

            Catch exTst As Exception
                Debug.WriteLine("failed to retrieve PL for SITENAV 3" & exTst.ToString)

            End Try

            If LastTest IsNot Nothing Then
                For Each EventMeasurement In LastTest.oMeasurement

                    ' IDs are compared as strings. "1" is mechanical and "2" is electrical,
                    ' matching the tech types passed to OpenTestHistoryForTechType. Every other ID
                    ' is skipped.
                    If EventMeasurement.oTechClassType.TechClassID = "1" Then                                   ' Mechanical
                        'Raise a preview pane event to update Last MCE Test date
                        UpdateLastMceTestDate.RaiseLastMCeTestDatePreviewPane(EventMeasurement.Recorded)
                    ElseIf EventMeasurement.oTechClassType.TechClassID = "2" Then                               ' Electrical
                        ' Set again for each electrical measurement, so the last electrical one in
                        ' the list decides the final flag.
                        If EventMeasurement.IsEAM Then
                            ui_ref.activeselection.testHistory.EAMLastTestEvent = True
                        Else
                            ui_ref.activeselection.testHistory.EAMLastTestEvent = False
                        End If
                        'Raise a preview pane event to update Last Emax Test date
                        UpdateLastEmaxTestDate.RaiseLastEmaxTestDatePreviewPane(EventMeasurement.Recorded)
                    End If

                Next
            End If

        End Sub
#End Region


#Region "test Setup Panel"
        ''' <summary>
        ''' Fill the panel above 
        ''' </summary>
        ''' <param name="asset_summary_dataset">refresh from SummaryDataset</param>
        Public Sub SetupTestSetupPanel(ByVal asset_summary_dataset As DataSet)
            Dim sp As FarPoint.Win.Spread.FpSpread
            ' Clearing first keeps exactly one spread in the panel across repeated refreshes.
            Do While Me.pnlTestSetup.Controls.Count > 0
                Me.pnlTestSetup.Controls(0).Dispose()
            Loop
            Me.pnlTestSetup.Controls.Clear()
            sp = Global.belmemex.util.Spreads.CreateTestSetupPanel(Me.UI, asset_summary_dataset, True, Nothing)

            sp.Dock = System.Windows.Forms.DockStyle.Fill
            ' The spread has no parent yet, so Dock has not resized it. Its created height still
            ' sizes the panel, and Fill then makes it follow the panel.
            Me.pnlTestSetup.Height = sp.Height
            Me.pnlTestSetup.Controls.Add(sp)
        End Sub
#End Region

        Private Sub FormSiteNavigator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        End Sub

        Private Enum OptionsLocationBar As Integer
            UseDefault = 0
            Clear = 1
            UseString = 2
        End Enum

        Public Enum navIndex As Integer
            site = 0
            closedFolder = 1
            openFolder = 2
            conditionNormal = 3
            conditionObserve = 4
            conditionWarning = 5
            conditionSevere = 6
            conditionUnassigned = 7
            driveIcon = 8
            eamSegment = 9
            eamSegmentWithDrive = 10
        End Enum

        Public Delegate Sub receiveBusMessageDelegate(ByVal bus_message As String, ByRef response_message As String)
    End Class
End Namespace
