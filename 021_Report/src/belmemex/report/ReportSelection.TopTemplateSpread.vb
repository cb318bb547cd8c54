' Fills the upper template spread (fps2TemplateSelection) on the report selection form with rows
' keyed by asset type, each showing the template that currently applies to that type. On a first
' load, with _initialLoad set, it rereads the template definitions from TemplateDef.xml and picks
' one template row for the single selected asset or for each type in a multi-selection. It prefers
' default or selected batch templates and falls back to looser filters, then sorts the rows by
' asset type and keeps them in _dsTopSpread. Later calls reuse _dsTopSpread instead: they swap in
' the template row passed as temp_row for its asset type and redraw the spread. The lower spread,
' fpsTemplateSelection, is read to carry its active template into the matching upper row, and the
' radio buttons decide which panel is shown. Any exception disables and hides the upper spread.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports GrapeCity.ActiveReports
Imports belmemex.util
Imports System.Resources
Imports System.Data.SqlTypes

Namespace belmemex.report
Partial Public Class ReportSelection
    Inherits System.Windows.Forms.Form

#Region "Private fps2Template_Selection Methods"

    ''' <summary>
    ''' Rebuilds the upper spread from the selection state. temp_row is the template row just chosen
    ''' for one asset type. Only the non-initial path reads it to replace that type's row in
    ''' _dsTopSpread. The initial path reads _ui.activeselection, the XML file and the lower spread
    ''' instead.
    ''' </summary>
    Public Sub loadfps2TemplateSelection(ByVal Optional temp_row As DataRow = Nothing)
        ' /////////////////////////////////////////////////////////////////////////
        '  LOAD ALL SELECTED AND TYPES OF ASSETS ONLY
        ' /////////////////////////////////////////////////////////////////////////
        ' -------------------- DATA ---------------------
        Dim j As Integer = 0                               ' counter

        ' Every failure inside, including lookups on missing columns or tables, falls through to
        ' the handler at the end, which hides the upper spread rather than rethrowing.
        Try
            ' One slot per selected item. The array is passed to getassettypeselection, and the
            ' loop over it later treats a zero entry as "nothing to add" and skips it.
            Dim iType(_ui.activeselection.uimultiselectiondataset.Tables("item").Rows.Count - 1) As Integer        ' array of selected asset types

            ' The initial path rebuilds everything from disk and stores the result in
            ' _dsTopSpread. The other branch only works from that stored copy, so it needs an
            ' initial load to have run first.
            If _initialLoad Then
                Dim bcheck As Boolean = True
                Dim boolBuildList As Boolean = True
                Dim tempDataRow As DataRow = Nothing

                ' Caches both sheets. The lower sheet, _ssTemplateSelection, is read further down
                ' to copy its active template into the matching upper row.
                _ssTemplateSelection2 = fps2TemplateSelection.ActiveSheet
                _ssTemplateSelection = fpsTemplateSelection.ActiveSheet

                ' CAPTURE CURRENTLY SELECTED TEMPLATE IN THE TOP SPREAD
                If Not fps2TemplateSelection.ActiveSheet.ActiveRow Is Nothing Then
                    If Not fps2TemplateSelection.ActiveSheet.ActiveRow.Tag Is Nothing Then
                        tempDataRow = fps2TemplateSelection.ActiveSheet.ActiveRow.Tag
                    End If
                End If

                ' CLEAR SPREAD
                If _ssTemplateSelection2.Rows.Count > 0 Then _ssTemplateSelection2.Rows.Remove(0, _ssTemplateSelection2.Rows.Count)

                ' INITIALIZE A BRAND NEW DATASET FROM THE TEMPLATEDEF.XML
                _dsTemplateDef = New DataSet
                ' The file is reread on every initial load from the Templates folder beside
                ' assemblyLocation, so changes on disk show up the next time the spread is
                ' rebuilt.
                _dsTemplateDef.ReadXml(Path.Combine(Path.Combine(assemblyLocation, "Templates"), "TemplateDef.xml"))

                ' INITIALIZE A DUPLICATE DATASET FOR _dsTemplateDef
                Dim _dsMaster = _dsTemplateDef.Copy()
                ' -1 stays when nothing narrows the selection to one type. The same value marks
                ' multi-asset templates in the asset_type column.
                _selectedAssetTypeCode = -1

                Dim dsActiveSelection As DataSet
                ' In single-select mode, the one asset's type code drives both the filter and
                ' _fps2SingleSelectAssetType.
                If _ui.activeselection.isSingleSelectMode Then
                    _selectedAssetTypeCode = _ui.activeselection.asset.as_type_code
                    _fps2SingleSelectAssetType = _ui.activeselection.asset.as_type_code
                ElseIf _ui.activeselection.isMultiSelectMode Then
                    dsActiveSelection = _ui.activeselection.uimultiselectiondataset
                    getassettypeselection(iType)
                    ' Collects the items whose belmemex_as_type_id equals the first item's. A
                    ' single type code is taken only when all items match. For example, 3 items of
                    ' one type give that type's code, but 2 of one type and 1 of another leave -1.
                    _multiSelectedRows = dsActiveSelection.Tables("item").Select("belmemex_as_type_id='" & dsActiveSelection.Tables("item").Rows(0).Item("belmemex_as_type_id") & "'")
                    If _multiSelectedRows.Length = dsActiveSelection.Tables("item").Rows.Count Then
                        _selectedAssetTypeCode = _multiSelectedRows(0)("as_type_code")
                    Else
                    End If
                End If

                ' setRadioButtomDefault sets the radio buttons before they are read here. Both
                ' branches hide the two checkboxes, and only the non-reports branch also unchecks
                ' CheckBoxShowSelectedAsset.
                setRadioButtomDefault()
                If Me.RadioButtonReportsList.Checked Then
                    Me.CheckBoxRefreshData.Visible = False
                    Me.CheckBoxShowSelectedAsset.Visible = False
                Else
                    Me.CheckBoxRefreshData.Visible = False
                    Me.CheckBoxShowSelectedAsset.Visible = False
                    Me.CheckBoxShowSelectedAsset.Checked = False
                End If
                ' Create New and Default both leave early, after the spread was already cleared
                ' and _dsTemplateDef reloaded. ClearSelection and CommandButtons_ChangeStatus at
                ' the end of this branch are not reached on those paths.
                If Me.RadioButtonCreateNew.Checked = True Then
                    Me.PanelTemplateSpread.Visible = False
                    Me.PanelTemplates.Visible = True
                    Exit Sub
                ElseIf Me.RadioButtonDefault.Checked = True Then
                    Me.PanelTemplateSpread.Visible = False
                    Me.PanelTemplates.Visible = False
                    Exit Sub
                Else
                    Me.PanelTemplateSpread.Visible = True
                    Me.PanelTemplates.Visible = False
                End If

                ' The grid is filled only when General.isValidDatatable accepts the
                ' UserDefinedTemplates table. Otherwise the spread stays empty and only the
                ' closing steps run.
                If General.isValidDatatable(_dsTemplateDef, "UserDefinedTemplates") Then
                    Dim tempCtr As Integer = 0
                    Dim temprows As DataRow() = Nothing
                    Dim tempReports As Boolean = Me.RadioButtonReportsList.Checked
                    Dim tempBatch As Boolean = Me.RadioButtonTemplatesList.Checked

                    Dim userSingleTemplate As Boolean = True
                    Dim multiStatement As Boolean = True
                    Dim isSingleAsset As Boolean = False


                    Dim tableRefSelection As String
                    Dim filterStatement As String = ""
                    Dim filterStatement_and As String = ""
                    ' The base filter depends on the list mode. The templates list starts from
                    ' default='1' and the reports list from isBatch='1'. Both end with " AND "
                    ' ready for a type clause.
                    If tempBatch = True Then
                        tableRefSelection = "UserDefinedTemplates"
                        filterStatement += "default='1'"
                        filterStatement_and = " AND "
                    Else
                        tableRefSelection = "UserDefinedTemplates"
                        If userSingleTemplate Then
                            filterStatement += "isBatch='1'"
                        Else
                            filterStatement += "isBatch='1'"
                        End If
                        filterStatement_and = " AND "
                    End If


                    'CONSTRUCT GRID LAYOUT
                    If _ui.activeselection.isSingleSelectMode Then
                        CheckBoxShowSelectedAssetType.Enabled = False               ' Disable this checkbox for single select mode
                        CheckBoxShowSelectedAsset.Enabled = False                ' This checkbox controls whether this is going to single asset or multiAsset
                        ' The copied table is emptied so that it holds only the single row chosen
                        ' below for the selected asset's type.
                        _dsMaster.Tables(tableRefSelection).Rows.Clear()
                        Dim rowsAvailSingle As DataRow()
                        Dim strProc As String = ""
                        Dim strAssetSelect As String = ""

                        ' strProc is the fallback filter: the base filter plus the type. For type
                        ' 7 in the reports list it becomes "isBatch='1' AND asset_type='7'".
                        strProc += filterStatement
                        strProc += " AND asset_type='" & _selectedAssetTypeCode & "'"
                        ' strAssetSelect is tried first. On an initial load for type 7 it reads
                        ' "isBatch='1' AND default='1' AND asset_type='7'". bcheck is set to False
                        ' when only the fallback found rows.
                        strAssetSelect += "isBatch='1'"
                        If _initialLoad Then
                            strAssetSelect += " AND default='1'"
                        Else
                            strAssetSelect += " AND selected='1'"

                        End If
                        strAssetSelect += " AND asset_type='" & _selectedAssetTypeCode & "'"


                        rowsAvailSingle = _dsTemplateDef.Tables(tableRefSelection).Select(strAssetSelect, "asset_type ASC")
                        If rowsAvailSingle.Length = 0 Then
                            rowsAvailSingle = _dsTemplateDef.Tables(tableRefSelection).Select(strProc, "asset_type ASC")
                            bcheck = False
                        End If


                        ' Only the first matching row is copied, column by column, into a new row
                        ' owned by _dsMaster. So at most one template row exists for the asset,
                        ' even if several match.
                        If rowsAvailSingle.Length > 0 Then
                            'MAKE SURE NO DUPLICATE ENTRIES COME IN.
                            Dim newRowSingle = _dsMaster.Tables(tableRefSelection).NewRow()
                            newRowSingle("selected") = rowsAvailSingle(0)("selected")
                            newRowSingle("asset_type") = rowsAvailSingle(0)("asset_type")
                            newRowSingle("name") = rowsAvailSingle(0)("name")
                            newRowSingle("filename") = rowsAvailSingle(0)("filename")
                            newRowSingle("default") = rowsAvailSingle(0)("default")
                            newRowSingle("isBatch") = rowsAvailSingle(0)("isBatch")
                            newRowSingle("isSingleAsset") = rowsAvailSingle(0)("isSingleAsset")
                            newRowSingle("Description") = rowsAvailSingle(0)("Description")
                            newRowSingle("CreatedBy") = rowsAvailSingle(0)("CreatedBy")
                            newRowSingle("CreatedDate") = rowsAvailSingle(0)("CreatedDate")
                            newRowSingle("ModifiedDate") = rowsAvailSingle(0)("ModifiedDate")
                            newRowSingle("TAG") = rowsAvailSingle(0)("TAG")
                            _dsMaster.Tables(tableRefSelection).Rows.Add(newRowSingle)
                        End If
                    Else
                        ' A placeholder row for the first entry of iType, labeled "No Items
                        ' Found". In multi-select mode the table is cleared again just below, so
                        ' there the placeholder is discarded before display.
                        Dim newRow = _dsMaster.Tables(tableRefSelection).NewRow()
                        newRow("asset_type") = iType(j)
                        newRow("name") = "No Items Found"
                        newRow("filename") = ""
                        newRow("default") = ""
                        newRow("isBatch") = ""
                        newRow("isSingleAsset") = ""
                        newRow("Description") = ""
                        newRow("CreatedBy") = ""
                        newRow("CreatedDate") = ""
                        newRow("ModifiedDate") = ""
                        newRow("TAG") = ""
                        _dsMaster.Tables(tableRefSelection).Rows.Add(newRow)
                    End If

                    ' Appends a clause allowing either multi-asset templates (-1) or the active
                    ' asset's type to the base filter. The result is the base of each per-type
                    ' fallback filter in the loop below.
                    filterStatement &= filterStatement_and & "(asset_type='-1' OR asset_type='" & _ui.activeselection.asset.as_type_code & "')"

                    If _ui.activeselection.isMultiSelectMode Then

                        ' Multi-select mode rebuilds the table from scratch: first one multi-asset
                        ' (-1) row, then one row per selected type.
                        _dsMaster.Tables(tableRefSelection).Rows.Clear()

                        Dim rowsAvailUniversal As DataRow()
                        Dim nameFilterUniversal As String = ""
                        Dim strAssetSelectUniversal As String = ""
                        Dim universalRowCounter As Integer = 0
                        Dim tempMultiRows As DataRow() = Nothing

                        ' The multi-asset row prefers a -1 template with default='1' and otherwise
                        ' takes one with default='0'. The empty Catch means a failure here leaves
                        ' the table without a -1 row and lets the per-type loop continue.
                        Try
                            If _initialLoad Then
                                tempMultiRows = _dsTemplateDef.Tables(tableRefSelection).Select("asset_type='-1' AND default='1'", "asset_type ASC")
                            End If
                            If tempMultiRows.Length = 0 Then
                                tempMultiRows = _dsTemplateDef.Tables(tableRefSelection).Select("asset_type='-1' AND default='0'", "asset_type ASC")
                            End If

                            If tempMultiRows.Length > 0 Then
                                'MAKE SURE NO DUPLICATE ENTRIES COME IN.
                                Dim newUniversalRow = _dsMaster.Tables(tableRefSelection).NewRow()
                                newUniversalRow("selected") = tempMultiRows(0)("selected")
                                newUniversalRow("asset_type") = tempMultiRows(0)("asset_type")
                                newUniversalRow("name") = tempMultiRows(0)("name")
                                newUniversalRow("filename") = tempMultiRows(0)("filename")
                                newUniversalRow("default") = tempMultiRows(0)("default")
                                newUniversalRow("isBatch") = tempMultiRows(0)("isBatch")
                                newUniversalRow("isSingleAsset") = tempMultiRows(0)("isSingleAsset")
                                newUniversalRow("Description") = tempMultiRows(0)("Description")
                                newUniversalRow("CreatedBy") = tempMultiRows(0)("CreatedBy")
                                newUniversalRow("CreatedDate") = tempMultiRows(0)("CreatedDate")
                                newUniversalRow("ModifiedDate") = tempMultiRows(0)("ModifiedDate")
                                newUniversalRow("TAG") = tempMultiRows(0)("TAG")
                                _dsMaster.Tables(tableRefSelection).Rows.Add(newUniversalRow)
                            End If
                        Catch
                        End Try
                        ' For each nonzero type, the stricter filter (batch plus default, or plus
                        ' selected) is tried first, then the looser fallback. The first match, or
                        ' a "No Items Found" placeholder, is added.
                        For j = 0 To iType.Length - 1
                            If iType(j) <> 0 Then
                                nameFilterUniversal += filterStatement
                                nameFilterUniversal += " AND asset_type='" & iType(j) & "'"
                                strAssetSelectUniversal += "isBatch='1'"

                                If _initialLoad Then
                                    strAssetSelectUniversal += " AND default='1'"
                                Else
                                    ' Outside an initial load, only the type matching temp_row
                                    ' looks for the row marked selected. The other types keep
                                    ' their default template.
                                    If iType(j) = temp_row("asset_type") Then
                                        strAssetSelectUniversal += " AND selected='1'"
                                    Else
                                        strAssetSelectUniversal += " AND default='1'"
                                    End If
                                End If

                                strAssetSelectUniversal += " AND asset_type='" & iType(j) & "'"


                                rowsAvailUniversal = _dsTemplateDef.Tables(tableRefSelection).Select(strAssetSelectUniversal, "asset_type ASC")
                                If rowsAvailUniversal.Length = 0 Then
                                    rowsAvailUniversal = _dsTemplateDef.Tables(tableRefSelection).Select(nameFilterUniversal, "asset_type ASC")
                                    bcheck = False
                                End If


                                If rowsAvailUniversal.Length > 0 Then
                                    ' Zeroing the slot marks this type as handled in iType.
                                    ' universalRowCounter stays 0, so the first matching row is
                                    ' the one copied.
                                    iType(j) = 0
                                    'MAKE SURE NO DUPLICATE ENTRIES COME IN.

                                    Dim newRowUniversal = _dsMaster.Tables(tableRefSelection).NewRow()
                                    newRowUniversal("selected") = rowsAvailUniversal(universalRowCounter)("selected")
                                    newRowUniversal("asset_type") = rowsAvailUniversal(universalRowCounter)("asset_type")
                                    newRowUniversal("name") = rowsAvailUniversal(universalRowCounter)("name")
                                    newRowUniversal("filename") = rowsAvailUniversal(universalRowCounter)("filename")
                                    newRowUniversal("default") = rowsAvailUniversal(universalRowCounter)("default")
                                    newRowUniversal("isBatch") = rowsAvailUniversal(universalRowCounter)("isBatch")
                                    newRowUniversal("isSingleAsset") = rowsAvailUniversal(universalRowCounter)("isSingleAsset")
                                    newRowUniversal("Description") = rowsAvailUniversal(universalRowCounter)("Description")
                                    newRowUniversal("CreatedBy") = rowsAvailUniversal(universalRowCounter)("CreatedBy")
                                    newRowUniversal("CreatedDate") = rowsAvailUniversal(universalRowCounter)("CreatedDate")
                                    newRowUniversal("ModifiedDate") = rowsAvailUniversal(universalRowCounter)("ModifiedDate")
                                    newRowUniversal("TAG") = rowsAvailUniversal(universalRowCounter)("TAG")
                                    _dsMaster.Tables(tableRefSelection).Rows.Add(newRowUniversal)
                                Else
                                    Dim newRowUniversal = _dsMaster.Tables(tableRefSelection).NewRow()
                                    newRowUniversal("asset_type") = iType(j)
                                    newRowUniversal("name") = "No Items Found"
                                    newRowUniversal("filename") = ""
                                    newRowUniversal("default") = ""
                                    newRowUniversal("isBatch") = ""
                                    newRowUniversal("isSingleAsset") = ""
                                    newRowUniversal("Description") = ""
                                    newRowUniversal("CreatedBy") = ""
                                    newRowUniversal("CreatedDate") = ""
                                    newRowUniversal("ModifiedDate") = ""
                                    newRowUniversal("TAG") = ""
                                    _dsMaster.Tables(tableRefSelection).Rows.Add(newRowUniversal)
                                End If

                                ' Both filters are built with +=, so they must be reset here.
                                ' Otherwise the next type's clauses would be appended to this
                                ' type's and the Select would combine both types.
                                nameFilterUniversal = ""
                                strAssetSelectUniversal = ""
                                bcheck = True
                            End If
                        Next

                    End If


                    ' Sorting by asset_type ascending puts the -1 multi-asset row first. For
                    ' example, rows for types 7, -1 and 3 come out as -1, 3, 7, which is also the
                    ' order the spread rows get.
                    temprows = _dsMaster.Tables(tableRefSelection).Select("", "asset_type ASC")


                    ' The sorted selection is kept in _dsTopSpread. Later non-initial calls edit
                    ' and redraw from this copy instead of rereading the XML.
                    _dsTopSpread = _dsMaster.Copy

                    Dim temp As DataTable = _dsTemplateDef.Tables(tableRefSelection).Clone


                    ' When enabled, rows with an empty TAG are always kept. A row with a TAG is
                    ' kept only when the second and third "|"-separated fields equal the active
                    ' asset's UUID and org site.
                    If isSingleAsset Then
                        Dim singleAssetUUID As String = _ui.activeselection.asset.asset_UUID
                        Dim singleAssetORG As String = _ui.activeselection.asset.asset_org_site
                        For Each r As DataRow In temprows
                            If r("Tag") <> "" Then
                                If singleAssetUUID = r("tag").ToString.Split("|")(1) And singleAssetORG = r("tag").ToString.Split("|")(2) Then
                                    'add row
                                    temp.ImportRow(r)
                                Else
                                    ' do not add;
                                End If
                            Else
                                temp.ImportRow(r)
                            End If
                        Next
                        temprows = temp.Select("")
                    End If
                    ' Column layout: 0 holds the hidden asset UUID, 1 the asset name (shown only
                    ' in multi-select), 2 is hidden, 3 holds the asset type description and 4 the
                    ' current template, 400 wide.
                    _ssTemplateSelection2.Columns(0).Visible = False
                    _ssTemplateSelection2.Columns(0).Label = MultiLang.Translate("Asset UUID")
                    _ssTemplateSelection2.Columns(1).Visible = False
                    If _ui.activeselection.isMultiSelectMode Then
                        _ssTemplateSelection2.Columns(1).Visible = True
                        _ssTemplateSelection2.Columns(1).Label = MultiLang.Translate("Asset Name")
                    End If

                    _ssTemplateSelection2.Columns(2).Visible = False
                    _ssTemplateSelection2.Columns(4).Label = MultiLang.Translate("Currently Selected Template")
                    _ssTemplateSelection2.Columns(4).Width = 400
                    If temprows.Length > 0 Then
                        ' Inserts one spread row per template row at index 0, so spread row i
                        ' matches temprows(i) through tempCtr.
                        _ssTemplateSelection2.Rows.Add(tempCtr, temprows.Length)
                        Dim assetRowCtr As Integer = 0
                        Dim assetRows As DataRow()

                        ' ----------------UPDATE SPREAD TO SHOW ASSET NAMES, FILENAMES, AND ETC
                        If _ui.activeselection.isMultiSelectMode Then
                            _ssTemplateSelection2.Columns(1).Visible = True
                            _ssTemplateSelection2.Columns(1).Label = MultiLang.Translate("Asset Name")
                            ' Asset rows are paired with template rows by position through
                            ' assetRowCtr. Multi-select uses the selection's items sorted by name,
                            ' and single-select uses the assets list sorted by user_tag_ident.
                            assetRows = _ui.activeselection.UIMultiSelectionDataSet.Tables(0).select("", "name asc")
                        Else
                            assetRows = _ui.activeselection.assetsList.Tables(0).select("", "user_tag_ident asc")     ' grab all asset rows and sort ascending on as_user_tag_ident
                        End If
                        For Each tempRow As DataRow In temprows
                            'SET SSDATAROWS IN THE SPREAD
                            With _ssTemplateSelection2
                                ' STORE DATAROW INTO TAG
                                .Rows(tempCtr).Tag = tempRow

                                ' The active row is restored when the previously captured template
                                ' has the same value at ItemArray position 12 as this row. With no
                                ' captured row, no match is attempted.
                                If Not tempDataRow Is Nothing Then
                                    ' CHECK IF CURRENT ROW MATCHES
                                    If tempDataRow.ItemArray(12) = tempRow.ItemArray(12) Then
                                        _ssTemplateSelection2.ActiveRowIndex = tempCtr
                                    End If
                                End If

                                ' DISPLAY DESCRIPTOR
                                If tempRow("asset_type") = -1 Then
                                    ' SPECIAL CASE FOR MULTI ASSETS
                                    .Cells(tempCtr, 3).Text = "MultiAsset"
                                Else
                                    'CHECK DATASET AND SELECT DESCRIPTOR
                                    Dim asset_type_desc As String
                                    ' The type description comes from _dsAssetTypeList by
                                    ' as_type_code. A missing list or no match shows the
                                    ' translated "Unknown".
                                    If Not _dsAssetTypeList Is Nothing Then
                                        Dim returnRow As DataRow()
                                        returnRow = _dsAssetTypeList.Tables("asset_type_list").Select("as_type_code = '" & tempRow("asset_type") & "'")
                                        If returnRow.Length > 0 Then
                                            asset_type_desc = returnRow(0)("name").ToString
                                        Else
                                            asset_type_desc = MultiLang.Translate("Unknown")
                                        End If
                                    Else
                                        asset_type_desc = MultiLang.Translate("Unknown")
                                    End If
                                    ' DESCRIPTION GOES HERE
                                    .Cells(tempCtr, 3).Text = asset_type_desc
                                End If

                                'USER TAG IDENT
                                .Cells(tempCtr, 0).Text = assetRows(assetRowCtr)("asset_uuid").ToString


                                'NAME
                                .Cells(tempCtr, 1).Text = assetRows(assetRowCtr)(If(_ui.activeselection.isMultiSelectMode, "name", "user_tag_ident")).ToString

                                ' On an initial load, a default row whose ItemArray(1) equals the
                                ' lower spread's active template takes that template's
                                ' ItemArray(2) as its text. It also becomes the active row and has
                                ' its tag replaced with the lower spread's DataRow, so the lower
                                ' choice carries over.
                                If _initialLoad Then
                                    If tempRow("default") = "1" Then
                                        If Not _ssTemplateSelection.ActiveRow Is Nothing Then
                                            If Not _ssTemplateSelection.ActiveRow.Tag Is Nothing Then
                                                If _ssTemplateSelection.ActiveRow.Tag.itemarray(1) = tempRow.ItemArray(1) Then
                                                    .Cells(tempCtr, 4).Text = _ssTemplateSelection.ActiveRow.Tag.itemarray(2)
                                                    _ssTemplateSelection2.ActiveRowIndex = tempCtr
                                                    _ssTemplateSelection2.Rows(tempCtr).Tag = _ssTemplateSelection.ActiveRow.Tag
                                                Else
                                                    .Cells(tempCtr, 4).Text = tempRow("name")
                                                End If
                                            Else
                                                .Cells(tempCtr, 4).Text = tempRow("name")

                                            End If
                                        Else
                                            .Cells(tempCtr, 4).Text = tempRow("name")
                                        End If
                                    Else
                                        ' Non-default rows apply the same match against the lower
                                        ' spread's active template but leave the active row where
                                        ' it was. Unmatched rows show their own name.
                                        If temprows.Length > 0 Then

                                            If Not _ssTemplateSelection.ActiveRow Is Nothing Then
                                                If Not _ssTemplateSelection.ActiveRow.Tag Is Nothing Then
                                                    If _ssTemplateSelection.ActiveRow.Tag.itemarray(1) = tempRow.ItemArray(1) Then
                                                        .Cells(tempCtr, 4).Text = _ssTemplateSelection.ActiveRow.Tag.itemarray(2)
                                                        _ssTemplateSelection2.Rows(tempCtr).Tag = _ssTemplateSelection.ActiveRow.Tag
                                                    Else
                                                        .Cells(tempCtr, 4).Text = tempRow("name")
                                                    End If
                                                Else
                                                    .Cells(tempCtr, 4).Text = tempRow("name")
                                                End If

                                            Else
                                                .Cells(tempCtr, 4).Text = tempRow("name")
                                            End If
                                        Else
                                            Dim emptyMessage As String = MultiLang.Translate("No Template Selected.")
                                            .Cells(tempCtr, 4).Text = emptyMessage
                                        End If
                                    End If
                                Else
                                    ' Outside an initial load, a single row shows its name only if
                                    ' it is marked selected. With several rows, the row selected
                                    ' for temp_row's type or any default row shows its name, and
                                    ' the rest show "No Template Selected.".
                                    If temprows.Length = 1 Then
                                        If tempRow("selected") = "1" Then
                                            .Cells(tempCtr, 4).Text = tempRow("name")
                                        Else
                                            Dim emptyMessage As String = MultiLang.Translate("No Template Selected.")
                                            .Cells(tempCtr, 4).Text = emptyMessage
                                        End If
                                    ElseIf temprows.Length > 1 Then
                                        If tempRow("selected") = "1" And temp_row("asset_type") = tempRow("asset_type") Then
                                            .Cells(tempCtr, 4).Text = tempRow("name")
                                        ElseIf tempRow("default") = "1" Then
                                            .Cells(tempCtr, 4).Text = tempRow("name")
                                        Else
                                            Dim emptyMessage As String = MultiLang.Translate("No Template Selected.")
                                            .Cells(tempCtr, 4).Text = emptyMessage
                                        End If

                                    End If
                                End If


                            End With
                            'END SPREAD SETUP
                            tempCtr = tempCtr + 1
                            assetRowCtr = assetRowCtr + 1
                        Next
                        'CHECK IF IT DOESNT MATCH.
                        If _ssTemplateSelection2.ActiveRow Is Nothing Then _ssTemplateSelection2.ActiveRowIndex = 0
                        _ssTemplateSelection2.ActiveRow.BackColor = Color.LightSteelBlue

                    Else
                        ' An empty result is shown as one placeholder row with no tag, the active
                        ' asset's type name and "No Items Found". boolBuildList False is later
                        ' passed to CommandButtons_ChangeStatus.
                        If _ui.activeselection.isSingleSelectMode Then
                            _ssTemplateSelection2.ActiveRowIndex = tempCtr
                        End If
                        _ssTemplateSelection2.Rows.Add(tempCtr, 1)
                        _ssTemplateSelection2.Rows(tempCtr).Tag = Nothing
                        _ssTemplateSelection2.Cells(tempCtr, 3).Text = _ui.activeselection.asset.belmemex_as_type_name
                        _ssTemplateSelection2.Cells(tempCtr, 4).Text = MultiLang.Translate("No Items Found")
                        boolBuildList = False
                        _ssTemplateSelection2.ActiveRow.BackColor = Color.LightSteelBlue
                    End If

                End If
                ' Cell selection is cleared after the build, leaving only the active row's back
                ' color to mark the current template.
                _ssTemplateSelection2.ClearSelection()

                CommandButtons_ChangeStatus(boolBuildList)
            ElseIf Not _initialLoad And _dsTopSpread.Tables.Count > 0 Then
                ' Choosing Create New switches panels and sets _initialLoad back to True, so the
                ' next call rebuilds everything from TemplateDef.xml.
                If RadioButtonCreateNew.Checked Then
                    Me.PanelTemplateSpread.Visible = False
                    Me.PanelTemplates.Visible = True
                    _initialLoad = True
                    Exit Sub
                End If
                _ssTemplateSelection2 = fps2TemplateSelection.ActiveSheet

                ' CLEAR SPREAD
                If _ssTemplateSelection2.Rows.Count > 0 Then _ssTemplateSelection2.Rows.Remove(0, _ssTemplateSelection2.Rows.Count)

                Dim tempRows As DataRow() = Nothing

                ' INITIALIZE FROM EXISTING DATA
                If Not IsNothing(temp_row) Then
                    ' PERFORM EDIT STATUS CHANGE TO THE TEMPLATE USED.
                    tempRows = _dsTopSpread.Tables("UserDefinedTemplates").Select("asset_type='" & temp_row("asset_type") & "'", "asset_type ASC")
                    ' The stored row for temp_row's asset type is removed only when exactly one
                    ' exists. With two rows of that type, both stay and the new row is added
                    ' alongside them.
                    If tempRows.Length = 1 Then
                        ' DELETE THE ROW
                        tempRows(0).Delete()
                    End If
                    ' INSERT ROW BACK
                    Dim newRow = _dsTopSpread.Tables("UserDefinedTemplates").NewRow()
                    ' The replacement row is a copy of temp_row forced to selected='1', so the
                    ' display loop below shows its name for that type.
                    newRow("selected") = "1"
                    newRow("asset_type") = temp_row("asset_type")
                    newRow("name") = temp_row("name")
                    newRow("filename") = temp_row("filename")
                    newRow("default") = temp_row("default")
                    newRow("isBatch") = temp_row("isBatch")
                    newRow("isSingleAsset") = temp_row("isSingleAsset")
                    newRow("Description") = temp_row("Description")
                    newRow("CreatedBy") = temp_row("CreatedBy")
                    newRow("CreatedDate") = temp_row("CreatedDate")
                    newRow("ModifiedDate") = temp_row("ModifiedDate")
                    newRow("TAG") = temp_row("TAG")
                    _dsTopSpread.Tables("UserDefinedTemplates").Rows.Add(newRow)
                    ' AcceptChanges removes the deleted row for good and marks the new one as
                    ' unchanged. A later call then finds only the replacement when it selects this
                    ' asset type.
                    _dsTopSpread.AcceptChanges()

                    ' Re-sorting puts the replacement back in type order. For example, with rows
                    ' -1, 3, 7, replacing type 3 still yields -1, 3, 7 on screen.
                    tempRows = _dsTopSpread.Tables("UserDefinedTemplates").Select("", "asset_type ASC")
                    Dim tempCtr As Integer = 0


                    If tempRows.Length > 0 Then
                        _ssTemplateSelection2.Rows.Add(tempCtr, tempRows.Length)

                        For Each tempRow As DataRow In tempRows
                            'SET SSDATAROWS IN THE SPREAD
                            With _ssTemplateSelection2
                                ' STORE DATAROW INTO TAG
                                .Rows(tempCtr).Tag = tempRow

                                ' DISPLAY DESCRIPTOR
                                If tempRow("asset_type") = -1 Then
                                    ' SPECIAL CASE FOR MULTI ASSETS
                                    .Cells(tempCtr, 3).Text = MultiLang.Translate("MultiAsset")
                                Else
                                    ' CHECK DATASET AND SELECT DESCRIPTOR
                                    Dim asset_type_desc As String
                                    If Not _dsAssetTypeList Is Nothing Then
                                        Dim returnRow As DataRow()
                                        returnRow = _dsAssetTypeList.Tables("asset_type_list").Select("as_type_code = '" & tempRow("asset_type") & "'")
                                        If returnRow.Length > 0 Then
                                            asset_type_desc = returnRow(0)("name").ToString
                                        Else
                                            asset_type_desc = MultiLang.Translate("Unknown")
                                        End If
                                    Else
                                        asset_type_desc = MultiLang.Translate("Unknown")
                                    End If
                                    ' DESCRIPTION GOES HERE
                                    .Cells(tempCtr, 3).Text = asset_type_desc
                                End If

                                ' Display rule per row: a selected row shows its name, otherwise a
                                ' default row shows its name, otherwise "No Template Selected."
                                ' appears.
                                If tempRow("selected") = "1" Then
                                    ' DISPLAY THE TEMPLATE NAME
                                    .Cells(tempCtr, 4).Text = tempRow("name")
                                Else
                                    If tempRow("default") = "1" Then
                                        ' DISPLAY DEFAULT TEMPLATE NAME
                                        .Cells(tempCtr, 4).Text = tempRow("name")
                                    Else
                                        Dim emptyMessage As String = MultiLang.Translate("No Template Selected.")
                                        .Cells(tempCtr, 4).Text = emptyMessage
                                    End If
                                End If

                            End With
                            'END SPREAD SETUP
                            tempCtr = tempCtr + 1
                        Next
                    Else
                        ' With no rows left, one untagged placeholder row shows the active asset's
                        ' type name and "No Items Found".
                        _ssTemplateSelection2.Rows.Add(tempCtr, 1)
                        _ssTemplateSelection2.Rows(tempCtr).Tag = Nothing
                        _ssTemplateSelection2.Cells(0, 3).Text = _ui.activeselection.asset.belmemex_as_type_name
                        _ssTemplateSelection2.Cells(tempCtr, 4).Text = MultiLang.Translate("No Items Found")
                    End If
                Else
                    ' GENERATE A SET OF ROWS FROM _dsTempDS
                    ' AND DISPLAY IT INTO THE FPS2SPREAD CONTROL
                    _ssTemplateSelection2.Rows.Add(0, 1)
                    ' Without temp_row, _dsTopSpread is left unchanged and the spread shows only a
                    ' placeholder row with no tag.
                    _ssTemplateSelection2.Rows(0).Tag = Nothing
                    _ssTemplateSelection2.Cells(0, 3).Text = _ui.activeselection.asset.belmemex_as_type_name
                    _ssTemplateSelection2.Cells(0, 4).Text = MultiLang.Translate("No Items Found")
                End If
            End If
        Catch exp As Exception

            ' Any exception from the load disables and hides the upper spread without showing a
            ' message, so the user simply no longer sees it.
            fps2TemplateSelection.Enabled = False
            fps2TemplateSelection.Visible = False

        End Try

    End Sub


#End Region


End Class
End Namespace
