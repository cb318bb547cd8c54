' Shows the side selection-info panel for one asset and pushes last-test dates out as preview-pane
' events. The by-UUID overload fetches the asset summary dataset and hands it to the dataset
' overload. That overload builds the nameplate, makes the panels visible, swaps in the new
' nameplate, then refreshes last-test dates and the test setup panel.
' RefreshSiteNavigatorLastTestsTaken repeats this on every open FormSiteNavigator child. The file
' also declares a watch-list cache holder, a tree-node tag and two enums.
Imports System.Windows.Forms.ToolBar
Imports AMDEV
Imports AssetManager.assetObject
Imports AssetManager.FormMeasurementDetail
Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread
Imports Newtonsoft.Json
Imports BelteDor
Imports ZenroLin
Imports ZenroLinVB
Imports belmemex.util
Imports belmemex.util.events
Imports ZenroLin.BLL.utilities
Imports ScottPlot
Imports Jallerix.util.TableUtilities

Namespace belmemex.assetmanager
Partial Public Class FormWatchListLocal
    Inherits BelmemexForm


    Private Sub LoadSelectionInfoPanelForAsset(asset_org_site As String, asset_uuid As String)
        ' Processes pending window messages before the summary fetch below, which runs on this
        ' thread.
        Application.DoEvents()

        Dim asset_summary_dataset As DataSet = PdO.getBelmeMexAssetSummaryList(asset_org_site, asset_uuid)
        LoadSelectionInfoPanelForAsset(asset_summary_dataset, asset_uuid)
    End Sub
    Sub LoadSelectionInfoPanelForAsset(asset_summary_dataset As DataSet, asset_uuid As String)

        Dim nameplate_panel As Panel = _previewPane.BuildNameplate(asset_summary_dataset)

        ' Shrinks the container only when the panel is being shown for the first time, so repeated
        ' calls shrink it once. For example, a 1000-wide container with a 300-wide panel becomes
        ' 700 and then stays 700.
        If (Not pnlSelectionInfo.Visible) Then
            containerSC.Width = containerSC.Width - pnlSelectionInfo.Width
        End If

        pnlNameplate.Visible = True
        pnlSelectionInfo.Visible = True
        pnlTestSetup.Visible = True

        ' Disposing a control removes it from its parent's Controls, so index 0 moves to the next
        ' child until the collection is empty.
        While pnlNameplate.Controls.Count > 0
            pnlNameplate.Controls(0).Dispose()
        End While
        pnlNameplate.Controls.Clear()
        ' The host panel takes the height of the newly built nameplate so it neither clips nor
        ' leaves a gap.
        pnlNameplate.Height = nameplate_panel.Height
        pnlNameplate.Controls.Add(nameplate_panel)

        RefreshLastTestTaken(asset_uuid, asset_summary_dataset)

        SetupTestSetupPanel(asset_summary_dataset)
    End Sub


    Friend Sub RefreshSiteNavigatorLastTestsTaken(ByVal current_object As Object)
        Try

            ' Any failure in the cast, the lookup or the refresh is swallowed by the empty Catch
            ' below.
            Dim current_asset_id As String = CType(current_object, String)
            For Each childForm As Form In UI.mdichildren
                If TypeOf (childForm) Is FormSiteNavigator Then
                    Dim local_child = CType(childForm, FormSiteNavigator)
                    ' The dataset is fetched on the calling thread with ActiveAsset's org site,
                    ' then passed to the child.
                    Dim local_asset_summary_ds As DataSet = PdO.getBelmeMexAssetSummaryList(ActiveAsset.asset_org_site, current_asset_id)
                    ' BeginInvoke queues both refresh calls on the child's UI thread and returns
                    ' without waiting.
                    If local_child.InvokeRequired Then
                        local_child.BeginInvoke(New MethodInvoker(Sub()
                                                                      local_child.RefreshLastTestTaken(current_asset_id, local_asset_summary_ds)
                                                                      local_child.LoadSelectionInfoPanelForAsset(local_asset_summary_ds, current_asset_id)
                                                                  End Sub))
                    Else
                        local_child.RefreshLastTestTaken(current_asset_id, local_asset_summary_ds)
                        local_child.LoadSelectionInfoPanelForAsset(local_asset_summary_ds, current_asset_id)
                    End If

                End If

            Next
        Catch ex As Exception

        End Try

    End Sub

    Public Sub RefreshLastTestTaken(selection_id As String, Optional asset_summary_dataset As DataSet = Nothing)

        ' Late-bound object whose members are resolved at run time, so a missing member fails only
        ' when the Try block runs.
        Dim pl As Object = UI.getComponentRef("ProcessLayer")
        Dim plTest As Object = Nothing
        Dim LastTestDS As Object = Nothing
        Try
            plTest = pl.Test
            ' If getLastTestEvents throws, LastTestDS keeps this value and is still iterated
            ' below.
            LastTestDS = pl.LastTestClassEvent
            LastTestDS = plTest.getLastTestEvents(ActiveAsset.asset_org_site, ActiveAsset.asset_UUID)
            Debug.WriteLine("returned from sucessful PL call LOCAL WL")

        Catch ex As Exception
            Debug.WriteLine("failed to retrieve watchlist PL LOCAL WL" & ex.ToString)
        End Try

        If (LastTestDS IsNot Nothing) Then
            For Each test In LastTestDS.oMeasurement
                ' ID "1" raises the MCE date event and "2" the Emax date event. Any other tech
                ' class is skipped.
                If test.oTechClassType.TechClassID = "1" Then
                    UpdateLastMceTestDate.RaiseLastMCeTestDatePreviewPane(CType(test.Recorded, String))
                ElseIf (test.oTechClassType.TechClassID = "2") Then
                    UpdateLastEmaxTestDate.RaiseLastEmaxTestDatePreviewPane(CType(test.Recorded, String))
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Cache entry that keeps a watch list's dataset next to a second dataset for the original. The
    ''' unassigned-assets flag starts False.
    ''' </summary>
    Private Class cacheDSObject
        Public watchListID As String
        Public watchListDS As DataSet
        Public originalWatchListDS As DataSet
        Public isUnassignedAssetsWL As Boolean = False
    End Class

    ''' <summary>
    ''' Bundles a data row, its dataset and the item type so one value can carry a selection.
    ''' </summary>
    Public Structure WatchListTreeViewTag
        Public row As DataRow
        Public ds As DataSet
        Public treetype As selectedTreeItemTypes
    End Structure

    Public Enum navIndex As Integer
        site = 0
        watchList = 1
        myList = 2
        healthNormal = 3
        healthObserve = 4
        healthnWarning = 5
        healthSevere = 6
        healthUnassigned = 7
    End Enum

    Public Enum selectedTreeItemTypes As Integer
        None = 0
        MyName = 1
        OtherName = 2
        MySite = 3
        OtherSite = 4
        MyList = 5
        OtherList = 6
        Invalid = 7
        ' The same lists under the names the tree handlers use.
        UserList = MyList
        ''' <summary>
        ''' These aliases share values 5 and 6, so UserList and MyList compare equal.
        ''' </summary>
        PublicList = OtherList
    End Enum

End Class

End Namespace
