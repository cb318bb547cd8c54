' Fills the template grid on the report selection form from the template definitions XML, and
' collects the asset type codes of a multi-asset selection. The refresh rereads TemplateDef.xml
' from the Templates folder under assemblyLocation and works out which asset type to filter by,
' using either the active selection or the second grid's active row. It then copies the matching
' UserDefinedTemplates rows into a copy of the data set and writes them into the sheet. The
' checked radio button decides whether the grid is filled at all, and CommandButtons_ChangeStatus
' runs once the grid is filled. State is shared through _dsTemplateDef, _ssTemplateSelection and
' _selectedAssetTypeCode.
Imports FarPoint.Win.Spread

Imports FarPoint.Win.Spread.CellType
Imports belmemex.util
Imports belmemex.util.MultiLang
Imports DotNetMagic.Controls
Imports DotNetMagic.Common
Imports DotNetMagic.Docking
Imports System.IO

Namespace belmemex.report
Partial Public Class ReportSelection
    Inherits System.Windows.Forms.Form

#Region "Global Variables"
    '********************************************************************************
    '	Global variables
    '********************************************************************************

#End Region


#Region "Refresh Template Spread"

    ''' <summary>
    ''' Rebuilds the template grid from scratch. Setting default_change to True makes row 0 the
    ''' active row after the reload, even when a row was active before.
    ''' </summary>
    Sub loadfpsTemplateSelection(Optional ByVal selected_temp As String = "", Optional ByVal default_change As Boolean = False)

        Dim uimultiselectiondataset As DataSet
        Dim uimultiselectiondatarow As DataRow
        Dim objarow As FarPoint.Win.Spread.Row = Nothing
        Dim i As Integer

        Dim dsTemplateDef_dummy As DataSet

        Dim row_index As Integer = 0
        Dim Multiselectassettype As String = ""

        ' Holds the distinct asset type codes of the multi-selection, and row_index counts how
        ' many slots are filled. It is sized to the item row count, so there is room even when
        ' every item has a different type.
        Dim asset_type_temp() As Integer

        ' Passed to CommandButtons_ChangeStatus at the end; it turns False only when the grid
        ' shows the single "No Items Found" row.
        Dim ignor_selected_asset_type As Boolean = True

        Dim assetTypeMultiAsset As Boolean = False

        Try

            ' This runs before the mode checks, so the item table of the multi-selection data set
            ' must exist even in single-select mode; otherwise the exception ends the refresh at
            ' the outer Catch.
            ReDim asset_type_temp(_ui.activeselection.uimultiselectiondataset.Tables("item").Rows.Count - 1)

            _ssTemplateSelection = fpsTemplateSelection.ActiveSheet

            ' The active row is remembered before the sheet is cleared, so that the same template
            ' can be made active again after the reload by comparing position 3 of the tagged
            ' rows' ItemArray.
            If fpsTemplateSelection.ActiveSheet.ActiveRow IsNot Nothing Then
                objarow = fpsTemplateSelection.ActiveSheet.ActiveRow
            End If

            If _ssTemplateSelection.Rows.Count > 0 Then
                _ssTemplateSelection.Rows.Remove(0, _ssTemplateSelection.Rows.Count)
            End If

            _dsTemplateDef = New DataSet
            ' The file is reread on every refresh. The copy's target table is cleared and refilled
            ' with the filtered rows, while _dsTemplateDef stays unfiltered as the source for
            ' every Select call.
            _dsTemplateDef.ReadXml(System.IO.Path.Combine(System.IO.Path.Combine(assemblyLocation, "Templates"), "TemplateDef.xml"))
            dsTemplateDef_dummy = _dsTemplateDef.Copy
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '	Get the first asset_type
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            _selectedAssetTypeCode = -1

            ' On the first load the selected asset's own type code is used. Later loads take the
            ' "asset_type" entry from the Tag of the second grid's active row, and keep -1 when
            ' that Tag is Nothing.
            If _ui.activeselection.isSingleSelectMode Then
                'for the initial run, keep the default asset type.
                If _initialLoad Then
                    _selectedAssetTypeCode = _ui.activeselection.asset.as_type_code
                Else
                    If fps2TemplateSelection.ActiveSheet.ActiveRow.Tag IsNot Nothing Then
                        _selectedAssetTypeCode = fps2TemplateSelection.ActiveSheet.ActiveRow.Tag("asset_type")
                    End If

                End If
            ElseIf _ui.activeselection.isMultiSelectMode Then
                uimultiselectiondataset = _ui.activeselection.uimultiselectiondataset
                If General.isValidDatatable(uimultiselectiondataset, "Item") Then
                    If uimultiselectiondataset.Tables("item").Rows.Count > 0 Then
                        ' Collects each asset type once: each item's code is looked up in
                        ' asset_type_temp and appended only if absent. Example: items of types 5,
                        ' 7, 5 give asset_type_temp = {5, 7, 0} and row_index = 2.
                        For Each uimultiselectiondatarow In uimultiselectiondataset.Tables("item").Rows
                            Multiselectassettype = uimultiselectiondatarow("as_type_code")

                            For i = 0 To uimultiselectiondataset.Tables("item").Rows.Count - 1
                                If asset_type_temp(i) = Multiselectassettype Then
                                    assetTypeMultiAsset = True
                                    Exit For
                                End If
                            Next

                            If assetTypeMultiAsset Then
                                assetTypeMultiAsset = False
                            Else
                                asset_type_temp(row_index) = Multiselectassettype
                                row_index += 1
                            End If
                        Next
                        ' Even in multi-select mode, the type used to filter still comes from the
                        ' second grid's active row; it stays -1 when that grid has no active row.
                        If fps2TemplateSelection.ActiveSheet.ActiveRow IsNot Nothing Then
                            _selectedAssetTypeCode = fps2TemplateSelection.ActiveSheet.ActiveRow.Tag("asset_type")
                        End If
                    End If
                End If
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '	Initialize screen buttons
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Call setRadioButtomDefault()

            ' Both branches hide the two check boxes; only the branch taken when the reports list
            ' is not checked also unchecks CheckBoxShowSelectedAsset.
            If RadioButtonReportsList.Checked Then
                CheckBoxRefreshData.Visible = False
                CheckBoxShowSelectedAsset.Visible = False
            Else
                CheckBoxRefreshData.Visible = False
                CheckBoxShowSelectedAsset.Visible = False
                CheckBoxShowSelectedAsset.Checked = False
            End If

            ' Only the reports and batch lists go on to fill the grid. Create-new shows the templates
            ' panel, and the other modes hide both panels and return.
            If RadioButtonCreateNew.Checked Then
                PanelTemplateSpread.Visible = False
                PanelTemplates.Visible = True
                Exit Sub
            ElseIf RadioButtonDefault.Checked Then
                PanelTemplateSpread.Visible = False
                PanelTemplates.Visible = False
                Exit Sub
            ElseIf (RadioButtonReportsList.Checked = False) And Not RadioButtonBatchList.Checked Then
                PanelTemplateSpread.Visible = False
                PanelTemplates.Visible = False
                Exit Sub
            Else
                PanelTemplateSpread.Visible = True
                PanelTemplates.Visible = False
            End If

            ' Nothing is added to the grid when the XML has no usable UserDefinedTemplates table.
            If General.isValidDatatable(_dsTemplateDef, "UserDefinedTemplates") Then

                Dim a As Integer
                Dim dDataRows() As DataRow = Nothing

                a = 0

                Dim isReportList As Boolean = RadioButtonReportsList.Checked
                Dim isTemplateList As Boolean = RadioButtonTemplatesList.Checked
                Dim isFromMainScreen As Boolean = True
                Dim showaddtemplate As Boolean = True
                Dim createdata_tablename As String = ""
                Dim checkAssetType As Boolean = False
                Dim selectString As String = ""
                ' Builds the DataTable.Select filter. The templates list keeps rows with
                ' default='1', and every other case keeps rows with isBatch='1', compared against
                ' the quoted string '1'.
                If isTemplateList = True Then ' controlled by the radiobuttonTemplateList
                    createdata_tablename = "UserDefinedTemplates"
                    selectString = selectString + "default" + "='1'"
                Else
                    createdata_tablename = "UserDefinedTemplates" 'create new selection
                    If isFromMainScreen = True Then ' only selection on the main screen will select all selection
                        selectString = selectString + "isBatch" + "='1'"
                    Else
                        selectString = selectString + "isBatch" + "='1'"
                    End If
                End If


                If _ui.activeselection.isSingleSelectMode Then 'For single asset selection

                    CheckBoxShowSelectedAssetType.Enabled = False
                    CheckBoxShowSelectedAsset.Enabled = False
                    'to clear all the rows one by one
                    dsTemplateDef_dummy.Tables(createdata_tablename).Rows.Clear()

                    selectString = selectString + " AND asset_type" + "='" + _selectedAssetTypeCode + "'"

                    ' Rows come from the unfiltered _dsTemplateDef sorted by asset_type, and are
                    ' copied field by field into the cleared table of the copy, so only the listed
                    ' columns carry over.
                    dDataRows = _dsTemplateDef.Tables(createdata_tablename).Select(selectString, "asset_type ASC")

                    ' check to insert data row
                    For Each dataRow In dDataRows
                        Dim dummyaddingDataRow As DataRow
                        dummyaddingDataRow = dsTemplateDef_dummy.Tables(createdata_tablename).NewRow
                        dummyaddingDataRow("ID") = dataRow.Item("ID")
                        dummyaddingDataRow("asset_type") = dataRow.Item("asset_type")
                        dummyaddingDataRow("name") = dataRow.Item("name")
                        dummyaddingDataRow("filename") = dataRow.Item("filename")
                        dummyaddingDataRow("default") = dataRow.Item("default")
                        dummyaddingDataRow("isBatch") = dataRow.Item("isBatch")
                        dummyaddingDataRow("isSingleAsset") = dataRow.Item("isSingleAsset")
                        dummyaddingDataRow("Description") = dataRow.Item("Description")
                        dummyaddingDataRow("CreatedBy") = dataRow.Item("CreatedBy")
                        dummyaddingDataRow("CreatedDate") = dataRow.Item("CreatedDate")
                        dummyaddingDataRow("ModifiedDate") = dataRow.Item("ModifiedDate")
                        dummyaddingDataRow("TAG") = dataRow.Item("TAG")
                        dsTemplateDef_dummy.Tables(createdata_tablename).Rows.Add(dummyaddingDataRow)
                    Next
                Else  'for multi asset selection
                    showaddtemplate = False
                    checkAssetType = False
                    CheckBoxShowSelectedAssetType.Enabled = False
                    CheckBoxShowSelectedAsset.Enabled = False
                    'clear all the rows one by one
                    dsTemplateDef_dummy.Tables(createdata_tablename).Rows.Clear()
                    Dim dataRowArray As DataRow() 'array for selection row
                    Dim selectStringMultiAsset As String = ""

                    'to find selected =-1 row
                    Dim signalselectedRowIndex1 As DataRow() = Nothing
                    Try
                        ' In multi-asset mode, rows whose asset_type is -1 are added first without
                        ' the default/isBatch filter. Any exception while copying them is
                        ' swallowed, and the per-type pass below still runs.
                        signalselectedRowIndex1 = _dsTemplateDef.Tables(createdata_tablename).Select("asset_type" + "='" + "-1" + "'", "asset_type ASC")
                        If signalselectedRowIndex1.Length > 0 Then
                            For Each selectedRow In signalselectedRowIndex1
                                Dim dummSingleAssetTypeDataRow As DataRow
                                dummSingleAssetTypeDataRow = dsTemplateDef_dummy.Tables(createdata_tablename).NewRow
                                dummSingleAssetTypeDataRow("selected") = selectedRow.Item("selected")
                                dummSingleAssetTypeDataRow("asset_type") = selectedRow.Item("asset_type")
                                dummSingleAssetTypeDataRow("name") = selectedRow.Item("name")
                                dummSingleAssetTypeDataRow("filename") = selectedRow.Item("filename")
                                dummSingleAssetTypeDataRow("default") = selectedRow.Item("default")
                                dummSingleAssetTypeDataRow("isBatch") = selectedRow.Item("isBatch")
                                dummSingleAssetTypeDataRow("isSingleAsset") = selectedRow.Item("isSingleAsset")
                                dummSingleAssetTypeDataRow("Description") = selectedRow.Item("Description")
                                dummSingleAssetTypeDataRow("CreatedBy") = selectedRow.Item("CreatedBy")
                                dummSingleAssetTypeDataRow("CreatedDate") = selectedRow.Item("CreatedDate")
                                dummSingleAssetTypeDataRow("ModifiedDate") = selectedRow.Item("ModifiedDate")
                                dummSingleAssetTypeDataRow("TAG") = selectedRow.Item("TAG")
                                dsTemplateDef_dummy.Tables(createdata_tablename).Rows.Add(dummSingleAssetTypeDataRow)
                            Next
                        End If
                    Catch
                    End Try
                    ' Runs one Select per distinct type collected earlier, but keeps only the rows
                    ' whose type equals _selectedAssetTypeCode. Example: types {5, 7} with 7
                    ' selected: the pass for 5 adds nothing, and the pass for 7 adds the type-7
                    ' rows. The filter string is reset after each pass, so each query carries a
                    ' single asset_type clause.
                    For i = 0 To row_index - 1
                        selectStringMultiAsset = selectStringMultiAsset + selectString + " AND asset_type" + "='" & asset_type_temp(i) & "'"
                        dataRowArray = _dsTemplateDef.Tables(createdata_tablename).Select(selectStringMultiAsset, "asset_type ASC")
                        For Each dataRow In dataRowArray
                            If dataRow.Item("asset_type") = _selectedAssetTypeCode Then
                                Dim dummyaddingDataRow As DataRow
                                dummyaddingDataRow = dsTemplateDef_dummy.Tables(createdata_tablename).NewRow
                                dummyaddingDataRow("ID") = dataRow.Item("ID")
                                dummyaddingDataRow("asset_type") = dataRow.Item("asset_type")
                                dummyaddingDataRow("name") = dataRow.Item("name")
                                dummyaddingDataRow("filename") = dataRow.Item("filename")
                                dummyaddingDataRow("default") = dataRow.Item("default")
                                dummyaddingDataRow("isBatch") = dataRow.Item("isBatch")
                                dummyaddingDataRow("isSingleAsset") = dataRow.Item("isSingleAsset")
                                dummyaddingDataRow("Description") = dataRow.Item("Description")
                                dummyaddingDataRow("CreatedBy") = dataRow.Item("CreatedBy")
                                dummyaddingDataRow("CreatedDate") = dataRow.Item("CreatedDate")
                                dummyaddingDataRow("ModifiedDate") = dataRow.Item("ModifiedDate")
                                dummyaddingDataRow("TAG") = dataRow.Item("TAG")
                                dsTemplateDef_dummy.Tables(createdata_tablename).Rows.Add(dummyaddingDataRow)
                            End If

                        Next
                        selectStringMultiAsset = ""

                    Next i

                End If

                'sort the asset_type into assending order
                dDataRows = dsTemplateDef_dummy.Tables(createdata_tablename).Select("", "asset_type ASC")
                Dim dummy As System.Data.DataTable
                ' An empty table with the same schema, used only to collect the rows that survive
                ' the Tag filter below.
                dummy = _dsTemplateDef.Tables(createdata_tablename).Clone

                ' When enabled, this keeps rows with an empty Tag, plus rows whose pipe-separated
                ' Tag holds the selected asset's UUID at index 1 and its org site at index 2.
                ' Example: Tag "x|U1|S1" is kept for UUID U1 and site S1.
                If checkAssetType = True Then
                    Dim EX_Sitev, EX_Organizationv As String
                    EX_Sitev = _ui.activeselection.asset.asset_UUID
                    EX_Organizationv = _ui.activeselection.asset.asset_org_site
                    For Each r As DataRow In dDataRows
                        If r("Tag") <> "" Then
                            If r("tag").ToString.Split("|")(1) = EX_Sitev And r("tag").ToString.Split("|")(2) = EX_Organizationv Then
                                dummy.ImportRow(r)
                            End If
                        Else
                            dummy.ImportRow(r)
                        End If
                    Next

                    dDataRows = dummy.Select("")
                End If


                ' Only the last row, the one with the highest asset_type after sorting, is
                ' checked. If it is the default, it swaps places with the first row so it is shown
                ' on top. Example: sorted types -1, 3, 8 with the type-8 row as default are shown
                ' as 8, 3, -1.
                If dDataRows.Length > 0 Then
                    If dDataRows(dDataRows.Length - 1).Item("default") = "1" Then
                        Dim DataRow11 As DataRow = dDataRows(dDataRows.Length - 1)
                        dDataRows(dDataRows.Length - 1) = dDataRows(0)
                        dDataRows(0) = DataRow11
                    End If
                End If

                _ssTemplateSelection.Columns(0).Visible = True
                If dDataRows.Length > 0 Then
                    ' All sheet rows are added in one call starting at index 0, and a then walks
                    ' through them in step with dDataRows.
                    _ssTemplateSelection.Rows.Add(a, dDataRows.Length)
                    For Each dDataRow As DataRow In dDataRows
                        With _ssTemplateSelection


                            ' The source DataRow is kept in the row's Tag. The reselection below
                            ' compares these Tags, and the grid row's data can be read back from
                            ' it later.
                            .Rows(a).Tag = dDataRow
                            If objarow IsNot Nothing Then
                                If objarow.Tag IsNot Nothing Then

                                    ' Reactivates the previously active template when position 3
                                    ' of the two rows' ItemArray matches; if several rows match,
                                    ' the last one wins.
                                    If objarow.Tag.ItemArray(3) = dDataRow.ItemArray(3) Then
                                        _ssTemplateSelection.ActiveRowIndex = a
                                    End If

                                End If
                            End If

                            ' Column 0 shows a translated Yes or No for the default flag, column 1
                            ' the name, and column 2 the description, with DBNull shown as empty
                            ' text.
                            If dDataRow("default") = "1" Then
                                .Cells(a, 0).Text = Translate("Yes")
                            Else
                                .Cells(a, 0).Text = Translate("No")
                            End If

                            .Cells(a, 1).Text = dDataRow("name")
                            If dDataRow("Description") Is DBNull.Value Then
                                .Cells(a, 2).Text = ""
                            Else
                                .Cells(a, 2).Text = dDataRow("Description")
                            End If

                            ' An asset type of -1 is shown as "MultiAsset". Any other code is
                            ' looked up by as_type_code in the asset_type_list table of
                            ' _dsAssetTypeList, and falls back to a translated "Unknown" when that
                            ' data set is Nothing or the code is not found.
                            If dDataRow("asset_type") = -1 Then
                                .Cells(a, 3).Text = "MultiAsset"
                            Else
                                Dim assetType As String
                                'this code is used to find out the seleted column is multiasset  or not
                                If _dsAssetTypeList IsNot Nothing Then
                                    Dim _as_type_code_row As DataRow()
                                    _as_type_code_row = _dsAssetTypeList.Tables("asset_type_list").Select("as_type_code = '" & dDataRow("asset_type") & "'")
                                    If (_as_type_code_row.Length > 0) Then
                                        assetType = _as_type_code_row(0).Item("name").ToString
                                    Else
                                        assetType = Translate("Unknown")
                                    End If
                                Else
                                    assetType = Translate("Unknown")
                                End If

                                .Cells(a, 3).Text = assetType
                            End If

                            .Cells(a, 4).Text = dDataRow("createdby")
                        End With
                        a = a + 1
                    Next
                Else


                    ' An empty result still gets one placeholder row, with a Nothing Tag, so the
                    ' sheet has an active row to highlight. The False flag tells the command
                    ' buttons that there is nothing to act on.
                    _ssTemplateSelection.Rows.Add(a, 1)
                    _ssTemplateSelection.Rows(a).Tag = Nothing
                    _ssTemplateSelection.Cells(a, 1).Text = Translate("No Items Found")
                    ignor_selected_asset_type = False
                End If
            End If

            ' Row 0 becomes active when no row was active before the refresh or when the caller
            ' asks for it. Otherwise the row matched by the Tag comparison keeps the selection.
            If objarow Is Nothing Or default_change = True Then
                _ssTemplateSelection.ActiveRowIndex = 0
            End If

            ' The active row is highlighted after the reload, whichever way it was chosen above.
            _ssTemplateSelection.ActiveRow.BackColor = Color.LightSteelBlue

            Call CommandButtons_ChangeStatus(ignor_selected_asset_type)

            fpsTemplateSelection.Visible = True

        Catch ex As Exception
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Copies each item row's as_type_code, in row order and with duplicates kept, into the
    ''' caller's array, which must already have a slot for every item row. The same codes go into
    ''' _fps2MultiSelectAssetTypeList. Example: items of types 5, 7, 5 give 5, 7, 5 in both arrays.
    ''' </summary>
    Public Sub getassettypeselection(ByRef return_as_type_code_selection() As Integer)
        Dim uimultiselectiondataset As DataSet
        Dim i As Integer

        uimultiselectiondataset = _ui.activeselection.uimultiselectiondataset
        i = 0

        ' The bound is the item count, so the list gets one slot more than there are items, and
        ' that last slot is never written here. The resize runs before the validity check, so the
        ' item table must exist.
        ReDim _fps2MultiSelectAssetTypeList(uimultiselectiondataset.Tables("item").Rows.Count + 1 - 1)


        If General.isValidDatatable(uimultiselectiondataset, "Item") Then
            If uimultiselectiondataset.Tables("item").Rows.Count > 0 Then
                For i = 0 To uimultiselectiondataset.Tables("item").Rows.Count - 1
                    With uimultiselectiondataset.Tables("item").Rows(i)
                        return_as_type_code_selection(i) = .Item("as_type_code")
                        _fps2MultiSelectAssetTypeList(i) = .Item("as_type_code")
                    End With
                Next i
            End If
        End If
    End Sub

End Class
End Namespace
