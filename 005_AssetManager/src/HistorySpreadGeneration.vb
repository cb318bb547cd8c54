' Builds the history grid of a FarPoint Spread sheet for one asset. addDataToWorkBook lays out one
' column per test time and one row per measurement type, and keeps each column's raw GMT string in
' the Tag of its row-0 cell. AddDemodAlarmTags writes five row-header labels for each demod alarm
' register that has at least one peak at or below 60: a blank row, the register name, alarm level,
' peak level and peak frequency. addDemodDataToTheChart fills the matching cells, reading each
' column's test time back from the row-0 Tag. Both demod methods walk the registers in the same
' order with the same peak filter, so their blocks line up when both start from the same row.
Option Explicit On
Option Infer On


Imports System.Drawing
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports belmemex.util
Imports eac = belmemex.eac.Definitions
Imports rules = belmemex.processLayer.rules

''' <summary>
''' Stored in a sheet row's Tag so other code can tell the row's kind and whether it may be hidden;
''' the methods here set only AllowHide, rowType and, for scalar rows, belmemex_mloc_type_id.
''' </summary>
Public Class RowTag
    Public AllowHide As Boolean
    Public belmemex_mloc_id As String
    Public belmemex_mloc_type_id As String
    Public rowType As RowType
    Public testDateGMT As Date
End Class

Public Class HistorySpreadGeneration

    Private ReadOnly Property _pdo As Object
        Get
            Return refs.Pdo
        End Get
    End Property

    Private ReadOnly Property _ui As Object
        Get
            Return refs.UI
        End Get
    End Property

    ''' <summary>
    ''' Looks the component up by name on every access instead of caching it.
    ''' </summary>
    Private ReadOnly Property _aa As Object
        Get
            Return refs.GetComponentRef("Alert Alarm")
        End Get
    End Property

    Dim _util As New Util

    Dim refs As ReferenceObjects
    Dim _AAsettingsByAssetDS As DataSet
    Dim _lcAALocalAs As String
    Dim _assetOrgSiteLocalCopy As String
    Dim _firstNumTestsRunOnce As Boolean = True
    Dim _isBaselineCalculated As Boolean = True
    Dim _globalAASettingsDS As DataSet
    Dim _lcAATmpID As String
    Dim _belmemexASTypeID As String
    ''' <summary>
    ''' Needs an "asset" table whose first row holds non-null lc_aa_tmp_id and belmemex_as_type_id,
    ''' because CType to String throws on DBNull and Rows(0) throws on an empty table.
    ''' </summary>
    Public Sub New(references As ReferenceObjects, assetDS As DataSet)
        refs = references
        _lcAATmpID = CType(assetDS.Tables("asset").Rows(0).Item("lc_aa_tmp_id"), String)
        _belmemexASTypeID = CType(assetDS.Tables("asset").Rows(0).Item("belmemex_as_type_id"), String)
    End Sub

    ''' <summary>
    ''' Picks the cell colour for one peak: the alarm limit is tested before the alert limit, and a
    ''' limit counts only when it is non-null and above zero, with a strict greater-than. For
    ''' example, with max_amplitude 0.5 and lc_alert_max_amplitude 0.3, a peak of 0.6 gets
    ''' alarm_color, 0.5 or 0.4 gets alert_color, and 0.2 gets white. Colours are stored as "r,g,b"
    ''' strings and converted through a Win32 integer.
    ''' </summary>
    Private Function demodAlertAlarm(ByRef regDataRow As DataRow, ByRef peakDataRow As DataRow) As Color

        Dim intColor As Integer
        If Not regDataRow("max_amplitude") Is DBNull.Value Then
            If regDataRow("max_amplitude") > 0 Then
                If peakDataRow("peak_level") > regDataRow("max_amplitude") Then
                    intColor = _util.convertRGBStringToInteger(CType(regDataRow("alarm_color"), String))
                    Return ColorTranslator.FromWin32(intColor)
                End If
            End If
        End If
        If Not regDataRow("lc_alert_max_amplitude") Is DBNull.Value Then
            If regDataRow("lc_alert_max_amplitude") > 0 Then
                If peakDataRow("peak_level") > regDataRow("lc_alert_max_amplitude") Then
                    intColor = _util.convertRGBStringToInteger(CType(regDataRow("alert_color"), String))
                    Return ColorTranslator.FromWin32(intColor)
                End If
            End If
        End If
        intColor = _util.convertRGBStringToInteger("255,255,255")
        Return ColorTranslator.FromWin32(intColor)
    End Function
    ''' <summary>
    ''' Each qualifying register fills three rows per column: alarm level, peak level and peak
    ''' frequency. Starting from row R, the first increment skips a blank row and each block skips
    ''' one more row for the name, so the first block's alarm level lands on R+2 and each later
    ''' block sits five rows further down, matching the labels that AddDemodAlarmTags writes from
    ''' the same starting row.
    ''' </summary>
    Public Sub addDemodDataToTheChart(ByRef FpSpread1 As FpSpread, ByRef oScalarData As DataSet, iCurrentCol As Integer, iCurrentRow As Integer)

        iCurrentRow += 1
        Dim drReg As DataRow, iCol As Integer
        ' The column count comes from the test-event table, so row 0 must already hold a GMT Tag
        ' in each of those columns.
        Dim numCols As Integer = oScalarData.Tables("q_belmemex_test_event_by_asset").Rows.Count
        Dim query As String
        Dim drArrayPeak As DataRow()
        ' This first query only decides whether a register gets a block at all, using the same
        ' filter as AddDemodAlarmTags so that both methods skip the same registers.
        For Each drReg In oScalarData.Tables("q_belmemex_spa_alarm_reg").Rows

            query = "( alarm_db_site = '" & drReg("alarm_db_site") & "' ) AND" &
                    " ( alarm_db_id = " & drReg("alarm_db_id") & " ) AND" &
                    " ( meas_loc_site = '" & drReg("meas_loc_site") & "' ) AND" &
                    " ( meas_loc_UUID = '" & drReg("meas_loc_UUID").ToString() & "' ) AND" &
                    " ( ordering_seq = " & drReg("ordering_seq") & " ) AND" &
                    " peak_freq <=60"

            drArrayPeak = oScalarData.Tables("q_belmemex_spa_peak").Select(query)

            If drArrayPeak.Length > 0 Then
                iCurrentRow += 1
                For iCol = 0 To numCols - 1

                    ' If touching any of the three rows throws because they lie past the sheet's
                    ' end, the catch grows RowCount to cover all three and redoes only the first
                    ' row's alignment; the other two rows get their alignment again below.
                    Try
                        FpSpread1.Sheets(0).Cells(iCurrentRow, iCol).HorizontalAlignment = CellHorizontalAlignment.Center
                        FpSpread1.Sheets(0).Cells(iCurrentRow + 1, iCol).HorizontalAlignment = CellHorizontalAlignment.Center
                        FpSpread1.Sheets(0).Cells(iCurrentRow + 2, iCol).HorizontalAlignment = CellHorizontalAlignment.Center
                    Catch ex As Exception
                        FpSpread1.Sheets(0).RowCount = iCurrentRow + 3
                        FpSpread1.Sheets(0).Cells(iCurrentRow, iCol).HorizontalAlignment = CellHorizontalAlignment.Center
                    End Try
                    ' This is the raw gmt_event string that addDataToWorkBook stored, so it
                    ' matches the peak table's gmt_event text exactly.
                    Dim testDateGMT As String = CType(FpSpread1.Sheets(0).Cells(0, iCol).Tag, String)
                    Dim numcell As New NumberCellType
                    numcell.DecimalPlaces = 4
                    FpSpread1.Sheets(0).Cells(iCurrentRow, iCol).CellType = numcell
                    FpSpread1.Sheets(0).Cells(iCurrentRow, iCol).HorizontalAlignment = CellHorizontalAlignment.Center
                    ' The alarm level is the register's fixed max_amplitude, so every column of
                    ' this row shows the same value.
                    FpSpread1.Sheets(0).Cells(iCurrentRow, iCol).Text = Format(drReg("max_amplitude"), "0.0000")
                    ' Per column the peak is matched by test time and is not limited to peak_freq
                    ' <= 60, so a shown peak can lie above the frequency that qualified the
                    ' register.
                    query = "( alarm_db_site = '" & drReg("alarm_db_site") & "' ) AND" &
                            " ( alarm_db_id = " & drReg("alarm_db_id") & " ) AND" &
                            " ( meas_loc_site = '" & drReg("meas_loc_site") & "' ) AND" &
                            " ( meas_loc_UUID = '" & drReg("meas_loc_UUID").ToString() & "' ) AND" &
                            " ( ordering_seq = " & drReg("ordering_seq") & " ) AND" &
                            " ( gmt_event = '" & testDateGMT & "' )"

                    drArrayPeak = oScalarData.Tables("q_belmemex_spa_peak").Select(query)
                    ' With no peak for this test the cell is white and both peak rows keep no
                    ' text; when several peaks match, only the first one is used.
                    If drArrayPeak.Length < 1 Then
                        FpSpread1.Sheets(0).Cells(iCurrentRow + 1, iCol).BackColor = Color.White
                    Else
                        FpSpread1.Sheets(0).Cells(iCurrentRow + 1, iCol).BackColor = demodAlertAlarm(drReg, drArrayPeak(0))
                    End If

                    FpSpread1.Sheets(0).Cells(iCurrentRow + 1, iCol).CellType = numcell
                    FpSpread1.Sheets(0).Cells(iCurrentRow + 1, iCol).HorizontalAlignment = CellHorizontalAlignment.Center
                    If Not drArrayPeak.Length < 1 Then
                        FpSpread1.Sheets(0).Cells(iCurrentRow + 1, iCol).Text = Format(drArrayPeak(0)("peak_level"), "0.0000")
                        FpSpread1.Sheets(0).Cells(iCurrentRow + 2, iCol).Text = Format(drArrayPeak(0)("peak_freq"), "0.0000")
                    End If
                    FpSpread1.Sheets(0).Cells(iCurrentRow + 2, iCol).CellType = numcell
                    FpSpread1.Sheets(0).Cells(iCurrentRow + 2, iCol).HorizontalAlignment = CellHorizontalAlignment.Center
                Next
                ' Moves past the three data rows plus the next block's blank row; the increment at
                ' the top of the next pass then skips its name row.
                iCurrentRow = iCurrentRow + 4
            End If
        Next
    End Sub

    ''' <summary>
    ''' defrow is ByRef, so the caller gets back the first row after the last block. The sheet is
    ''' grown as needed, but existing labels at those rows are overwritten.
    ''' </summary>
    Private Sub AddDemodAlarmTags(ByRef FpSpread1 As FpSpread, ByRef defrow As Integer, ByRef oScalarData As DataSet)
        Dim drReg As DataRow, drArrayPeak As DataRow()
        Dim query As String = ""
        For Each drReg In oScalarData.Tables("q_belmemex_spa_alarm_reg").Rows

            query = "( alarm_db_site = '" & drReg("alarm_db_site") & "' ) AND" &
                    " ( alarm_db_id = " & drReg("alarm_db_id") & " ) AND" &
                    " ( meas_loc_site = '" & drReg("meas_loc_site") & "' ) AND" &
                    " ( meas_loc_UUID = '" & drReg("meas_loc_UUID").ToString() & "' ) AND" &
                    " ( ordering_seq = " & drReg("ordering_seq") & " ) AND" &
                    " peak_freq <=60"

            drArrayPeak = oScalarData.Tables("q_belmemex_spa_peak").Select(query)

            If drArrayPeak.Length > 0 Then
                ' Appends rows when the five-row block would run past the end, so the sheet
                ' always holds the whole block.
                If defrow + 5 > FpSpread1.Sheets(0).Rows.Count Then
                    Dim oldcnt As Integer = FpSpread1.Sheets(0).Rows.Count
                    FpSpread1.Sheets(0).Rows.Add(oldcnt, defrow + 5 - oldcnt)
                End If

                'blank row
                Dim row_node_info As New RowTag
                row_node_info.AllowHide = True
                row_node_info.rowType = RowType.demodblank
                ' The blank row still gets a header text and a tag, so it can be hidden along with
                ' the rest of the block.
                FpSpread1.Sheets(0).RowHeader.Cells(defrow, 0).Text = " "
                FpSpread1.Sheets(0).Rows(defrow).Tag = row_node_info
                defrow = defrow + 1


                'add demod alarm data name
                row_node_info = New RowTag
                row_node_info.AllowHide = True
                row_node_info.rowType = RowType.alarm_reg
                FpSpread1.Sheets(0).RowHeader.Cells(defrow, 0).Text = CType(drReg("name"), String)
                FpSpread1.Sheets(0).Rows(defrow).Tag = row_node_info
                defrow = defrow + 1

                'add demod alarm level
                row_node_info = New RowTag
                row_node_info.AllowHide = True
                row_node_info.rowType = RowType.alarm_reg
                FpSpread1.Sheets(0).RowHeader.Cells(defrow, 0).Text = MultiLang.Translate("Alarm Level")
                FpSpread1.Sheets(0).Rows(defrow).Tag = row_node_info
                defrow = defrow + 1
                'add demod peak level
                row_node_info = New RowTag
                row_node_info.AllowHide = True
                row_node_info.rowType = RowType.alarm_reg
                FpSpread1.Sheets(0).RowHeader.Cells(defrow, 0).Text = MultiLang.Translate("Peak Level")
                FpSpread1.Sheets(0).Rows(defrow).Tag = row_node_info
                defrow = defrow + 1
                'add demod peak freq
                row_node_info = New RowTag
                row_node_info.AllowHide = True
                row_node_info.rowType = RowType.alarm_reg
                FpSpread1.Sheets(0).RowHeader.Cells(defrow, 0).Text = MultiLang.Translate("Peak Freq")
                FpSpread1.Sheets(0).Rows(defrow).Tag = row_node_info
                defrow = defrow + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills a history sheet from the tests' numeric data (table q_belmemex_test_event_num_data: one
    ''' column a test by gmt_event, one row a measurement by belmemex_mloc_type_id with its RowTag);
    ''' the first row holds the test times. update_test_loc refills the test-location list.
    ''' </summary>
    Public Sub addDataToWorkBook(ByRef fp_spread As FpSpread, ByRef scalar_dataset As DataSet, ByVal asset_org_site As String, ByVal asset_uuid As String,
                                 ByRef right_tab_attribs As belmemex.assetmanager.belmemexTechSummaryAttribs, ByVal update_test_loc As Boolean, ByVal is_baseline_calculated As Boolean,
                                 ByRef combobox_test_location As ComboBox)
        ' Without the numeric-data table the sheet, right_tab_attribs and the combo box are all
        ' left unchanged.
        If scalar_dataset Is Nothing OrElse Not scalar_dataset.Tables.Contains("q_belmemex_test_event_num_data") Then Exit Sub
        Dim table = scalar_dataset.Tables("q_belmemex_test_event_num_data")
        Dim events As New List(Of String)
        Dim mlocs As New List(Of String)
        ' Columns and rows follow the order in which values first appear in the table, not sorted
        ' order, and each value appears once.
        For Each row As DataRow In table.Rows
            Dim gmt = row("gmt_event").ToString
            Dim mloc = row("belmemex_mloc_type_id").ToString
            If Not events.Contains(gmt) Then events.Add(gmt)
            If Not mlocs.Contains(mloc) Then mlocs.Add(mloc)
        Next
        Dim sheet = fp_spread.Sheets(0)
        sheet.ColumnCount = events.Count
        sheet.RowCount = mlocs.Count + 1
        For c = 0 To events.Count - 1
            ' The cell shows the converted time while the Tag keeps the raw string, which
            ' addDemodDataToTheChart uses for its gmt_event lookups.
            sheet.Cells(0, c).Value = General.convertTestDateTime(events(c))
            sheet.Cells(0, c).Tag = events(c)
        Next
        For r = 0 To mlocs.Count - 1
            ' Row r+1 is used because row 0 holds the test times.
            sheet.Rows(r + 1).Tag = New RowTag With {.AllowHide = True, .belmemex_mloc_type_id = mlocs(r), .rowType = RowType.test_scalar}
        Next
        For Each row As DataRow In table.Rows
            ' Each data row lands where its measurement and test meet, and if two rows share both
            ' keys the later one wins. For example, rows (A,t1), (B,t1), (A,t2) give columns t1
            ' and t2 and rows A=1 and B=2, so cell (2,1) stays empty.
            sheet.Cells(mlocs.IndexOf(row("belmemex_mloc_type_id").ToString) + 1, events.IndexOf(row("gmt_event").ToString)).Value = row("data_value")
        Next
        ' The test count is the number of distinct gmt_event values.
        right_tab_attribs.numberOfTests = events.Count
        right_tab_attribs.ScalarDataset = scalar_dataset
        ' The list is rebuilt only when asked, when a combo box is given and when the table has
        ' test_loc_name; names are added once each, in first-seen order.
        If update_test_loc AndAlso combobox_test_location IsNot Nothing AndAlso table.Columns.Contains("test_loc_name") Then
            combobox_test_location.Items.Clear()
            For Each name In table.AsEnumerable().Select(Function(x) x("test_loc_name").ToString).Distinct()
                combobox_test_location.Items.Add(name)
            Next
        End If
    End Sub

End Class
