' Fills the result grids on this form (voltage, current, impedance, power, efficiency and
' sequence) and offers a condensed result page for drag and drop. Each Fill method writes into
' fixed row and column positions on its grid's active sheet. Most cells go through
' FillCellFromAABatchData with a string ID and two decimal places. Cells filled with ID "-1" then
' have their Text replaced by a value from atd.com.vType. The active test data in atd is the
' shared state that every method reads. The efficiency fill can also trigger a power update and
' clear the saved flag, and the phase helpers supply the text shown at the bottom of the sequence
' grid.
Imports C1.C1Excel
Imports C1.Win.C1Chart
Imports CP = Emax.belmemex.clsConstants
Imports DS = System.Data.SqlClient
Imports Emax.belmemex.clsUtility
Imports Emax.belmemex.dataaccess
Imports Emax.belmemex.imports
Imports Microsoft.VisualBasic.Compatibility
Imports System.Linq
Imports belmemex.util

Imports ZenroLin
Imports ZenroLin.belmemex.emax
Imports ZenroLin.ModifiedAndSynced
Imports ZenroLin.Simplified

Partial Public Class PowerResultsForm
    Inherits ClsFormControlUtil

    ''' <summary>
    ''' Fills the voltage grid. Line-to-line rows 3 to 8 come first, then line-to-neutral rows 10 to
    ''' 14. In each block the per-phase and average rows take column 2 from vType rather than from
    ''' batch data.
    ''' </summary>
    Private Sub FillVoltageGrid()


        Try
            With gridVoltage.ActiveSheet.Cells

                Dim row As Integer
                Dim col As Integer
                Dim cellVal As New FarPoint.Win.Spread.CellType.NumberCellType

                cellVal.DecimalPlaces = 2

                ' Rows 0 to 2 are never written by this method, so anything in them is left
                ' exactly as it was before the call.
                row = 3
                col = 1
                ' KV
                FillCellFromAABatchData(.Item(row, col), "87", 2) '"Avg Volts L-L" '87
                col = 2
                ' The cell goes through FillCellFromAABatchData with ID "-1", but the Text set on
                ' the next line replaces whatever that call put there, so the value shown in
                ' column 2 comes from vType.
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.VoltLtLTotRMS1_1
                ' copyLeftCellFormat runs after the Text assignment and gets the same sheet, row
                ' and column, so it runs for the cell whose text was just taken from vType.
                copyLeftCellFormat(gridVoltage.ActiveSheet.Cells, row, col)

                col = 3
                FillCellFromAABatchData(.Item(row, col), "85", 2) '85
                col = 4
                FillCellFromAABatchData(.Item(row, col), "86", 2) '86

                row = 4
                col = 1
                FillCellFromAABatchData(.Item(row, col), "156", 2)
                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.VoltLtLTotRMS2_5
                copyLeftCellFormat(gridVoltage.ActiveSheet.Cells, row, col)

                col = 3
                FillCellFromAABatchData(.Item(row, col), "154", 2)
                col = 4
                FillCellFromAABatchData(.Item(row, col), "158", 2)

                row = 5
                col = 1
                FillCellFromAABatchData(.Item(row, col), "155", 2)
                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.VoltLtLTotRMS3_9
                copyLeftCellFormat(gridVoltage.ActiveSheet.Cells, row, col)

                col = 3
                FillCellFromAABatchData(.Item(row, col), "153", 2)
                col = 4
                FillCellFromAABatchData(.Item(row, col), "157", 2)

                ' Row 6 only fills columns 1 and 2, so columns 3 and 4 of this row are left
                ' untouched.
                row = 6
                col = 1
                FillCellFromAABatchData(.Item(row, col), "9", 2)
                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.VoltLtLTotRMSavg_102
                copyLeftCellFormat(gridVoltage.ActiveSheet.Cells, row, col)

                row = 7
                col = 1
                FillCellFromAABatchData(.Item(row, col), "82", 2) '"Imbalance" '82
                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.VoltLtLTotRMSImbal_103
                copyLeftCellFormat(gridVoltage.ActiveSheet.Cells, row, col)
                ' Column 3 of the imbalance row is skipped, and only column 4 is filled from batch
                ' data.
                col = 4
                FillCellFromAABatchData(.Item(row, col), "33", 2) '33

                ' Row 8 fills only columns 1 and 4, with no vType override.
                row = 8
                col = 1
                FillCellFromAABatchData(.Item(row, col), "44", 2) '"Voltage Selected" '44

                col = 4
                FillCellFromAABatchData(.Item(row, col), "43", 2) '"Voltage Selected Values" '43

                ' Row 9 is not written, so the line-to-neutral block starts at row 10 and repeats
                ' the line-to-line layout shifted down seven rows.
                row = 10
                col = 1
                FillCellFromAABatchData(.Item(row, col), "79", 2) '"Avg Volts L-N" '79
                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.VoltLtNTotRMS1_18
                copyLeftCellFormat(gridVoltage.ActiveSheet.Cells, row, col)
                col = 3
                FillCellFromAABatchData(.Item(row, col), "78", 2) '78
                col = 4
                FillCellFromAABatchData(.Item(row, col), "80", 2) '80

                row = 11
                col = 1
                FillCellFromAABatchData(.Item(row, col), "149", 2)
                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.VoltLtNTotRMS2_22
                copyLeftCellFormat(gridVoltage.ActiveSheet.Cells, row, col)
                col = 3
                FillCellFromAABatchData(.Item(row, col), "147", 2)
                col = 4
                FillCellFromAABatchData(.Item(row, col), "151", 2)

                row = 12
                col = 1
                FillCellFromAABatchData(.Item(row, col), "150", 2)
                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.VoltLtNTotRMS3_26
                copyLeftCellFormat(gridVoltage.ActiveSheet.Cells, row, col)
                col = 3
                FillCellFromAABatchData(.Item(row, col), "148", 2)
                col = 4
                FillCellFromAABatchData(.Item(row, col), "152", 2)

                row = 13
                col = 1
                FillCellFromAABatchData(.Item(row, col), "8", 2)
                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.VoltLtNTotRMSavg_104
                copyLeftCellFormat(gridVoltage.ActiveSheet.Cells, row, col)

                row = 14
                col = 1
                FillCellFromAABatchData(.Item(row, col), "81", 2) '"Imbalance" '81
                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.VoltLtNTotRMSImbal_105
                copyLeftCellFormat(gridVoltage.ActiveSheet.Cells, row, col)
            End With
        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Fills the current grid using the same layout as the voltage grid: batch IDs in columns 1, 3
    ''' and 4, and vType values in column 2 for rows 3 to 8. Here the Try sits inside the With
    ''' block, unlike the other Fill methods.
    ''' </summary>
    Private Sub FillCurrentGrid()
        With gridCurrent.ActiveSheet.Cells
            Try

                Dim row As Integer
                Dim col As Integer

                row = 3
                col = 1
                FillCellFromAABatchData(.Item(row, col), "16", 2) '"Avg Current L-L" '16

                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.CurrentTotRMS1_32
                copyLeftCellFormat(gridCurrent.ActiveSheet.Cells, row, col)

                col = 3
                FillCellFromAABatchData(.Item(row, col), "18", 2) '18
                col = 4
                FillCellFromAABatchData(.Item(row, col), "17", 2) '17

                row = 4
                col = 1
                FillCellFromAABatchData(.Item(row, col), "121", 2) '121

                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.CurrentTotRMS2_36
                copyLeftCellFormat(gridCurrent.ActiveSheet.Cells, row, col)

                col = 3
                FillCellFromAABatchData(.Item(row, col), "125", 2) '125
                col = 4
                FillCellFromAABatchData(.Item(row, col), "123", 2) '123

                row = 5
                col = 1
                FillCellFromAABatchData(.Item(row, col), "122", 2) '122

                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.CurrentTotRMS3_40
                copyLeftCellFormat(gridCurrent.ActiveSheet.Cells, row, col)

                col = 3
                FillCellFromAABatchData(.Item(row, col), "126", 2) '126
                col = 4
                FillCellFromAABatchData(.Item(row, col), "124", 2) '124

                row = 6
                col = 1
                FillCellFromAABatchData(.Item(row, col), "6", 2) '"Avg Current L-L" '6
                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.CurrentTotRMSavg_44
                copyLeftCellFormat(gridCurrent.ActiveSheet.Cells, row, col)

                row = 7
                col = 1
                FillCellFromAABatchData(.Item(row, col), "19", 2) '"Imbalance" '19
                ' Only this row-7 column-1 cell gets its cell type reset to two decimal places
                ' after filling. Its neighbours in column 1 keep the type that
                ' FillCellFromAABatchData leaves.
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)
                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.CurrentTotRMSImbal_106
                copyLeftCellFormat(gridCurrent.ActiveSheet.Cells, row, col)
                ' Row 8 fills columns 1 and 2 only. Column 2 takes its text from
                ' CurrentTotRMSImbalFLA_46 in the same way as the rows above.
                row = 8
                col = 1
                FillCellFromAABatchData(.Item(row, col), "2", 2) '"% Imbalance" '2

                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.CurrentTotRMSImbalFLA_46
                copyLeftCellFormat(gridCurrent.ActiveSheet.Cells, row, col)

            Catch ex As System.Exception
                Throw ex
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Fills a three-by-three impedance block where rows 3 to 5 are phases 1 to 3 and columns 1 to
    ''' 3 are real, magnitude and angle. Every one of these nine cells takes its text from vType and
    ''' is then given a two-decimal cell type.
    ''' </summary>
    Private Sub FillImpedenceGrid()
        Try
            With gridImpedence.ActiveSheet.Cells

                Dim row As Integer
                Dim col As Integer

                row = 3
                col = 1
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.ImpReal_Phase1_80
                '"Real" 
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)
                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.ImpMag_Phase1_81
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)

                col = 3
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.ImpAng_Phase1_82
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)

                row = 4
                col = 1
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.ImpReal_Phase2_83
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)

                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.ImpMag_Phase2_84
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)

                col = 3
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.ImpAng_Phase2_85
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)
                row = 5
                col = 1
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.ImpReal_Phase3_86
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)

                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.ImpMag_Phase3_87
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)

                col = 3
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.ImpAng_Phase3_88
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)
                row = 6
                col = 1
                ' Row 6 is the only impedance cell that keeps its batch value, because no vType
                ' override follows it.
                FillCellFromAABatchData(.Item(row, col), "59", 2)

            End With
        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Fills the power grid. Rows 3 to 6 take all four columns from batch IDs, and row 7 takes all
    ''' four from vType sequence values. Each row-7 cell is re-typed to two decimals after its text
    ''' is set.
    ''' </summary>
    Private Sub FillPowerGrid()
        Try
            With gridPower.ActiveSheet.Cells
                Dim row As Integer
                Dim col As Integer

                row = 3
                col = 1
                FillCellFromAABatchData(.Item(row, col), "53", 2) '53 '"Total Real Power" 
                col = 2
                FillCellFromAABatchData(.Item(row, col), "52", 2) '52
                col = 3
                FillCellFromAABatchData(.Item(row, col), "51", 2) '51
                col = 4
                FillCellFromAABatchData(.Item(row, col), "54", 2) '54

                row = 4
                col = 1
                FillCellFromAABatchData(.Item(row, col), "141", 2) '141 '"Total Reactive Power" 
                col = 2
                FillCellFromAABatchData(.Item(row, col), "139", 2) '139
                col = 3
                FillCellFromAABatchData(.Item(row, col), "137", 2) '137
                col = 4
                FillCellFromAABatchData(.Item(row, col), "143", 2) '143

                row = 5
                col = 1
                FillCellFromAABatchData(.Item(row, col), "142", 2) '142 '"Total Apparent Power" 
                col = 2
                FillCellFromAABatchData(.Item(row, col), "140", 2) '140
                col = 3
                FillCellFromAABatchData(.Item(row, col), "138", 2) '138
                col = 4
                FillCellFromAABatchData(.Item(row, col), "144", 2) '144

                row = 6
                col = 1
                FillCellFromAABatchData(.Item(row, col), "69", 2) '69 '"Total Power Factor" 
                col = 2
                FillCellFromAABatchData(.Item(row, col), "68", 2) '68
                col = 3
                FillCellFromAABatchData(.Item(row, col), "67", 2) '67
                col = 4
                FillCellFromAABatchData(.Item(row, col), "70", 2) '70

                row = 7
                col = 1
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.KW_PowerSeq_73
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)
                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.KVAR__PowerSeq_74
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)
                col = 3
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.KVA_PowerSeq_75
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)
                col = 4
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.PF_PowerSeq_76
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)
            End With
        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Fills the efficiency grid, writing its translated row labels into column 0 next to the
    ''' values in column 1. With IsReRun left at its default of True, the value check in the block
    ''' below is skipped entirely.
    ''' </summary>
    Private Sub FillEfficiencyGrid(Optional IsReRun As Boolean = True)
        Try
            With gridEfficiency.ActiveSheet.Cells
                Dim row As Integer
                Dim col As Integer
                row = 0
                col = 0
                ' Cell (0,0) holds the translated heading, so the header text changes with the
                ' current language each time the grid is filled.
                .Item(row, col).Text = MultiLang.Translate("Efficiency")


                row = 3
                col = 1
                ' Only on a non-rerun is the batch efficiency compared against vType. When the two
                ' differ, the power results are updated and the test data is marked unsaved.
                If IsReRun = False Then
                    FillCellFromAABatchData(.Item(row, col), "27", 2) '27 '"Efficiency" 

                    ' A batch value of the translated "N/C" marker is not compared, so a missing
                    ' value never triggers an update.
                    If .Item(row, col).Value <> MultiLang.Translate("N/C") Then
                        ' CompareNumberString is called with 3, and any non-zero result counts as
                        ' a mismatch. For example, a batch value of 91.25 against a vType value of
                        ' 91.25 gives 0, so nothing happens.
                        If MultiLang.CompareNumberString(.Item(row, col).Value, atd.com.vType.ApproxEfficiency_77.ToString, 3) <> 0 Then
                            ' UpdatePower and setDataSaved run inside the loop over nothing but
                            ' this one cell. They run at most once per call, and the cell is
                            ' refilled just below.
                            DisplayUpdater.UpdatePower(atd, 1)
                            FormControlSharedMethods.setDataSaved(atd, False)
                        End If
                    End If
                End If
                .Item(row, col - 1).Text = MultiLang.Translate("Efficiency")
                ' This second fill of row 3 runs on every call, so after any update above the cell
                ' shows batch data again.
                FillCellFromAABatchData(.Item(row, col), "27", 2)

                row = 4
                col = 1
                .Item(row, col - 1).Text = MultiLang.Translate("HP Output")


                ' Rows 4 and 5 are both filled from batch ID "47". Row 5 is told apart only by the
                ' override that follows.
                FillCellFromAABatchData(.Item(row, col), "47", 2) '47 '"HP Output" 

                row = 5
                col = 1
                .Item(row, col - 1).Text = MultiLang.Translate("kW Output")
                FillCellFromAABatchData(.Item(row, col), "47", 2)

                ' The kW row keeps its batch text unless that text is numeric, in which case
                ' OutputKW_79 replaces it. A non-numeric value such as the "N/C" marker is left
                ' alone.
                Try
                    ' Any exception raised while reading or assigning here is swallowed, so the
                    ' cell keeps the text it had after the batch fill and the rest of the grid
                    ' still fills.
                    If IsNumeric(.Item(row, col).Text) Then .Item(row, col).Text = atd.com.vType.OutputKW_79

                Catch ex As Exception

                End Try

                row = 6
                col = 1
                ' The torque value is filled before its label is written, and the label goes to
                ' column 0 of the same row.
                FillCellFromAABatchData(.Item(row, col), "110", 2)
                .Item(row, col - 1).Text = MultiLang.Translate("Torque Output (ft-lb)")
            End With
        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Fills the sequence grid. Rows 3 to 5 take three batch columns each. Rows 8 to 10 pair batch
    ''' values in columns 1 and 3 with vType angles in columns 2 and 4. Rows 12 and 13 get phase
    ''' configuration and rotation text. Rows 6, 7 and 11 are not written.
    ''' </summary>
    Private Sub FillSequenceGrid()
        Try
            With gridSequence.ActiveSheet.Cells

                Dim row As Integer
                Dim col As Integer

                row = 3
                col = 1
                FillCellFromAABatchData(.Item(row, col), "76", 2) '76
                col = 2
                FillCellFromAABatchData(.Item(row, col), "75", 2) '75
                col = 3
                FillCellFromAABatchData(.Item(row, col), "77", 2) '77

                row = 4
                col = 1
                FillCellFromAABatchData(.Item(row, col), "73", 2) '73
                col = 2
                FillCellFromAABatchData(.Item(row, col), "72", 2) '72
                col = 3
                FillCellFromAABatchData(.Item(row, col), "74", 2) '74

                row = 5

                col = 1
                FillCellFromAABatchData(.Item(row, col), "21", 2) '21
                col = 2
                FillCellFromAABatchData(.Item(row, col), "20", 2) '20
                col = 3
                FillCellFromAABatchData(.Item(row, col), "111", 2)


                ' Each of rows 8 to 10 alternates a batch cell with a vType cell, and each vType
                ' cell is given a two-decimal cell type after its text is set.
                row = 8
                col = 1
                FillCellFromAABatchData(.Item(row, col), "61", 2)
                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.ImpSelAng_Zero_90
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)

                col = 3
                FillCellFromAABatchData(.Item(row, col), "42", 2) '42 '"Mutual Inductance Angle" 
                col = 4
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.ImpMutAng_Zero_92
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)

                row = 9
                col = 1
                FillCellFromAABatchData(.Item(row, col), "60", 2) '60
                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.ImpSelAng_Pos_94
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)

                col = 3
                FillCellFromAABatchData(.Item(row, col), "41", 2) '41 '"Mutual Inductance Angle" 
                col = 4
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.ImpMutAng_Pos_96
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)

                row = 10
                col = 1
                FillCellFromAABatchData(.Item(row, col), "62", 2) '62
                col = 2
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.ImpSelAng_Neg_98
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)

                col = 3
                FillCellFromAABatchData(.Item(row, col), "40", 2) '40 '"Mutual Inductance Angle" 
                col = 4
                FillCellFromAABatchData(.Item(row, col), "-1", 2)
                .Item(row, col).Text = atd.com.vType.ImpMutAng_Neg_100
                .Item(row, col).CellType = getCellTypeDefaulNumPlaces(.Item(row, col), 2)

                ' These two cells get plain strings from the helper functions. A helper that fails
                ' returns an empty string instead of throwing, so these lines leave the cell blank
                ' rather than abort the fill.
                row = 12
                col = 1
                .Item(row, col).Text = getStrPhaseConfig()
                row = 13
                col = 1
                .Item(row, col).Text = getStrPhaseRotation()
            End With
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Builds a one-sheet spread from the report spreads for the current test type and starts a
    ''' drag with it. The same FormID value is used both to fetch the report and as the spread and
    ''' report IDs of the drag.
    ''' </summary>
    Private Sub getCondensedResultPage()
        Try
            Dim sp = New FarPoint.Win.Spread.FpSpread
            ' FormID is indexed by m_TestTypeId, and the same lookup is repeated on the drag call
            ' below.
            Dim sps = ReportSpreads.getSpreadForReport(atd.power.Results.FormID(atd.com.m_TestTypeId), atd)
            sp.Sheets.Clear()
            ' Only the first sheet of the first returned spread is used. If the lookup returns no
            ' spreads or no sheets, the indexing throws, and the Catch passes the exception to the
            ' caller.
            sp.Sheets.Add(sps(0).sheets(0))

            ' Both grid line directions are turned off on the copied sheet before it is handed
            ' over.
            sp.Sheets(0).HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.None)
            sp.Sheets(0).VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.None)
            ' A scale index of -1 is passed through unchanged to CreateBasicInfoXMLForReport.
            PerformSpreadDoDragDrop(Me.atd, sp, atd.power.Results.FormID(atd.com.m_TestTypeId), atd.power.Results.FormID(atd.com.m_TestTypeId), -1)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Starts a drag of the spread after recording it through UpdateDragDropEventItems. It returns
    ''' True only when that call succeeds and the drag has been started, and False when the update
    ''' refuses or any step throws.
    ''' </summary>
    Friend Function PerformSpreadDoDragDrop(ByVal atd As ActiveTestData, ByVal sp As FarPoint.Win.Spread.FpSpread, ByVal SpreadID As String, ByVal ReportID As String, ByVal ScaleIndex As Integer) As Boolean
        Try
            ' The wait cursor covers the reference setup and the XML build. Every exit path below
            ' resets it.
            Cursor.Current = Cursors.WaitCursor
            ' The drag payload is just this key string. Its time part follows the current
            ' culture's short time format.
            Dim doData As String = "EmaxChart_" & Now.ToShortTimeString
            ' The reference record is filled from atd.com, so it describes the test currently
            ' loaded in atd rather than anything in sp.
            Dim refType As New methodInterfaceObjects.BelmemexRefType

            refType.ObjectID = SpreadID
            refType.SiteID = atd.com.m_AssetOrgSite
            refType.AssetUUID = atd.com.m_AssetUUID
            refType.TestTypeID = atd.com.m_TestTypeId
            refType.GMTEvent = atd.com.m_GMTTestDateTime
            refType.SectionID = atd.com.m_BelmemexAssetSectionId
            ' ComponentID, ObjectType and DisplayEventType are fixed literals for every spread
            ' dragged through this function.
            refType.ComponentID = "2"
            refType.ObjectType = "spread"
            refType.DisplayEventType = "300000"
            refType.TestName = atd.com.m_TestName
            refType.SectionName = atd.com.m_BelmemexAssetSectionName
            ' CInt needs ReportID to be a numeric string. A non-numeric ID throws, is reported
            ' below, and the function returns False without starting a drag.
            Dim ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, CInt(ReportID), ScaleIndex)
            ' A False result from UpdateDragDropEventItems skips the drag and falls through to the
            ' cursor reset. The function then returns VB's default of False.
            If FormControlSharedMethods.UpdateDragDropEventItems(atd, "spread", sp, refType, ds, doData) Then
                ' The cursor is reset before DoDragDrop, so the wait cursor does not stay up
                ' during the drag, which does not return until the drop finishes.
                Cursor.Current = Cursors.Default
                Me.DoDragDrop(doData, DragDropEffects.All)
                Return True
            End If
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            ' Errors are shown to the user instead of being rethrown, so callers see only the
            ' False result.
            MessageBox.Show(ex.Message)
        End Try
        ' Reached on both the refused path and the exception path, and the function then ends with
        ' its default False.
        Cursor.Current = Cursors.Default
    End Function

    ''' <summary>
    ''' Maps atd.power.PhaseConfiguration to a translated label. The PHASE_TO_GROUND case carries
    ''' the "120 Degree" suffix, while PHASE_TO_GROUND_OTHER gets its own label.
    ''' </summary>
    Private Function getStrPhaseConfig() As String
        Try
            Select Case atd.power.PhaseConfiguration
                Case PhaseConfig.PHASE_TO_GROUND
                    Return MultiLang.Translate("Phase to Ground - 120 Degree")
                Case PhaseConfig.PHASE_TO_PHASE
                    Return MultiLang.Translate("Phase to Phase")
                Case PhaseConfig.PHASE_TO_PHASE_PH1_MISSING
                    Return MultiLang.Translate("Phase to Phase - Missing Phase 1")
                Case PhaseConfig.PHASE_TO_PHASE_PH2_MISSING
                    Return MultiLang.Translate("Phase to Phase - Missing Phase 2")
                Case PhaseConfig.PHASE_TO_PHASE_PH3_MISSING
                    Return MultiLang.Translate("Phase to Phase - Missing Phase 3")
                Case PhaseConfig.PHASE_TO_GROUND_OTHER '#8498
                    Return MultiLang.Translate("Phase to Ground - Other")
                ' Any configuration value not listed above yields the translated "Not Defined"
                ' rather than an empty string.
                Case Else
                    Return MultiLang.Translate("Not Defined")
            End Select
        Catch ex As System.Exception
            ' An exception, for instance from reading atd.power when it is Nothing, gives an empty
            ' string, which the sequence grid then shows as a blank cell.
            Return ""

        End Try
    End Function

    ''' <summary>
    ''' Gives the rotation label from the sign of PhaseRotationSeq. For example, -1 gives "Counter
    ''' Clockwise", while 0 or 1 give "Clockwise".
    ''' </summary>
    Private Function getStrPhaseRotation() As String
        Try
            If atd.power.PhaseRotationSeq < 0 Then
                Return MultiLang.Translate("Counter Clockwise")
            Else
                Return MultiLang.Translate("Clockwise")
            End If
        Catch ex As System.Exception
            ' A failure while reading atd.power returns an empty string instead of a rotation
            ' label.
            Return ""
        End Try
    End Function

End Class
