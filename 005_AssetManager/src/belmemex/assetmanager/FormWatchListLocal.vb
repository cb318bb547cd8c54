Imports System.Math
Imports System.Data.SqlClient
Imports C1.Win.C1Chart
Imports AssetManager.UserInterface
Imports BelteDor
Imports ZenroLin
Imports belmemex.util
Imports eac
Imports FarPoint.Win.Spread
Imports Newtonsoft.Json
Imports ScottPlot

Namespace belmemex.assetmanager
    Partial Public Class FormWatchListLocal
        Inherits BelmemexForm
        Private _assetInterface As AssetInterface = AssetInterface.GetInstance()
        Private NOT_AVAILABLE As String = MultiLang.Translate("Not Available")
        Private UNASSIGNED_ASSETS As String = MultiLang.Translate("Unassigned Assets")
        Private UNKNOWN As String = MultiLang.Translate("Unknown")
        Private _wlSiteName As String
        Private _wlSiteCode As String
        Private _wlActiveTreeViewTag As WatchListTreeViewTag
        Private _listToolTipCurrentNode As Windows.Forms.TreeNode
        Private _myListTreeNode As New TreeNode
        Private _firstWLNode As New TreeNode
        Private _activeTag As TagDataTreeList
        Private _sitesDS As DataSet = New DataSet
        Private _agentOnSiteDS As DataSet
        Private _localAssetsListDS As DataSet
        Private _localAssetListForFilteringDS As DataSet
        Private _localWatchListsListDS As DataSet
        Private _selectedWatchListDS As New DataSet
        Private _selectedWatchlistItemsDS As New DataSet
        Private _selectedWatchListLayoutDataDS As DataSet
        Private _isWLItemsChanged As Boolean
        Private _isFPlistChanging As Boolean
        Private _colHealthImage As Short
        Private _colOrderSeq As Short
        Private _colMCEDate As Short
        Private _colEMAXDate As Short
        Private _colHealthChangeDate As Short
        Private _colLastSortedColumn As Short
        Private _colTag As Short
        Private _lastSortedDirection As Model.SortIndicator = Model.SortIndicator.Ascending
        Private _listTooltipMouseMoveRow As Short
        Private _listTooltipCurrentRow As Short
        Private _lastColumnSortedIndex As Integer = 0
        Private _lastColumnSortedAscending As Boolean = False
        Private _menuBar As New MenuStrip
        Private _externalCallMade As Boolean = False
        Private _runningActivity As Boolean = False
        Private _previewPane As PreviewPane
        'The cacheWLObjects allows us to enter/exit out of a screen and have the state of the watch (changes now kept)
        Private _cacheWLObjects As List(Of cacheDSObject) = New List(Of cacheDSObject)
        Private _colHealthCaption As Short
        Private _colHealthImageIndex As Short
        Private _colAssetLocation As Short

        'Required by the Windows Form Designer

        ''' <summary>
        ''' Returns Nothing when the cache is empty, when the ID is not found, or when lookup fails.
        ''' Callers must treat Nothing as a cache miss.
        ''' </summary>
        Private Function getWatchListFromCache(watchList_id As String) As DataSet
            'This method loops through our cached DataSets to find the correct watchList and
            'return it to the calling method.
            If _cacheWLObjects.Count = 0 Then
                Return Nothing
            End If
            Dim retDS As DataSet = New DataSet
            Dim foundWL As Boolean = False
            Try
                For i As Integer = 0 To _cacheWLObjects.Count - 1
                    ' The first entry with a matching ID wins. Later duplicates are never reached.
                    If _cacheWLObjects(i).watchListID = watchList_id Then
                        foundWL = True
                        retDS = _cacheWLObjects(i).watchListDS
                        Exit For
                    End If
                Next
                If foundWL = False Then
                    retDS = Nothing
                End If
            Catch ex As Exception
                retDS = Nothing
            End Try
            Return retDS
        End Function

        Private Sub updateWatchListInCache(watch_list_id As String)
            'This method is called when items are moved around in the Spread.
            'We update the cache's watchListDS with the most recent order.
            'This method is only called by the drag/drop events of the spread.
            Try
                ' Only the first cache entry for the ID is updated. An ID that is not cached is
                ' ignored silently.
                For i As Integer = 0 To _cacheWLObjects.Count - 1
                    Dim cacheObject As cacheDSObject = _cacheWLObjects(i)
                    If cacheObject.watchListID = watch_list_id Then
                        ' The unassigned-assets list has no ordering_seq column to update, so it
                        ' is reloaded instead of renumbered.
                        If cacheObject.isUnassignedAssetsWL = False Then
                            'For Unassigned Asset WL, the SP used to obtain the DS doesn't
                            'return the ordering_seq column. For all other WL's, we need to update
                            'the DS.orderingSeq. If we need to add this functionality to the 'unassigned assets
                            'WL, we can add the ordering_seq when we add all Site assets to the DS in the
                            'LoadSpreadWithSelectedWatchlistAssets method.
                            For rowIDX As Integer = 0 To _sheetView.RowCount - 1
                                Dim tmpTag As TagDataTreeList = getActiveTagFromRow(rowIDX)
                                Dim asset_uuid As String = tmpTag.asset_UUID
                                Dim wlDRs() As DataRow
                                ' Rows are matched by asset UUID, and only the first match gets
                                ' the new sequence. Spread rows whose asset is not in the cached
                                ' set are left out of the renumbering.
                                wlDRs = cacheObject.watchListDS.Tables(0).Select("asset_UUID='" & asset_uuid & "'")
                                If wlDRs.Length > 0 Then
                                    Dim dr As DataRow = wlDRs(0)
                                    ' The zero-padded four-digit text keeps text order equal to
                                    ' numeric order, e.g. row index 0 gives "0001" and index 11
                                    ' gives "0012". The padding only covers up to 9999 rows.
                                    dr.Item("ordering_seq") = Format(rowIDX + 1, "0000")
                                End If
                            Next
                        Else
                            'Simply refresh the cached WL from the database
                            Dim dsWL = New DataSet
                            ' The stored watch list keeps its DataSet as XML in the data_value
                            ' column of the first row. If nothing valid comes back, the cached
                            ' DataSet is kept as it was.
                            dsWL = PdO.getWatchList(watch_list_id)
                            If doesDSHaveValidData(dsWL) Then
                                cacheObject.watchListDS = New DataSet
                                Dim sr As New System.IO.StringReader(dsWL.Tables(0).Rows(0).Item("data_value"))
                                cacheObject.watchListDS.ReadXml(sr)
                            End If
                        End If
                        ' Marks the updated order as the cached DataSet's unchanged baseline. This
                        ' runs on both branches.
                        cacheObject.watchListDS.AcceptChanges()
                        Exit For
                    End If
                    cacheObject = Nothing
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' True only when the first table has at least one row. Any other tables are not checked.
        ''' </summary>
        Private Function doesDSHaveValidData(ByVal incoming_dataset As DataSet) As Boolean
            Dim validDS As Boolean = False
            Try
                If incoming_dataset IsNot Nothing Then
                    If incoming_dataset.Tables.Count > 0 Then
                        If incoming_dataset.Tables(0).Rows.Count > 0 Then
                            validDS = True
                        End If
                    End If
                End If
            Catch ex As Exception
                validDS = False
            End Try
            Return validDS
        End Function
        Private Sub refreshWatchListOrderUsingCache(ByVal watchList_id As String)
            'This method is called when the 'Revert' button is pushed.  We simply pull 
            'The data from the originalWatchListDS entry in the cache and reload the spread
            Try
                ' If the watch list has no cache entry, Revert leaves the grid and the cache
                ' untouched.
                For i As Integer = 0 To _cacheWLObjects.Count - 1
                    Dim cacheObject As cacheDSObject = _cacheWLObjects(i)
                    If cacheObject.watchListID = watchList_id Then
                        cacheObject.watchListDS = New DataSet
                        ' A copy is taken so later drags, which edit watchListDS, never reach
                        ' originalWatchListDS. Because of this, Revert can be used any number of
                        ' times.
                        cacheObject.watchListDS = cacheObject.originalWatchListDS.Copy()
                        cacheObject.watchListDS.AcceptChanges()
                        _selectedWatchlistItemsDS = New DataSet
                        ' This is a second, separate copy, so the grid's working set and the cache
                        ' entry do not share rows.
                        _selectedWatchlistItemsDS = cacheObject.originalWatchListDS.Copy()
                        _selectedWatchlistItemsDS.AcceptChanges()

                        ' The spread is reloaded only when the fill succeeds. Otherwise it keeps
                        ' its current rows.
                        If fillWatchListDSWithSelectedWatchListAssets() = True Then
                            'Note: Use the _selectedWatchlistItemsDS
                            loadSpreadWithSelectedWatchlistAssets()
                        End If
                        ' Select All is enabled only when the spread ends up with at least one
                        ' row, whichever path was taken above.
                        If _sheetView.Rows.Count > 0 Then
                            ButtonSelectAll.Enabled = True
                        Else
                            ButtonSelectAll.Enabled = False
                        End If
                        Exit For
                    End If
                    cacheObject = Nothing
                Next

            Catch ex As Exception
            End Try
        End Sub
        Private Sub fpList_RowDragMove(sender As Object, e As DragMoveEventArgs)

        End Sub

        Private Sub fpList_RowDragMoveCompleted(sender As Object, e As DragMoveCompletedEventArgs)
            Try
                ' The current list ID comes from the first row of the selected watch list. With no
                ' list selected, the lookup throws and the cache is left as it was.
                Dim currentWLID As String = _selectedWatchListDS.Tables(0).Rows(0).Item("watch_list_id")
                'We need to update the watch list information in the cache
                updateWatchListInCache(currentWLID)
            Catch ex As Exception
            End Try
        End Sub

        Private Sub revertOrderBtn_Click(sender As Object, e As EventArgs) Handles revertOrderBtn.Click
            Try
                ' Same lookup as after a drag. With no list selected, nothing is reverted.
                Dim currentWLID As String = _selectedWatchListDS.Tables(0).Rows(0).Item("watch_list_id")
                refreshWatchListOrderUsingCache(currentWLID)
            Catch ex As Exception
            End Try
        End Sub

        Public Sub New(ByRef references As ReferenceObjects)
            MyBase.New(references, True)
            InitializeComponent()
            ' Runs after InitializeComponent, because the menu and handlers need the designer
            ' controls to exist.
            initMenu()
            InitAddHandlers()
            fpList.SetCursor(CursorType.Normal, Cursors.Arrow)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
