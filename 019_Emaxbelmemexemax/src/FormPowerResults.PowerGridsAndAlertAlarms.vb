' Partial part of a power-results form that fills three FarPoint spread grids (power, efficiency
' and sequence) from alert/alarm batch keys and from calculated values held on the shared `atd`
' test data, and turns phase configuration and rotation codes into translated labels. It also
' builds `_dsAATemplateData`: the alert/alarm component hands over an empty template, one row is
' added for each measurement of the current test, and baseline values are attached when an earlier
' event exists. The component then rates that table against the asset's settings, but only after
' the rows are in place. A left-button drag over a grid builds a one-sheet report spread and
' starts a drag-drop whose id is registered with the shared drag-drop items first. Almost every
' method reads `atd`, and the alert/alarm path also uses `_refs`.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Reflection
Imports C1.C1Report
Imports FarPoint.Win.Spread
Imports ZenroLinVB
Imports ZenroLin.belmemex.emax
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects


Partial Public Class FormPowerResults
    Inherits ClsFormControlUtil
    Implements ISaveTestData

#Region "Private methods"
    ''' <summary>
    ''' Fills rows 3 to 6, columns 1 to 4 of the power grid, then the sequence-power row 7. Each
    ''' cell is first passed to `FillCellFromAABatchData` with a key and 2. For tech type 9 its text
    ''' is then replaced by the matching `atd.com.vType` value. Other types keep whatever text the
    ''' fill call left.
    ''' </summary>
    Private Sub FillPowerGrid()
        Try
            ' Tech type 9 is the only case where rows 3 to 6 get their text from the calculated
            ' `vType` members rather than from the fill call alone.
            If atd.power.BelmemexTechTypeId = 9 Then
                With gridPower.ActiveSheet.Cells
                    Dim row_index As Integer = 3
                    Dim column_index As Integer = 1
                    ' The order matters here. The fill runs first and the `Text` assignment after
                    ' it, so the calculated value is the text the user sees.
                    FillCellFromAABatchData(.Item(row_index, column_index), "53", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KW_Phase1_57
                    column_index = 2
                    FillCellFromAABatchData(.Item(row_index, column_index), "52", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KVAR_Phase1_58
                    column_index = 3
                    FillCellFromAABatchData(.Item(row_index, column_index), "51", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KVA_Phase1_59
                    column_index = 4
                    FillCellFromAABatchData(.Item(row_index, column_index), "54", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.PF_Phase1_60

                    ' Row 4 repeats the row-3 pattern for the Phase2 members, with its own keys.
                    ' Row 5 does the same for Phase3.
                    row_index = 4
                    column_index = 1
                    FillCellFromAABatchData(.Item(row_index, column_index), "141", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KW_Phase2_61
                    column_index = 2
                    FillCellFromAABatchData(.Item(row_index, column_index), "139", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KVAR_Phase2_62
                    column_index = 3
                    FillCellFromAABatchData(.Item(row_index, column_index), "137", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KVA_Phase2_63
                    column_index = 4
                    FillCellFromAABatchData(.Item(row_index, column_index), "143", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.PF_Phase2_64

                    row_index = 5
                    column_index = 1
                    FillCellFromAABatchData(.Item(row_index, column_index), "142", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KW_Phase3_65
                    column_index = 2
                    FillCellFromAABatchData(.Item(row_index, column_index), "140", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KVAR_Phase3_66
                    column_index = 3
                    FillCellFromAABatchData(.Item(row_index, column_index), "138", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KVA_Phase3_67
                    column_index = 4
                    FillCellFromAABatchData(.Item(row_index, column_index), "144", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.PF_Phase3_68

                    ' Row 6 holds the totals for the first three columns and the average power
                    ' factor in column 4.
                    row_index = 6
                    column_index = 1
                    FillCellFromAABatchData(.Item(row_index, column_index), "69", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KW_PhaseTotal_69
                    column_index = 2
                    FillCellFromAABatchData(.Item(row_index, column_index), "68", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KVAR_PhaseTotal_70
                    column_index = 3
                    FillCellFromAABatchData(.Item(row_index, column_index), "67", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KVA_PhaseTotal_71
                    column_index = 4
                    FillCellFromAABatchData(.Item(row_index, column_index), "70", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.PF_PhaseAverage_72

                    row_index = 7
                    column_index = 1
                    ' Key "-1" is used for every cell of row 7. Its text always comes from the
                    ' `PowerSeq` members, and its cell type is then replaced through
                    ' `getCellTypeDefaulNumPlaces` with 2, whatever the fill call set.
                    FillCellFromAABatchData(.Item(row_index, column_index), "-1", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KW_PowerSeq_73
                    .Item(row_index, column_index).CellType = getCellTypeDefaulNumPlaces(.Item(row_index, column_index), 2)
                    column_index = 2
                    FillCellFromAABatchData(.Item(row_index, column_index), "-1", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KVAR__PowerSeq_74
                    .Item(row_index, column_index).CellType = getCellTypeDefaulNumPlaces(.Item(row_index, column_index), 2)
                    column_index = 3
                    FillCellFromAABatchData(.Item(row_index, column_index), "-1", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KVA_PowerSeq_75
                    .Item(row_index, column_index).CellType = getCellTypeDefaulNumPlaces(.Item(row_index, column_index), 2)
                    column_index = 4
                    FillCellFromAABatchData(.Item(row_index, column_index), "-1", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.PF_PowerSeq_76
                    .Item(row_index, column_index).CellType = getCellTypeDefaulNumPlaces(.Item(row_index, column_index), 2)
                End With
            Else
                ' This branch fills rows 3 to 6 with the same keys as the type-9 branch but never
                ' overwrites their text.
                With gridPower.ActiveSheet.Cells
                    Dim row_index As Integer = 3
                    Dim column_index As Integer = 1
                    FillCellFromAABatchData(.Item(row_index, column_index), "53", 2)
                    column_index = 2
                    FillCellFromAABatchData(.Item(row_index, column_index), "52", 2)
                    column_index = 3
                    FillCellFromAABatchData(.Item(row_index, column_index), "51", 2)
                    column_index = 4
                    FillCellFromAABatchData(.Item(row_index, column_index), "54", 2)

                    row_index = 4
                    column_index = 1
                    FillCellFromAABatchData(.Item(row_index, column_index), "141", 2)
                    column_index = 2
                    FillCellFromAABatchData(.Item(row_index, column_index), "139", 2)
                    column_index = 3
                    FillCellFromAABatchData(.Item(row_index, column_index), "137", 2)
                    column_index = 4
                    FillCellFromAABatchData(.Item(row_index, column_index), "143", 2)

                    row_index = 5
                    column_index = 1
                    FillCellFromAABatchData(.Item(row_index, column_index), "142", 2)
                    column_index = 2
                    FillCellFromAABatchData(.Item(row_index, column_index), "140", 2)
                    column_index = 3
                    FillCellFromAABatchData(.Item(row_index, column_index), "138", 2)
                    column_index = 4
                    FillCellFromAABatchData(.Item(row_index, column_index), "144", 2)

                    row_index = 6
                    column_index = 1
                    FillCellFromAABatchData(.Item(row_index, column_index), "69", 2)
                    column_index = 2
                    FillCellFromAABatchData(.Item(row_index, column_index), "68", 2)
                    column_index = 3
                    FillCellFromAABatchData(.Item(row_index, column_index), "67", 2)
                    column_index = 4
                    FillCellFromAABatchData(.Item(row_index, column_index), "70", 2)

                    row_index = 7
                    column_index = 1
                    ' Row 7 is handled the same way in both branches, so the sequence-power values
                    ' appear for every tech type.
                    FillCellFromAABatchData(.Item(row_index, column_index), "-1", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KW_PowerSeq_73
                    .Item(row_index, column_index).CellType = getCellTypeDefaulNumPlaces(.Item(row_index, column_index), 2)
                    column_index = 2
                    FillCellFromAABatchData(.Item(row_index, column_index), "-1", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KVAR__PowerSeq_74
                    .Item(row_index, column_index).CellType = getCellTypeDefaulNumPlaces(.Item(row_index, column_index), 2)
                    column_index = 3
                    FillCellFromAABatchData(.Item(row_index, column_index), "-1", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.KVA_PowerSeq_75
                    .Item(row_index, column_index).CellType = getCellTypeDefaulNumPlaces(.Item(row_index, column_index), 2)
                    column_index = 4
                    FillCellFromAABatchData(.Item(row_index, column_index), "-1", 2)
                    .Item(row_index, column_index).Text = atd.com.vType.PF_PowerSeq_76
                    .Item(row_index, column_index).CellType = getCellTypeDefaulNumPlaces(.Item(row_index, column_index), 2)
                End With
            End If
        Catch ex As Exception
            ' Any failure while filling propagates to the caller. Cells already written before the
            ' failure keep their new values.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Fills the efficiency grid: a title in row 0, and rows 3 to 6 with a label in column 0 and a
    ''' value in column 1. When `is_rerun` is False and the tech type is not 9, the stored
    ''' efficiency is checked against the calculated one first. If they differ, the power display is
    ''' updated and the test is marked unsaved.
    ''' </summary>
    Private Sub FillEfficiencyGrid(Optional is_rerun As Boolean = True)
        Try
            Dim incoming_cells As Cells = gridEfficiency.ActiveSheet.Cells

            Dim current_row_index As Integer = 0
            Dim current_column_index As Integer = 0
            ' The title cell at (0,0) is set on every call, before either branch runs.
            incoming_cells(current_row_index, current_column_index).Text = MultiLang.Translate("Efficiency")

            Dim row_index As Integer = 3
            Dim column_index As Integer = 1

            ' The check runs only on a first (non-rerun) fill, so a rerun started from here does
            ' not repeat it. The default `is_rerun` of True skips it.
            If Not (is_rerun) AndAlso Not (atd.power.BelmemexTechTypeId = 9) Then
                FillCellFromAABatchData(incoming_cells(row_index, column_index), "27", 2)
                If incoming_cells(row_index, column_index).Value <> MultiLang.Translate("N/C") _
                    Then

                    ' The cell value is compared with `ApproxEfficiency_77` through
                    ' `CompareNumberString` with 3. Any result other than 0 starts `UpdatePower`
                    ' and clears the saved flag. A cell showing the translated "N/C" never reaches
                    ' this comparison.
                    If MultiLang.CompareNumberString(incoming_cells(row_index, column_index).Value, atd.com.vType.ApproxEfficiency_77.ToString(), 3) <> 0 Then
                        ' results have not been saved execute rerun
                        DisplayUpdater.UpdatePower(atd, 1)
                        ' trigger the Data Saved flag
                        FormControlSharedMethods.setDataSaved(atd, False)
                    End If

                End If
            End If

            'Efficiency
            If atd.power.BelmemexTechTypeId = 9 Then
                ' In the type-9 branch, each value cell gets its label in the column to its left
                ' (column_index - 1, which is column 0). Its text is then overwritten by a
                ' calculated `vType` member.
                incoming_cells(row_index, column_index - 1).Text = MultiLang.Translate("Efficiency")
                FillCellFromAABatchData(incoming_cells(row_index, column_index), "27", 2)
                incoming_cells(row_index, column_index).Text = atd.com.vType.ApproxEfficiency_77

                'HP Output 
                row_index = 4
                column_index = 1
                incoming_cells(row_index, column_index - 1).Text = MultiLang.Translate("HP Output")
                ' HP Output and kW Output (row 5) are both filled with key "47". Only the text
                ' assigned afterwards makes the two rows differ.
                FillCellFromAABatchData(incoming_cells(row_index, column_index), "47", 2)
                incoming_cells(row_index, column_index).Text = atd.com.vType.OutputHP_78

                'KW Output 
                row_index = 5
                column_index = 1
                incoming_cells(row_index, column_index - 1).Text = MultiLang.Translate("kW Output")
                FillCellFromAABatchData(incoming_cells(row_index, column_index), "47", 2)
                ' If assigning `OutputKW_79` throws, the error is swallowed, and the cell keeps
                ' the text from the fill call.
                Try
                    incoming_cells(row_index, column_index).Text = atd.com.vType.OutputKW_79
                Catch ex As Exception

                End Try

                'Torque Output 
                row_index = 6
                column_index = 1
                ' For torque the fill runs before the label is written. This is harmless, because
                ' the label and the value sit in different columns.
                FillCellFromAABatchData(incoming_cells(row_index, column_index), "110", 2)
                incoming_cells(row_index, column_index - 1).Text = MultiLang.Translate("Torque Output (ft-lb)")
                incoming_cells(row_index, column_index).Text = atd.com.vType.EstimatedTorqueOutput_107
            Else
                ' For other tech types, only the efficiency, HP and torque values come from the
                ' fill calls. Their text is not replaced.
                incoming_cells(row_index, column_index - 1).Text = MultiLang.Translate("Efficiency")
                FillCellFromAABatchData(incoming_cells(row_index, column_index), "27", 2)

                'HP Output 
                row_index = 4
                column_index = 1
                incoming_cells(row_index, column_index - 1).Text = MultiLang.Translate("HP Output")
                FillCellFromAABatchData(incoming_cells(row_index, column_index), "47", 2)

                'KW Output 
                row_index = 5
                column_index = 1
                incoming_cells(row_index, column_index - 1).Text = MultiLang.Translate("kW Output")
                FillCellFromAABatchData(incoming_cells(row_index, column_index), "47", 2)
                Try
                    ' The kW cell takes `OutputKW_79` only if the filled text is numeric. For
                    ' example, a cell showing "12.5" is replaced, while a non-numeric text such as
                    ' "N/C" is left as it is.
                    If IsNumeric(incoming_cells(row_index, column_index).Text) Then
                        incoming_cells(row_index, column_index).Text = atd.com.vType.OutputKW_79
                    End If
                Catch ex As Exception

                End Try

                'Torque Output 
                row_index = 6
                column_index = 1
                FillCellFromAABatchData(incoming_cells(row_index, column_index), "110", 2)
                incoming_cells(row_index, column_index - 1).Text = MultiLang.Translate("Torque Output (ft-lb)")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Fills the sequence grid. Rows 3 to 5 get three keyed cells each, and rows 8 to 10 get four.
    ''' In rows 8 to 10, columns 2 and 4 come from the `ImpSelAng`/`ImpMutAng` members. Rows 12 and
    ''' 13 hold the phase-configuration and rotation labels. Rows 6, 7 and 11 are not touched.
    ''' </summary>
    Private Sub FillSequenceGrid()
        Try
            With gridSequence.ActiveSheet.Cells
                Dim row_index As Integer = 3
                Dim column_index As Integer = 1
                ' Rows 3 to 5, columns 1 to 3, are filled only by key, with no text override.
                FillCellFromAABatchData(.Item(row_index, column_index), "76", 2)
                column_index = 2
                FillCellFromAABatchData(.Item(row_index, column_index), "75", 2)
                column_index = 3
                FillCellFromAABatchData(.Item(row_index, column_index), "77", 2)

                row_index = 4
                column_index = 1
                FillCellFromAABatchData(.Item(row_index, column_index), "73", 2)
                column_index = 2
                FillCellFromAABatchData(.Item(row_index, column_index), "72", 2)
                column_index = 3
                FillCellFromAABatchData(.Item(row_index, column_index), "74", 2)

                row_index = 5
                column_index = 1
                FillCellFromAABatchData(.Item(row_index, column_index), "21", 2)
                column_index = 2
                FillCellFromAABatchData(.Item(row_index, column_index), "20", 2)
                column_index = 3
                FillCellFromAABatchData(.Item(row_index, column_index), "111", 2)

                ' Rows 8 to 10 follow the Zero, Pos and Neg order of the `vType` angle members
                ' assigned in columns 2 and 4.
                row_index = 8
                column_index = 1
                FillCellFromAABatchData(.Item(row_index, column_index), "61", 2)
                column_index = 2
                FillCellFromAABatchData(.Item(row_index, column_index), "-1", 2)
                ' As in the power grid's row 7, a "-1" fill is followed by a text override and a
                ' 2-place cell type.
                .Item(row_index, column_index).Text = atd.com.vType.ImpSelAng_Zero_90
                .Item(row_index, column_index).CellType = getCellTypeDefaulNumPlaces(.Item(row_index, column_index), 2)
                column_index = 3
                FillCellFromAABatchData(.Item(row_index, column_index), "42", 2)
                column_index = 4
                FillCellFromAABatchData(.Item(row_index, column_index), "-1", 2)
                .Item(row_index, column_index).Text = atd.com.vType.ImpMutAng_Zero_92
                .Item(row_index, column_index).CellType = getCellTypeDefaulNumPlaces(.Item(row_index, column_index), 2)

                row_index = 9
                column_index = 1
                FillCellFromAABatchData(.Item(row_index, column_index), "60", 2)
                column_index = 2
                FillCellFromAABatchData(.Item(row_index, column_index), "-1", 2)
                .Item(row_index, column_index).Text = atd.com.vType.ImpSelAng_Pos_94
                .Item(row_index, column_index).CellType = getCellTypeDefaulNumPlaces(.Item(row_index, column_index), 2)
                column_index = 3
                FillCellFromAABatchData(.Item(row_index, column_index), "41", 2)
                column_index = 4
                FillCellFromAABatchData(.Item(row_index, column_index), "-1", 2)
                .Item(row_index, column_index).Text = atd.com.vType.ImpMutAng_Pos_96
                .Item(row_index, column_index).CellType = getCellTypeDefaulNumPlaces(.Item(row_index, column_index), 2)

                row_index = 10
                column_index = 1
                FillCellFromAABatchData(.Item(row_index, column_index), "62", 2)
                column_index = 2
                FillCellFromAABatchData(.Item(row_index, column_index), "-1", 2)
                .Item(row_index, column_index).Text = atd.com.vType.ImpSelAng_Neg_98
                .Item(row_index, column_index).CellType = getCellTypeDefaulNumPlaces(.Item(row_index, column_index), 2)
                column_index = 3
                FillCellFromAABatchData(.Item(row_index, column_index), "40", 2)
                column_index = 4
                FillCellFromAABatchData(.Item(row_index, column_index), "-1", 2)
                .Item(row_index, column_index).Text = atd.com.vType.ImpMutAng_Neg_100
                .Item(row_index, column_index).CellType = getCellTypeDefaulNumPlaces(.Item(row_index, column_index), 2)

                ' These label rows are set directly, with no fill call. Their text comes from the
                ' two string helpers below.
                row_index = 12
                column_index = 1
                .Item(row_index, column_index).Text = getStrPhaseConfig()

                row_index = 13
                column_index = 1
                .Item(row_index, column_index).Text = getStrPhaseRotation()
            End With
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Builds a fresh `FpSpread` that holds just the first sheet of the report spread for the
    ''' current test type. It then hands that spread to `PerformSpreadDoDragDrop` to start a drag.
    ''' </summary>
    Private Sub getCondensedResultPage()
        Try
            Dim fp_spread As New FpSpread

            ' The form id is looked up by `m_TestTypeId`. The returned array's first element must
            ' expose `sheets`, because it is accessed late-bound just below.
            Dim formRunInfo() As Object = ReportSpreads.getSpreadForReport(atd.power.Results.FormID(atd.com.m_TestTypeId), atd)
            fp_spread.Sheets.Clear()
            ' Only sheet 0 of the first returned object is moved into the new spread. Any other
            ' sheets are left out of the drag.
            fp_spread.Sheets.Add(formRunInfo(0).sheets(0))
            ' Both grid lines are switched off so that the dragged sheet shows no cell borders.
            fp_spread.Sheets(0).HorizontalGridLine = New GridLine(FarPoint.Win.Spread.GridLineType.None)
            fp_spread.Sheets(0).VerticalGridLine = New GridLine(FarPoint.Win.Spread.GridLineType.None)

            ' The same form id is passed as both the spread id and the report id, with -1 as the
            ' scale index.
            PerformSpreadDoDragDrop(atd, fp_spread, atd.power.Results.FormID(atd.com.m_TestTypeId), atd.power.Results.FormID(atd.com.m_TestTypeId), -1)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Registers a spread for drag-drop and starts the drag. It fills a `BelmemexRefType` from the
    ''' active test, builds the basic report XML, and calls `UpdateDragDropEventItems`. Returns True
    ''' only if that call accepts the items and `DoDragDrop` has run. Otherwise it returns False,
    ''' and any exception is shown to the user in a message box.
    ''' </summary>
    Friend Function PerformSpreadDoDragDrop(active_test_data As ActiveTestData, fp_spread As FpSpread, spread_id As String, report_id As String, scale_index As Integer) As Boolean
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' The id is the prefix joined to the short time string of the current moment. This
            ' same string is the data carried by the drag.
            Dim unique_id As String = "EmaxChart_" & Now.ToShortTimeString
            ' fill the object array values for exporting report, these are to be sent to db exports
            Dim belmemexRefTypeObject = New BelmemexRefType
            belmemexRefTypeObject.ObjectID = spread_id
            belmemexRefTypeObject.SiteID = active_test_data.com.m_AssetOrgSite
            belmemexRefTypeObject.AssetUUID = active_test_data.com.m_AssetUUID
            belmemexRefTypeObject.TestTypeID = active_test_data.com.m_TestTypeId
            belmemexRefTypeObject.GMTEvent = active_test_data.com.m_GMTTestDateTime
            belmemexRefTypeObject.SectionID = active_test_data.com.m_BelmemexAssetSectionId
            belmemexRefTypeObject.ComponentID = 2
            belmemexRefTypeObject.ObjectType = "spread"
            belmemexRefTypeObject.DisplayEventType = "300000"

            belmemexRefTypeObject.TestName = active_test_data.com.m_TestName
            belmemexRefTypeObject.SectionName = active_test_data.com.m_BelmemexAssetSectionName

            ' `scale_index` reaches the report only through this XML dataset.
            Dim xml_basic_report_info As DataSet = XmlReportCreator.CreateBasicInfoXMLForReport(active_test_data, report_id, scale_index)
            ' If the items are not accepted, no drag starts, and control falls through to the
            ' cursor reset and False.
            If FormControlSharedMethods.UpdateDragDropEventItems(active_test_data, "spread", fp_spread, belmemexRefTypeObject, xml_basic_report_info, unique_id) Then
                Windows.Forms.Cursor.Current = Cursors.Default
                ' The cursor is reset before the drag, because `DoDragDrop` blocks until the drop
                ' ends.
                Me.DoDragDrop(unique_id, DragDropEffects.All)
                Return True
            End If
        Catch ex As Exception
            ' The cursor is reset here too, so a failure never leaves the wait cursor showing.
            Windows.Forms.Cursor.Current = Cursors.Default
            MessageBox.Show(ex.Message)
        End Try
        ' This is reached when registration is refused or after an exception. Both cases return
        ' False.
        Windows.Forms.Cursor.Current = Cursors.Default
        Return False
    End Function

    ''' <summary>
    ''' Maps `PhaseConfiguration` to a translated label. For example, 3 gives "Phase to Phase -
    ''' Missing Phase 1" and 100 gives "Phase to Ground - Other".
    ''' </summary>
    Private Function getStrPhaseConfig() As String
        Try
            Select Case atd.power.PhaseConfiguration
                Case 1
                    ' PG120
                    Return MultiLang.Translate("Phase to Ground - 120 Degree")
                Case 2
                    ' PP
                    Return MultiLang.Translate("Phase to Phase")
                Case 3
                    ' PPM1
                    Return MultiLang.Translate("Phase to Phase - Missing Phase 1")
                Case 4
                    ' PPM2
                    Return MultiLang.Translate("Phase to Phase - Missing Phase 2")
                Case 5
                    ' PPM3
                    Return MultiLang.Translate("Phase to Phase - Missing Phase 3")
                Case 100
                    ' PG
                    Return MultiLang.Translate("Phase to Ground - Other")
                ' Any unlisted code falls here, for example 0 or 6.
                Case Else
                    ' 0 = not defined 
                    Return MultiLang.Translate("Not Defined")
            End Select
        Catch ex As Exception
            ' A failure, such as `atd.power` being unavailable, gives an empty label instead of an
            ' error.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Maps the sign of `PhaseRotationSeq` to a translated direction.
    ''' </summary>
    Private Function getStrPhaseRotation() As String
        Try
            ' Only negative values count as counter-clockwise. For example, -1 gives "Counter
            ' Clockwise", while 0 and 1 both give "Clockwise".
            If atd.power.PhaseRotationSeq < 0 Then
                Return MultiLang.Translate("Counter Clockwise")
            Else
                Return MultiLang.Translate("Clockwise")
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Appends one row to `_dsAATemplateData.Tables(0)` for each measurement row of the current
    ''' test. Each row gets the asset ids, the value, the status and the name. Baseline value,
    ''' status and label are added when a baseline event exists. The template table must already be
    ''' set, so `getAATemplateDataSet` fetches it before calling here.
    ''' </summary>
    Private Sub AddAlertAlarmToAATemplateData()
        Try
            Dim dsLastEvent = New DataSet
            Dim errMsg As String = ""
            Dim template_data As DataSet
            Dim dbDPos As Integer
            Dim isExist As Boolean

            Dim rowsMData As DataRow()
            ' Unsaved review data, or test mode with tech type 9, reads from the template
            ' dataset's "mevent_num_data". `And` binds tighter than `Or`, so each mode test is
            ' paired with its own condition.
            If (atd.com.m_Mode = Mode.eReview And Not atd.com.m_IsTestSaved) _
                    Or (atd.com.m_Mode = Mode.eTest And atd.power.BelmemexTechTypeId = 9) Then
                template_data = atd.com.m_TestDataTemplate
                ' With no template, the test dataset and its "q_belmemex_test_scalar_data" table
                ' are used, and a baseline is looked up. In the branch that uses the template,
                ' `isExist` stays False, so those rows never get baseline columns.
                If template_data Is Nothing Then
                    template_data = atd.com.m_TestDataDataSet
                    isExist = General.isTestEventBaselineExist(atd.GetPDORef, atd.com.m_AssetOrgSite, atd.com.m_AssetUUID, "", atd.com.m_BelmemexAssetSectionId,
                                                               atd.com.m_TestTypeId, "", "", False, "", errMsg, dsLastEvent)
                    rowsMData = template_data.Tables("q_belmemex_test_scalar_data").Select("")
                Else
                    rowsMData = template_data.Tables("mevent_num_data").Select("")
                End If
            Else
                ' Saved or non-type-9 test data always reads the test dataset and looks up a
                ' baseline event in `dsLastEvent`.
                template_data = atd.com.m_TestDataDataSet
                isExist = General.isTestEventBaselineExist(atd.GetPDORef, atd.com.m_AssetOrgSite, atd.com.m_AssetUUID, "", atd.com.m_BelmemexAssetSectionId,
                                                           atd.com.m_TestTypeId, "", "", False, "", errMsg, dsLastEvent)
                rowsMData = template_data.Tables("q_belmemex_test_scalar_data").Select("")
            End If

            If rowsMData Is Nothing Then
                If (atd.com.m_Mode = Mode.eReview And Not atd.com.m_IsTestSaved) _
                        Or (atd.com.m_Mode = Mode.eTest And atd.power.BelmemexTechTypeId = 9) Then
                    rowsMData = template_data.Tables("mevent_num_data").Select("")
                Else
                    rowsMData = template_data.Tables("q_belmemex_test_scalar_data").Select("")
                End If
            End If

            ' The source rows must carry belmemex_mloc_id, belmemex_mloc_type_id,
            ' belmemex_as_sect_id, Data_Value, lc_Status, decimal_point and belmemex_ml_name.
            ' Otherwise the lookup throws and the whole call fails.
            For Each drData As DataRow In rowsMData
                ' The new row takes its columns from the template table. Columns not set here keep
                ' the defaults from `NewRow`.
                Dim dr As DataRow = _dsAATemplateData.Tables(0).NewRow
                dr("asset_org_site") = atd.com.m_AssetOrgSite
                dr("asset_UUID") = atd.com.m_AssetUUID
                dr("belmemex_mloc_id") = drData("belmemex_mloc_id")
                dr("belmemex_mloc_type_id") = drData("belmemex_mloc_type_id")
                dr("belmemex_as_sect_id") = drData("belmemex_as_sect_id")
                ' The display label starts as the raw data value. No formatting is applied here.
                dr("data_value") = drData("Data_Value")
                dr("data_status") = drData("lc_Status")
                dbDPos = drData("decimal_point")
                ' `severity_rank` is left null, because the rows are rated only later by
                ' `calcAABatch`.
                dr("severity_rank") = DBNull.Value
                dr("Display_label") = drData("Data_Value")
                dr("belmemex_ml_name") = drData("belmemex_ml_name")
                ' `isExist` is set once per call, so either every row gets a baseline lookup or
                ' none does.
                If isExist Then
                    ' The filter is built without quotes, so belmemex_mloc_type_id must be numeric.
                    ' If several baseline rows match, only the first is used.
                    Dim rowsLEvent As DataRow() = dsLastEvent.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = " & drData("belmemex_mloc_type_id"))
                    ' If no baseline row matches, the three baseline columns keep their defaults.
                    ' For example, a row with type id 5 filters on "belmemex_mloc_type_id = 5" and
                    ' finds nothing if the last event lacked that type.
                    If rowsLEvent.Length > 0 Then
                        dr("baseline_value") = rowsLEvent(0)("data_value")
                        dr("baseline_status") = rowsLEvent(0)("lc_status")
                        dr("baseline_display_label") = rowsLEvent(0)("data_value")
                    End If
                End If

                ' Rows are added one at a time, so a failure partway leaves the earlier rows in
                ' the table.
                _dsAATemplateData.Tables(0).Rows.Add(dr)
            Next
        Catch ex As Exception
            ' The message is prefixed with the class and method name so the caller can tell where
            ' it failed.
            Throw New Exception("FormPowerResults.AddAlertAlarmToAATemplateData() - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Any mouse movement over a grid with the left button held builds the condensed page and
    ''' starts a drag. Any error on that path, including the ones rethrown by
    ''' `getCondensedResultPage`, is swallowed here.
    ''' </summary>
    Private Sub grids_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        Try
            If e.Button = MouseButtons.Left Then
                getCondensedResultPage()
            End If
        Catch ex As Exception
            ' do nothing, just supress the exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the cell type, the colours and the bold-or-regular font of the cell to the left onto
    ''' the given cell. On column 0 there is no left cell, the index fails, and nothing is copied.
    ''' </summary>
    Private Sub copyLeftCellFormat(incoming_cells As Cells, row_index As Int16, column_index As Int16)
        Try
            ' The steps run in order, so if a later step fails, the formatting copied before it
            ' stays applied.
            incoming_cells(row_index, column_index).CellType = incoming_cells(row_index, column_index - 1).CellType
            incoming_cells(row_index, column_index).BackColor = incoming_cells(row_index, column_index - 1).BackColor
            incoming_cells(row_index, column_index).ForeColor = incoming_cells(row_index, column_index - 1).ForeColor

            ' The new font keeps the family and size of the source font but only its bold flag. An
            ' italic or underlined source becomes plain bold or regular.
            If incoming_cells(row_index, column_index - 1).Font.Bold Then
                incoming_cells(row_index, column_index).Font = New Font(incoming_cells(row_index, column_index - 1).Font, FontStyle.Bold)
            Else
                incoming_cells(row_index, column_index).Font = New Font(incoming_cells(row_index, column_index - 1).Font, FontStyle.Regular)
            End If
        Catch ex As Exception
            ' do nothing, just supress the exception
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of `copyLeftCellFormat`, using the cell to the right. On the last column the index
    ''' fails and is ignored.
    ''' </summary>
    Private Sub copyRightCellFormat(incoming_cells As Cells, row_index As Int16, column_index As Int16)
        Try
            incoming_cells(row_index, column_index).CellType = incoming_cells(row_index, column_index + 1).CellType
            incoming_cells(row_index, column_index).BackColor = incoming_cells(row_index, column_index + 1).BackColor
            incoming_cells(row_index, column_index).ForeColor = incoming_cells(row_index, column_index + 1).ForeColor
            If incoming_cells(row_index, column_index + 1).Font.Bold Then
                incoming_cells(row_index, column_index).Font = New Font(incoming_cells(row_index, column_index + 1).Font, FontStyle.Bold)
            Else
                incoming_cells(row_index, column_index).Font = New Font(incoming_cells(row_index, column_index + 1).Font, FontStyle.Regular)
            End If
        Catch ex As Exception
            ' do nothing, just supress the exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' The alert/alarm data of the shown results: the "Alert Alarm" component's empty batch (_dsAATemplateData),
    ''' one row a measurement (AddAlertAlarmToAATemplateData), rated against the asset's alert/alarm
    ''' settings by its type's global rules (calcAABatch, as 037 rates them), so each cell can take its colour; an asset
    ''' with no settings leaves them white.
    ''' </summary>
    Private Sub getAATemplateDataSet()
        ' `alert_alarm` is typed as `Object`, so `getCalcAATemplate` and `calcAABatch` are
        ' resolved by late binding at run time.
        Dim alert_alarm As Object = _refs.GetComponentRef("Alert Alarm")
        ' The template must be fetched before `AddAlertAlarmToAATemplateData`, because that method
        ' adds rows to `_dsAATemplateData.Tables(0)`.
        _dsAATemplateData = alert_alarm.getCalcAATemplate()
        AddAlertAlarmToAATemplateData()
        Dim settings As DataSet = General.GetAASettingsDataSet(_refs.Pdo, atd.com.m_AssetOrgSite, atd.com.m_AssetUUID, "")
        ' Rating runs only when the settings dataset has at least one table. Otherwise the rows
        ' keep the null `severity_rank` set when they were added.
        If settings.Tables.Count > 0 Then alert_alarm.calcAABatch(_dsAATemplateData, settings, _refs.Pdo.getAAMlocsByBelmemexList(atd.com.m_AssetTypeID))
    End Sub
End Class
