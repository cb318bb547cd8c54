' UpdateCurrentSelectionType refreshes the selection state from the main window's active
' selection. In multi-select mode it changes only the mode, the dataset and the count. The
' single-asset string fields keep whatever an earlier single selection left in them. In single
' mode each asset key is copied through CStr, and the count becomes 1.
Namespace belmemex.report
    ''' <summary>
    ''' The designer's copy of the main window's asset selection: the single asset's keys, or the
    ''' multi-selection's "item" table, taken by UpdateCurrentSelectionType.
    ''' </summary>
    Public Class clsCurrentSelection
        Public Enum currentSelectionType
            SingleSelect
            MultipleSelect
        End Enum

        ''' <summary>
        ''' Stays SingleSelect until the first UpdateCurrentSelectionType call.
        ''' </summary>
        Public CurrentSelection As currentSelectionType = currentSelectionType.SingleSelect
        Public CurrentSelectionCount As Integer
        Public m_dsSelection As DataSet
        Public s_assetOrgSite As String = ""
        Public s_assetUUID As String = ""
        Public s_assetName As String = ""
        Public s_asDBSite As String = ""
        Public s_asDBID As String = ""
        Public s_asTypeCode As String = ""
        Public s_belmemexAsTypeID As String = ""

        Public Sub UpdateCurrentSelectionType(ui As Object, pdo As Object)
            Dim active As Object = ui.activeselection
            If CBool(active.isMultiSelectMode) Then
                CurrentSelection = currentSelectionType.MultipleSelect
                m_dsSelection = active.uimultiselectiondataset
                CurrentSelectionCount = 0
                ' The count stays 0 when the dataset is Nothing or has no "item" table, so callers
                ' can test the count rather than the dataset.
                If m_dsSelection IsNot Nothing AndAlso m_dsSelection.Tables.Contains("item") Then CurrentSelectionCount = m_dsSelection.Tables("item").Rows.Count
            Else
                CurrentSelection = currentSelectionType.SingleSelect
                Dim asset As Object = active.asset
                s_assetOrgSite = CStr(asset.asset_org_site)
                s_assetUUID = CStr(asset.asset_UUID)
                s_assetName = CStr(asset.name)
                s_asDBSite = CStr(asset.as_db_site)
                s_asDBID = CStr(asset.as_db_id)
                s_asTypeCode = CStr(asset.as_type_code)
                s_belmemexAsTypeID = CStr(asset.belmemex_as_type_id)
                CurrentSelectionCount = 1
            End If
        End Sub
    End Class
End Namespace
