' Fills the power-test results page from two sources: template batch data in _dsAATemplateData and
' measured values in atd.com.vType. AddReportInfo and AddChartInfo append header and chart-info
' rows to atd.power.Results.dsChartXML. FillResultspage picks which grids to fill and show based
' on the test type. Each grid cell goes through FillCellFromAABatchData, which looks up a
' measurement-location type id in the AABatchData table and sets the cell's type, text and
' colours. Cells passed "-1" get only default formatting; they then receive a vType value and copy
' their left neighbour's format. _dsAATemplateData must be loaded before any fill that passes a
' non-negative id, because only those calls read its table.
Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread
Imports ZenroLin.belmemex.emax
Imports belmemex.util.MultiLang
Imports belmemex.util

Imports belmemex.util.General
Imports belmemex.util.sql
Imports belmemex.util.wmi


Partial Public Class FormPowerResults
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    ''' <summary>
    ''' Template batch data. Rows of its AABatchData table are matched on belmemex_mloc_type_id and
    ''' supply data_status, data_value, Precision, display_label and display_color for each grid
    ''' cell.
    ''' </summary>
    Private _dsAATemplateData As DataSet

    ''' <summary>
    ''' In power-calc-only mode FillResultspage blanks several cells of this sheet after the voltage
    ''' grid has been filled.
    ''' </summary>
    Friend WithEvents gridVoltage_Sheet1 As SheetView
    ''' <summary>
    ''' Its text becomes the label of the first row that AddChartInfo writes.
    ''' </summary>
    Friend WithEvents lblProbeSetting As System.Windows.Forms.Label

    ''' <summary>
    ''' Appends seven Name/Display_Name/Value rows to the ReportInfo table. Each Display_Name is
    ''' read from the column of the same name in the first DataAnalysis_Header row of the report
    ''' label definitions. Exceptions are swallowed, so a missing table or column keeps the rows
    ''' already added and silently skips the rest.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim dt = atd.power.Results.dsChartXML.Tables("ReportInfo")
            Dim dr As DataRow
            Dim _dsLabelDefs As DataSet = Me._Report.getReportLabelDef
            dr = dt.NewRow
            dr("Name") = "Title"
            dr("Display_Name") = _dsLabelDefs.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            ' The short title is looked up through atd.power.Results.FormID, as is the full
            ' title below.
            Dim shortTitle = ReportTitle.Generate(Me.assemblyLocation, atd.power.Results.FormID(atd.com.m_TestTypeId), "ShortTitle")
            ' The title combines the short title, asset name and GMT test time as "ShortTitle
            ' (Asset - TestTime)". For example, "S", "A" and "T" give "S (A - T)".
            dr("Value") = shortTitle & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "TestName"
            dr("Display_Name") = _dsLabelDefs.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            ' The same title generator is called with "FullTitle", so Title and TestName differ
            ' only in which title key is requested.
            dr("Value") = ReportTitle.Generate(Me.assemblyLocation, atd.power.Results.FormID(atd.com.m_TestTypeId), "FullTitle")
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "Reporter"
            dr("Display_Name") = _dsLabelDefs.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            dr("Value") = atd.com.m_AgentName
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "CreatedDate"
            dr("Display_Name") = _dsLabelDefs.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            ' The report creation date is the local date at the moment this runs, formatted
            ' month/day/year. It is not the test date, which the TestDate row below takes from the
            ' GMT display string.
            dr("Value") = Format(Now, "MM/dd/yyyy")
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "TestDate"
            dr("Display_Name") = _dsLabelDefs.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            dr("Value") = atd.com.m_GMTDisplayTestDateTime
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "AssetName"
            dr("Display_Name") = _dsLabelDefs.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            dr("Value") = atd.com.m_AssetName
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "AssetLocation"
            dr("Display_Name") = _dsLabelDefs.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            dr("Value") = atd.com.m_AssetLocation
            dt.Rows.Add(dr)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds two chart-info rows, the probe setting and the health level. Any exception is
    ''' swallowed, so a failure in the first row also drops the second.
    ''' </summary>
    Private Sub AddChartInfo()
        Try
            With atd.power.Results
                Me._charting.AddChartInfo(.dsChartXML, Me.lblProbeSetting.Text, Me.lblValProbeSetting.Text, "", True)
            End With
            ' A m_HealthLevelID of -1 takes the else branch, which writes the control's
            ' HealthLevelID value with no colour argument. Any other id writes the health name and
            ' atd.com.m_HealthColor. The two branches also pass different boolean flags.
            If atd.com.m_HealthLevelID <> -1 Then
                Me._charting.AddChartInfo(atd.power.Results.dsChartXML, Translate("Health Level"), Me.ConditionCodeControl1.HealthName, "", False, atd.com.m_HealthColor)
            Else

                Me._charting.AddChartInfo(atd.power.Results.dsChartXML, Translate("Health Level"), Me.ConditionCodeControl1.HealthLevelID, "", True)
            End If

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' is_rerun is only passed on to FillEfficiencyGrid. The fill methods rethrow, so the first
    ''' grid that fails stops all later fills, including the current and power grids, and its
    ''' message is shown to the user.
    ''' </summary>
    Private Sub FillResultspage(Optional ByVal is_rerun As Boolean = True)
        Try

            FillVoltageGrid() 'this grid is filled once
            ' In calc-only mode the impedance, efficiency and sequence grids are hidden. Voltage
            ' cells (7,3), (7,4), (8,0), (8,1), (8,2) and (8,4) have their text and borders
            ' cleared. This removes, among others, the values FillVoltageGrid just wrote for ids
            ' 33, 44 and 43.
            If atd.com.m_TestTypeId = BelmemexTestTypes.ManualResults_PowerCalcOnly Then
                gridEfficiency.Visible = False
                gridImpedence.Visible = False
                gridSequence.Visible = False

                With gridVoltage_Sheet1
                    .Cells(7, 3).Value = ""
                    .Cells(7, 3).ResetBorder()
                    .Cells(7, 4).Value = ""
                    .Cells(7, 4).ResetBorder()
                    .Cells(8, 0).Value = ""
                    .Cells(8, 0).ResetBorder()
                    .Cells(8, 1).Value = ""
                    .Cells(8, 1).ResetBorder()
                    .Cells(8, 2).Value = ""
                    .Cells(8, 2).ResetBorder()
                    .Cells(8, 4).Value = ""
                    .Cells(8, 4).ResetBorder()
                End With
            Else
                ' The voltage grid is filled a second time here. FillVoltageGrid rewrites the same
                ' cells from the same sources, so the repeat produces the same content.
                FillVoltageGrid() 'this grid is filled once
                FillImpedenceGrid() 'this grid is filled once
                FillEfficiencyGrid(is_rerun)
                FillSequenceGrid()
                gridEfficiency.Visible = True
                gridImpedence.Visible = True
                gridSequence.Visible = True
            End If
            FillCurrentGrid()
            FillPowerGrid()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Formats one cell from the batch-data row whose belmemex_mloc_type_id matches. Only the first
    ''' matching row is used. Whatever the path, the cell ends up centred with a font, back colour
    ''' and fore colour. Starting values are a white background, black regular text, and the text
    ''' left unchanged when the id is negative.
    ''' </summary>
    Private Sub FillCellFromAABatchData(ByVal incoming_cell As Cell, ByVal belmemex_mloc_type_id As String, Optional ByVal default_decimal_point As Byte = 2)
        Dim backColorBit As Integer = convertRGBStringToInteger("255,255,255")
        Dim foreColor As Color = Color.Black
        Dim isBold As Boolean
        ' Val reads the leading number of the id, so "-1" skips the lookup entirely while "87"
        ' queries the table. A row with a null data_status is treated like no match.
        If Val(belmemex_mloc_type_id) >= 0 Then
            'variables
            Dim related_configured_data() As DataRow
            Dim data_status As String

            'get the related value from template batch data
            related_configured_data = _dsAATemplateData.Tables("AABatchData").Select("belmemex_mloc_type_id='" & belmemex_mloc_type_id & "'")
            'if there is actually a value
            If related_configured_data.Length > 0 AndAlso related_configured_data(0).Item("data_status") IsNot DBNull.Value Then
                ' Status 0 makes a number cell, status 1 a text cell showing display_label, and
                ' any other status an empty cell.
                data_status = related_configured_data(0)("data_status")

                'perform suitable action depending on the data_status (0 = numeric data, 1 = Text Data, 2 = ?)
                Select Case data_status
                    Case 0
                        'create a number cell
                        Dim _ctNumberFmt As New FarPoint.Win.Spread.CellType.NumberCellType
                        incoming_cell.Text = related_configured_data(0)("data_value")
                        ' The number of decimals comes from the row's Precision column. For
                        ' example, a Precision of 3 shows a data_value of 1.5 as 1.500.
                        _ctNumberFmt.DecimalPlaces = related_configured_data(0)("Precision")
                        incoming_cell.CellType = _ctNumberFmt

                    Case 1
                        incoming_cell.CellType = New FarPoint.Win.Spread.CellType.TextCellType
                        incoming_cell.Text = related_configured_data(0)("display_label")
                    Case Else
                        incoming_cell.Text = ""
                End Select

                ' display_color is an "R,G,B" string converted to an integer for
                ' ColorTranslator.FromWin32. A result of 255, which FromWin32 renders as pure red,
                ' switches the text to bold white.
                backColorBit = convertRGBStringToInteger(related_configured_data(0)("display_color"))
                If backColorBit = 255 Then
                    foreColor = Color.White
                    isBold = True
                End If
                ' The matched AABatchData row stays on the cell as its Tag.
                incoming_cell.Tag = related_configured_data(0)
            Else
                ' With no matching row, or a null data_status, the text is cleared and the cell
                ' keeps the default white background and black regular font.
                incoming_cell.Text = ""
            End If
        End If

        'set the cell fonts and back colors
        If isBold = False Then
            incoming_cell.Font = New Font(_defFont, FontStyle.Regular)
        Else
            incoming_cell.Font = New Font(_defFont, FontStyle.Bold)
        End If
        incoming_cell.HorizontalAlignment = CellHorizontalAlignment.Center
        ' These assignments run on every path, so refilling a cell resets any colour or bold style
        ' left from an earlier fill.
        incoming_cell.BackColor = ColorTranslator.FromWin32(backColorBit)
        incoming_cell.ForeColor = foreColor
    End Sub

    ''' <summary>
    ''' Fills the voltage grid. Rows 3 to 8 hold line-to-line values, row 9 is skipped, and rows 10
    ''' to 14 hold line-to-neutral values. Column 1 and columns 3 and 4 come from batch-data ids,
    ''' and column 2 holds the measured vType value. Errors are rethrown to FillResultspage.
    ''' </summary>
    Private Sub FillVoltageGrid()
        Dim cells As Cells
        Try
            With gridVoltage
                cells = .ActiveSheet.Cells

                Dim stringFormat As New FarPoint.Win.Spread.CellType.NumberCellType
                stringFormat.DecimalPlaces = 2


                Dim rowi As Integer
                Dim colj As Integer

                rowi = 3
                colj = 1
                FillCellFromAABatchData(cells(rowi, colj), "87")

                colj = 2
                ' The cell is first reset to default formatting with "-1", then given the measured
                ' value. It then takes the format of column 1 through copyLeftCellFormat, so
                ' column 2 uses the same cell type and colours as the template cell beside it.
                FillCellFromAABatchData(cells(rowi, colj), "-1")
                cells(rowi, colj).Text = atd.com.vType.VoltLtLTotRMS1_1
                copyLeftCellFormat(cells, rowi, colj)

                colj = 3
                FillCellFromAABatchData(cells(rowi, colj), "85")

                colj = 4
                FillCellFromAABatchData(cells(rowi, colj), "86")

                rowi = 4
                colj = 1
                FillCellFromAABatchData(cells(rowi, colj), "156")

                colj = 2
                FillCellFromAABatchData(cells(rowi, colj), "-1")
                cells(rowi, colj).Text = atd.com.vType.VoltLtLTotRMS2_5
                copyLeftCellFormat(cells, rowi, colj)

                colj = 3
                FillCellFromAABatchData(cells(rowi, colj), "154")

                colj = 4
                FillCellFromAABatchData(cells(rowi, colj), "158")


                rowi = 5
                colj = 1
                FillCellFromAABatchData(cells(rowi, colj), "155")

                colj = 2
                FillCellFromAABatchData(cells(rowi, colj), "-1")
                cells(rowi, colj).Text = atd.com.vType.VoltLtLTotRMS3_9
                copyLeftCellFormat(cells, rowi, colj)

                colj = 3
                FillCellFromAABatchData(cells(rowi, colj), "153")

                colj = 4
                FillCellFromAABatchData(cells(rowi, colj), "157")

                rowi = 6
                colj = 1
                FillCellFromAABatchData(cells(rowi, colj), "9")

                colj = 2
                FillCellFromAABatchData(cells(rowi, colj), "-1")
                ' The average rows (6 and 13) fill only columns 1 and 2. Columns 3 and 4 keep
                ' whatever they already held.
                cells(rowi, colj).Text = atd.com.vType.VoltLtLTotRMSavg_102
                copyLeftCellFormat(cells, rowi, colj)

                ' Row 7 leaves column 3 untouched and row 8 fills only columns 1 and 4. These are
                ' the cells FillResultspage blanks in calc-only mode.
                rowi = 7
                colj = 1
                FillCellFromAABatchData(cells(rowi, colj), "82")

                colj = 2
                FillCellFromAABatchData(cells(rowi, colj), "-1")
                cells(rowi, colj).Text = atd.com.vType.VoltLtLTotRMSImbal_103
                copyLeftCellFormat(cells, rowi, colj)

                colj = 4
                FillCellFromAABatchData(cells(rowi, colj), "33")


                rowi = 8
                colj = 1
                FillCellFromAABatchData(cells(rowi, colj), "44")

                colj = 4
                FillCellFromAABatchData(cells(rowi, colj), "43")


                ' The line-to-neutral block from row 10 to row 14 mirrors the line-to-line layout
                ' of rows 3 to 7, using different batch-data ids.
                rowi = 10
                colj = 1
                FillCellFromAABatchData(cells(rowi, colj), "79")

                colj = 2
                FillCellFromAABatchData(cells(rowi, colj), "-1")
                cells(rowi, colj).Text = atd.com.vType.VoltLtNTotRMS1_18
                copyLeftCellFormat(cells, rowi, colj)

                colj = 3
                FillCellFromAABatchData(cells(rowi, colj), "78")

                colj = 4
                FillCellFromAABatchData(cells(rowi, colj), "80")

                rowi = 11
                colj = 1
                FillCellFromAABatchData(cells(rowi, colj), "149")

                colj = 2
                FillCellFromAABatchData(cells(rowi, colj), "-1")
                cells(rowi, colj).Text = atd.com.vType.VoltLtNTotRMS2_22
                copyLeftCellFormat(cells, rowi, colj)

                colj = 3
                FillCellFromAABatchData(cells(rowi, colj), "147")

                colj = 4
                FillCellFromAABatchData(cells(rowi, colj), "151")


                rowi = 12
                colj = 1
                FillCellFromAABatchData(cells(rowi, colj), "150")

                colj = 2
                FillCellFromAABatchData(cells(rowi, colj), "-1")
                cells(rowi, colj).Text = atd.com.vType.VoltLtNTotRMS3_26
                copyLeftCellFormat(cells, rowi, colj)

                colj = 3
                FillCellFromAABatchData(cells(rowi, colj), "148")

                colj = 4
                FillCellFromAABatchData(cells(rowi, colj), "152")

                rowi = 13
                colj = 1
                FillCellFromAABatchData(cells(rowi, colj), "8")

                colj = 2
                FillCellFromAABatchData(cells(rowi, colj), "-1")
                cells(rowi, colj).Text = atd.com.vType.VoltLtNTotRMSavg_104
                copyLeftCellFormat(cells, rowi, colj)


                rowi = 14
                colj = 1
                FillCellFromAABatchData(cells(rowi, colj), "81")

                colj = 2
                FillCellFromAABatchData(cells(rowi, colj), "-1")
                cells(rowi, colj).Text = atd.com.vType.VoltLtNTotRMSImbal_105
                copyLeftCellFormat(cells, rowi, colj)

            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Fills the current grid with the same column layout as the voltage grid: batch-data ids in
    ''' columns 1, 3 and 4 and measured values in column 2. Rows 3 to 5 hold the three phases, row 6
    ''' the average, row 7 the imbalance and row 8 the imbalance against full load amps.
    ''' </summary>
    Private Sub FillCurrentGrid()
        Dim cells As Cells
        cells = gridCurrent.ActiveSheet.Cells
        Try
            Dim rowi As Integer
            Dim colj As Integer

            rowi = 3
            colj = 1
            FillCellFromAABatchData(cells(rowi, colj), "16")

            colj = 2
            FillCellFromAABatchData(cells(rowi, colj), "-1")
            cells(rowi, colj).Text = atd.com.vType.CurrentTotRMS1_32
            copyLeftCellFormat(cells, rowi, colj)

            colj = 3
            FillCellFromAABatchData(cells(rowi, colj), "18")

            colj = 4
            FillCellFromAABatchData(cells(rowi, colj), "17")


            rowi = 4
            colj = 1
            FillCellFromAABatchData(cells(rowi, colj), "121")

            colj = 2
            FillCellFromAABatchData(cells(rowi, colj), "-1")
            cells(rowi, colj).Text = atd.com.vType.CurrentTotRMS2_36
            copyLeftCellFormat(cells, rowi, colj)

            colj = 3
            FillCellFromAABatchData(cells(rowi, colj), "125")

            colj = 4
            FillCellFromAABatchData(cells(rowi, colj), "123")

            rowi = 5
            colj = 1
            FillCellFromAABatchData(cells(rowi, colj), "122")

            colj = 2
            FillCellFromAABatchData(cells(rowi, colj), "-1")
            cells(rowi, colj).Text = atd.com.vType.CurrentTotRMS3_40
            copyLeftCellFormat(cells, rowi, colj)

            colj = 3
            FillCellFromAABatchData(cells(rowi, colj), "126")

            colj = 4
            FillCellFromAABatchData(cells(rowi, colj), "124")

            rowi = 6
            colj = 1
            FillCellFromAABatchData(cells(rowi, colj), "6")

            colj = 2
            FillCellFromAABatchData(cells(rowi, colj), "-1")
            cells(rowi, colj).Text = atd.com.vType.CurrentTotRMSavg_44
            copyLeftCellFormat(cells, rowi, colj)


            rowi = 7
            colj = 1
            FillCellFromAABatchData(cells(rowi, colj), "19")
            ' After the batch fill, the cell type is replaced by the one
            ' getCellTypeDefaulNumPlaces returns for 2 places. The column 2 cell in this row then
            ' copies that type through copyLeftCellFormat.
            cells(rowi, colj).CellType = getCellTypeDefaulNumPlaces(cells(rowi, colj), 2)

            colj = 2
            FillCellFromAABatchData(cells(rowi, colj), "-1")
            cells(rowi, colj).Text = atd.com.vType.CurrentTotRMSImbal_106
            copyLeftCellFormat(cells, rowi, colj)

            rowi = 8
            colj = 1
            FillCellFromAABatchData(cells(rowi, colj), "2")

            colj = 2
            FillCellFromAABatchData(cells(rowi, colj), "-1")
            cells(rowi, colj).Text = atd.com.vType.CurrentTotRMSImbalFLA_46
            copyLeftCellFormat(cells, rowi, colj)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Fills the impedance grid. Rows 3 to 5 hold phases 1 to 3, with real, magnitude and angle in
    ''' columns 1 to 3. None of these cells uses a batch-data lookup, so they keep the default white
    ''' formatting. Each one gets its cell type from getCellTypeDefaulNumPlaces with 2 places.
    ''' </summary>
    Private Sub FillImpedenceGrid()
        Try
            Dim cells As Cells = gridImpedence.ActiveSheet.Cells

            Dim rowi As Integer
            Dim colj As Integer

            rowi = 3
            colj = 1
            FillCellFromAABatchData(cells(rowi, colj), "-1")
            cells(rowi, colj).Text = atd.com.vType.ImpReal_Phase1_80
            cells(rowi, colj).CellType = getCellTypeDefaulNumPlaces(cells(rowi, colj), 2)

            colj = 2
            FillCellFromAABatchData(cells(rowi, colj), "-1")
            cells(rowi, colj).Text = atd.com.vType.ImpMag_Phase1_81
            cells(rowi, colj).CellType = getCellTypeDefaulNumPlaces(cells(rowi, colj), 2)

            colj = 3
            FillCellFromAABatchData(cells(rowi, colj), "-1")
            cells(rowi, colj).Text = atd.com.vType.ImpAng_Phase1_82
            cells(rowi, colj).CellType = getCellTypeDefaulNumPlaces(cells(rowi, colj), 2)


            rowi = 4
            colj = 1
            FillCellFromAABatchData(cells(rowi, colj), "-1")
            cells(rowi, colj).Text = atd.com.vType.ImpReal_Phase2_83
            cells(rowi, colj).CellType = getCellTypeDefaulNumPlaces(cells(rowi, colj), 2)

            colj = 2
            FillCellFromAABatchData(cells(rowi, colj), "-1")
            cells(rowi, colj).Text = atd.com.vType.ImpMag_Phase2_84
            cells(rowi, colj).CellType = getCellTypeDefaulNumPlaces(cells(rowi, colj), 2)

            colj = 3
            FillCellFromAABatchData(cells(rowi, colj), "-1")
            cells(rowi, colj).Text = atd.com.vType.ImpAng_Phase2_85
            cells(rowi, colj).CellType = getCellTypeDefaulNumPlaces(cells(rowi, colj), 2)

            rowi = 5
            colj = 1
            FillCellFromAABatchData(cells(rowi, colj), "-1")
            cells(rowi, colj).Text = atd.com.vType.ImpReal_Phase3_86
            cells(rowi, colj).CellType = getCellTypeDefaulNumPlaces(cells(rowi, colj), 2)

            colj = 2
            FillCellFromAABatchData(cells(rowi, colj), "-1")
            cells(rowi, colj).Text = atd.com.vType.ImpMag_Phase3_87
            cells(rowi, colj).CellType = getCellTypeDefaulNumPlaces(cells(rowi, colj), 2)

            colj = 3
            FillCellFromAABatchData(cells(rowi, colj), "-1")
            cells(rowi, colj).Text = atd.com.vType.ImpAng_Phase3_88
            cells(rowi, colj).CellType = getCellTypeDefaulNumPlaces(cells(rowi, colj), 2)

            rowi = 6
            colj = 1
            ' The imbalance cell is formatted from id 59. Its text is replaced by the measured
            ' imbalance only when BelmemexTechTypeId is 9; otherwise the text set by the
            ' batch-data fill remains.
            FillCellFromAABatchData(cells(rowi, colj), "59")
            If atd.power.BelmemexTechTypeId = 9 Then
                cells(rowi, colj).Text = atd.com.vType.ImpedenceImbalance_101
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
End Class
