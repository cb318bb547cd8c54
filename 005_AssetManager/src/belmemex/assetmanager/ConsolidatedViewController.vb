' Keeps a private copy of the active asset selection, asks References.Pdo for an assignment
' summary of it, and passes that summary with an error code to a FormConsolidatedView it creates.
' The constructor empties a copy of the selection, fills it from the active asset or
' multi-selection, then builds or accepts a summary before the form displays it. Refresh, removal
' and add methods change the private copy and rerun the summary-then-display path.
' UpdateMultiSelectList pushes a chosen subset back to the active selection, and the error code is
' kept across refreshes unless a caller passes a value other than -1.
Imports AssetManager.UI
Imports belmemex.util

Namespace belmemex.assetmanager
Public Class ConsolidatedViewController
    Inherits Global.belmemex.util.BelmemexController

    Private _formConsolView As FormConsolidatedView
    Private _internalMultiSelectDS As DataSet
    Private _assetSummaryListDS As DataSet
    ''' <summary>
    ''' -1 marks no error code, and SetErrorCode ignores -1 so an earlier code survives.
    ''' </summary>
    Private _errorCode As Integer = -1


    Public Sub New(ByRef ref_objects As ReferenceObjects, Optional ByVal asset_summary_list_dataset As DataSet = Nothing,
                   Optional ByVal error_code As Integer = -1)
        MyBase.New(ref_objects)
        ' Copying and then clearing gives a table with the selection's columns but no rows, so
        ' PopulateDataset fills it only from the current selection.
        _internalMultiSelectDS = References.UI.activeselection.uImultiSelectionDataset.copy
        _internalMultiSelectDS.Tables(0).Clear()
        PopulateDataset()
        ' When a summary is passed in, no Pdo call is made during construction.
        If asset_summary_list_dataset Is Nothing Then
            GetSummaryList(_internalMultiSelectDS)
        Else
            _assetSummaryListDS = asset_summary_list_dataset
        End If
        _errorCode = error_code
        ' The form must exist before DisplayAssetSummaryList, which calls into it.
        _formConsolView = New FormConsolidatedView(ref_objects, Me)
        _formConsolView.setReferences(ref_objects)
        DisplayAssetSummaryList()
    End Sub

    Public Sub PerformListRefresh()
        GetSummaryList(_internalMultiSelectDS)
        DisplayAssetSummaryList()
    End Sub

    ''' <summary>
    ''' Replaces the private selection with the active one, so earlier local removals and additions
    ''' are discarded.
    ''' </summary>
    Public Sub PerformActiveSelectionRefresh(Optional ByVal error_code As Integer = -1)
        SetErrorCode(error_code)
        ' A copy, as in the constructor, so that later removals here leave the active selection
        ' as it is.
        _internalMultiSelectDS = References.UI.activeselection.uImultiSelectionDataset.copy
        GetSummaryList(_internalMultiSelectDS)
        DisplayAssetSummaryList()
    End Sub

    Private Sub GetSummaryList(ByVal asset_selection_dataset As DataSet)
        ' For an empty selection, Pdo is not called and the empty selection dataset itself is
        ' passed on as the summary.
        If asset_selection_dataset.Tables(0).Rows.Count = 0 Then
            _assetSummaryListDS = asset_selection_dataset
            Exit Sub
        End If

        With References.Pdo
            _assetSummaryListDS = .GetAssetAssignmentSummaryList(asset_selection_dataset)
        End With

    End Sub

    ''' <summary>
    ''' Each chosen row is matched in the private copy by both UUID and org site, and Select(...)(0)
    ''' throws if no row matches.
    ''' </summary>
    Public Sub UpdateMultiSelectList(ByVal selected_rows_list As List(Of DataRow))
        Dim new_ds As DataSet = _internalMultiSelectDS.Copy
        new_ds.Tables(0).Clear()
        For Each dr As DataRow In selected_rows_list
            Dim DS_select As String
            Dim selected_dr As DataRow
            DS_select = String.Format("asset_UUID = '{0}' AND asset_org_site = '{1}'", dr.Item("asset_UUID").ToString, dr.Item("asset_org_site"))
            selected_dr = _internalMultiSelectDS.Tables(0).Select(DS_select)(0)
            new_ds.Tables(0).ImportRow(selected_dr)
        Next
        new_ds.AcceptChanges()
        ' If no rows were chosen, the active selection stays as it was, yet the message below is
        ' still shown.
        If new_ds.Tables("item").Rows.Count > 0 Then
            UI.activeSelection.UIMultiSelectionDataSet = new_ds
            UI.activeSelection.UIMultiSelectionDataSet.AcceptChanges()
            UI.activeSelection.setMultiSelectMode()
            UI.activeSelection.nodeType = "asset"
            UI.AssetSelectionNotification()
        End If

        MessageBox.Show(MultiLang.Translate("The selected assets were updated successfully"), MultiLang.Translate("Selection Updates"), MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Rows are matched by UUID alone, and only the first match is removed. Rows with no match are
    ''' skipped, and errors are displayed but not rethrown.
    ''' </summary>
    Public Sub RemoveAssetFromSelection(ByVal datarow_list As List(Of DataRow))
        Try
            For Each row As DataRow In datarow_list
                Dim temp As DataRow() = _internalMultiSelectDS.Tables(0).Select("asset_UUID = '" & row.Item("asset_UUID").ToString & "'")
                If temp.Length < 1 Then
                Else
                    _internalMultiSelectDS.Tables(0).Rows.Remove(temp(0))
                End If
            Next
            _internalMultiSelectDS.AcceptChanges()
            PerformListRefresh()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Unlike removal, a failure here is displayed and then rethrown wrapped in a translated
    ''' message.
    ''' </summary>
    Public Sub AddSelectionToInternalSelection()
        Try
            PopulateDataset()
            PerformListRefresh()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw New Exception(Global.belmemex.util.MultiLang.Translate("Was unable to add the current selections to the summary list"), ex)
        End Try
    End Sub

    Private Sub PopulateDataset()
        ' Only an asset node type changes the private copy, and any other type leaves it
        ' untouched.
        If References.UI.activeselection.nodetype = "asset" Then
            If References.UI.activeselection.isSingleSelectMode Then
                Dim dr As DataRow = _internalMultiSelectDS.Tables(0).NewRow
                With References.ActiveAsset
                    dr.Item("asset_org_site") = .asset_org_site
                    dr.Item("asset_UUID") = .asset_UUID
                    dr.Item("as_db_site") = .as_db_site
                    dr.Item("as_db_id") = .as_db_id
                    dr.Item("as_type_code") = .as_type_code
                    dr.Item("name") = .name
                    dr.Item("circuit") = .circuit
                    dr.Item("lc_user_as_tag") = .lc_user_as_tag
                    dr.Item("lc_health_level_id") = .lc_health_level_id
                    dr.Item("belmemex_health_name") = .belmemex_health_name
                    dr.Item("lc_color_code") = .lc_color_code
                    dr.Item("asset_segmentsite") = .asset_segmentsite
                    dr.Item("asset_segment_uuid") = .asset_segment_uuid
                    dr.Item("lc_aa_tmp_id") = .lc_aa_tmp_id
                    dr.Item("lc_aa_local_as") = .lc_aa_local_as
                    dr.Item("belmemex_as_type_id") = .belmemex_as_type_id
                    dr.Item("lc_model_created") = .lc_model_created
                    ' The UUID check keeps a repeated add of the same single asset from creating a
                    ' duplicate row.
                    If _internalMultiSelectDS.Tables(0).Select("asset_UUID = '" & .asset_UUID & "'").Length = 0 Then
                        _internalMultiSelectDS.Tables(0).Rows.Add(dr)
                    End If
                End With
            Else
                If References.UI.activeselection.isMultiSelectMode Then
                    Dim temp_ds As DataSet = References.UI.activeselection.uiMultiSelectionDataset
                    _internalMultiSelectDS.Merge(temp_ds)
                End If
            End If
            ' Accepting changes leaves the added or merged rows unchanged in state before the
            ' summary is requested.
            _internalMultiSelectDS.AcceptChanges()
        End If
    End Sub

    Public Sub Show()
        _formConsolView.Show(False)
        _formConsolView.BringToFront()
    End Sub

    Private Sub SetErrorCode(error_code As Integer)
        ' For example, with a stored code of 5, PerformActiveSelectionRefresh() with no argument
        ' passes -1 and the code stays 5.
        If error_code = -1 Then Return
        _errorCode = error_code
    End Sub

    Private Sub DisplayAssetSummaryList()
        _formConsolView.DisplayAssetSummaryList(_assetSummaryListDS, _errorCode)
    End Sub
End Class
End Namespace
