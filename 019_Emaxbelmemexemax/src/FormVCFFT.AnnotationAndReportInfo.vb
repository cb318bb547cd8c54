' Drives the FFT form's display controls and report metadata. It enables the per-group and
' per-phase toggle buttons from checkbox states, and it clears cursor-table columns and chart
' labels. It fills the ReportInfo, chart-info and GraphInfo tables of the shared chart dataset,
' and it switches between linear and DB plots. PlotMode holds the current mode; the option
' handlers and UpdateGraphInfo read it. A mode switch replots, refreshes the cursor grid, resets
' the scale choice and rewrites the grid's value rows from the nine chart series. The report,
' graph, grid and cursor methods catch and discard any exception.
Imports Emax.belmemex.emax.calculations
Imports ZenroLin.belmemex.emax
Imports belmemex.util
Imports System.Runtime.InteropServices
Partial Public Class FormVCFFT
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    ''' <summary>
    ''' cLineChart_VLine is the marker series that MoveCursor shifts along X. The nine I/V series
    ''' are read point by point in ConvertTablesAndLabels, in grid-row order from I1 in row 2 to V13
    ''' in row 10.
    ''' </summary>
    Private cLineChart_VLine, _
                cLine_I1, cLine_I2, cLine_I3, _
                cLine_V1, cLine_V2, cLine_V3, _
                cLine_V12, cLine_V23, cLine_V13 As C1.Win.C1Chart.ChartDataSeries

    ''' <summary>
    ''' Runs in two passes: the first sets the toggle pair for the checkbox's group (currents, phase
    ''' voltages, line voltages), the second sets the pair for its phase. A name outside the nine
    ''' checkboxes leaves at the first Case Else, so no buttons change.
    ''' </summary>
    Private Sub cmdButtonDisplay(ByVal name As String)
        Dim ONOFFCount As Integer
        Dim OnText As String = MultiLang.Translate("On")
        Select Case name
            Case "chkI1", "chkI2", "chkI3"
                ' A checked box counts as -1 in this sum, so -3 means all three are on and 0 means
                ' none. With all on, only Off stays enabled; with none on, only On stays enabled;
                ' a mix enables both.
                ONOFFCount = Val(chkI1.Checked) + Val(chkI2.Checked) + _
                                Val(chkI3.Checked)
                If ONOFFCount = -3 Then
                    cmdToggleIOff.Enabled = True
                    cmdToggleIOn.Enabled = False
                ElseIf ONOFFCount = 0 Then
                    cmdToggleIOff.Enabled = False
                    cmdToggleIOn.Enabled = True
                Else
                    cmdToggleIOff.Enabled = True
                    cmdToggleIOn.Enabled = True
                End If
            Case "chkV1", "chkV2", "chkV3"
                ONOFFCount = Val(chkV1.Checked) + Val(chkV2.Checked) + _
                                Val(chkV3.Checked)
                If ONOFFCount = -3 Then
                    cmdToggleVOff.Enabled = True
                    cmdToggleVOn.Enabled = False
                ElseIf ONOFFCount = 0 Then
                    cmdToggleVOff.Enabled = False
                    cmdToggleVOn.Enabled = True
                Else
                    cmdToggleVOff.Enabled = True
                    cmdToggleVOn.Enabled = True
                End If
            Case "chkV12", "chkV23", "chkV13"
                ONOFFCount = Val(chkV12.Checked) + Val(chkV23.Checked) + _
                                Val(chkV13.Checked)
                If ONOFFCount = -3 Then
                    cmdToggleVVOff.Enabled = True
                    cmdToggleVVOn.Enabled = False
                ElseIf ONOFFCount = 0 Then
                    cmdToggleVVOff.Enabled = False
                    cmdToggleVVOn.Enabled = True
                Else
                    cmdToggleVVOff.Enabled = True
                    cmdToggleVVOn.Enabled = True
                End If
            Case Else
                Exit Sub
        End Select
        OnText = MultiLang.Translate("On")
        Select Case name
            ' Phase grouping pairs each current with its phase voltage and one line voltage: phase
            ' 1 is I1, V1 and V12, phase 2 is I2, V2 and V23, phase 3 is I3, V3 and V13.
            Case "chkI1", "chkV1", "chkV12"
                ONOFFCount = Val(chkI1.Checked) + Val(chkV1.Checked) + _
                                Val(chkV12.Checked)
                If ONOFFCount = -3 Then
                    cmdTogglePhase1Off.Enabled = True
                    cmdTogglePhase1On.Enabled = False
                ElseIf ONOFFCount = 0 Then
                    cmdTogglePhase1Off.Enabled = False
                    cmdTogglePhase1On.Enabled = True
                Else
                    cmdTogglePhase1Off.Enabled = True
                    cmdTogglePhase1On.Enabled = True
                End If
            Case "chkI2", "chkV2", "chkV23"
                ONOFFCount = Val(chkI2.Checked) + Val(chkV2.Checked) + _
                                Val(chkV23.Checked)
                If ONOFFCount = -3 Then
                    cmdTogglePhase2Off.Enabled = True
                    cmdTogglePhase2On.Enabled = False
                ElseIf ONOFFCount = 0 Then
                    cmdTogglePhase2Off.Enabled = False
                    cmdTogglePhase2On.Enabled = True
                Else
                    cmdTogglePhase2Off.Enabled = True
                    cmdTogglePhase2On.Enabled = True
                End If
            Case "chkI3", "chkV3", "chkV13"
                ONOFFCount = Val(chkI3.Checked) + Val(chkV3.Checked) + _
                                Val(chkV13.Checked)
                If ONOFFCount = -3 Then
                    cmdTogglePhase3Off.Enabled = True
                    cmdTogglePhase3On.Enabled = False
                ElseIf ONOFFCount = 0 Then
                    cmdTogglePhase3Off.Enabled = False
                    cmdTogglePhase3On.Enabled = True
                Else
                    cmdTogglePhase3Off.Enabled = True
                    cmdTogglePhase3On.Enabled = True
                End If
            Case Else
                Exit Sub
        End Select
    End Sub
    ''' <summary>
    ''' The three add buttons and three clear buttons map to the two flags: tables only, labels
    ''' only, or both.
    ''' </summary>
    Private Sub cmdAddTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddTables.Click
        AddTableLabel(True, False)
    End Sub
    Private Sub cmdAddLabels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddLabels.Click
        AddTableLabel(False, True)
    End Sub
    Private Sub cmdAddBoth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddBoth.Click
        AddTableLabel(True, True)
    End Sub
    Private Sub cmdClearLabels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearLabels.Click
        ClearTableLabel(False, True)
    End Sub
    Private Sub cmdClearTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearTables.Click
        ClearTableLabel(True, False)
    End Sub
    Private Sub cmdClearBoth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearBoth.Click
        ClearTableLabel(True, True)
    End Sub
    Private Sub ClearTableLabel(ByVal ClearTable As Boolean, _
                                ByVal ClearLabel As Boolean)
        Dim i As Integer, N As Short
        ' A value of -1 is treated as "no series in use", so nothing is cleared.
        If firstAvailableSeries = -1 Then
            Exit Sub
        End If
        If ClearTable Then
            With GridCursor.ActiveSheet.Columns
                N = .Count
                ' Only columns from index 2 onward are removed. With 5 columns, Remove(2, 3) drops
                ' columns 2 to 4, and a sheet with just the two fixed columns is left alone.
                If N - 2 <> 0 Then
                    .Remove(2, N - 2) '0 and 1 absolute based columns
                End If
            End With
        End If
        If ClearLabel Then
            With chart.ChartLabels.LabelsCollection
                N = .Count
                ' Labels are removed from the last index down, so each RemoveAt index is still
                ' valid after the earlier removals.
                For i = N - 1 To 0 Step -1
                    .RemoveAt(i)
                Next
            End With
        End If
    End Sub
    ''' <summary>
    ''' Appends seven Name/Display_Name/Value rows to the ReportInfo table. Each display name comes
    ''' from the first row of the DataAnalysis_Header table in the report label definitions.
    ''' Existing rows are not checked, so each call adds another set. If an exception occurs, the
    ''' rows added before it stay in the table.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim dt As DataTable
            Dim dtr As DataRow
            Dim dsRpt As DataSet

            dt = atd.power.vc_FFT.dsChartXML.Tables("ReportInfo")
            dsRpt = Report.getReportLabelDef

            dtr = dt.NewRow()
            dtr("Name") = "Title"
            dtr("Display_Name") = dsRpt.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            Dim shortTitle As String = ReportTitle.Generate(assemblyLocation, atd.power.vc_FFT.FormID(atd.com.m_TestTypeId), "ShortTitle")
            ' Combines the short title with asset and test time. For example, asset "Pump 4" gives
            ' "<short title> (Pump 4 - <test time>)".
            dtr("Value") = shortTitle + " (" + atd.com.m_AssetName + " - " + atd.com.m_GMTDisplayTestDateTime + ")"
            dt.Rows.Add(dtr)

            dtr = dt.NewRow()
            dtr("Name") = "TestName"
            dtr("Display_Name") = dsRpt.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            dtr("Value") = ReportTitle.Generate(assemblyLocation, atd.power.vc_FFT.FormID(atd.com.m_TestTypeId), "FullTitle")

            dt.Rows.Add(dtr)

            dtr = dt.NewRow()
            dtr("Name") = "Reporter"
            dtr("Display_Name") = dsRpt.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            dtr("Value") = atd.com.m_AgentName
            dt.Rows.Add(dtr)

            dtr = dt.NewRow()
            dtr("Name") = "CreatedDate"
            dtr("Display_Name") = dsRpt.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            ' The created date is the current local date as month/day/year, not the test date
            ' stored below.
            dtr("Value") = Format(Now(), "MM/dd/yyyy")
            dt.Rows.Add(dtr)

            dtr = dt.NewRow()
            dtr("Name") = "TestDate"
            dtr("Display_Name") = dsRpt.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            dtr("Value") = atd.com.m_GMTDisplayTestDateTime
            dt.Rows.Add(dtr)

            dtr = dt.NewRow()
            dtr("Name") = "AssetName"
            dtr("Display_Name") = dsRpt.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            dtr("Value") = atd.com.m_AssetName
            dt.Rows.Add(dtr)

            dtr = dt.NewRow()
            dtr("Name") = "AssetLocation"
            dtr("Display_Name") = dsRpt.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            dtr("Value") = atd.com.m_AssetLocation
            dt.Rows.Add(dtr)

        Catch ex As Exception
        End Try
    End Sub
    Private Sub AddChartInfo()
        Try
            _chartingRef.AddChartInfo(atd.power.vc_FFT.dsChartXML, _
                                     lblProbeSetting.Text, _
                                     lblValProbeSetting.Text, _
                                     "", True)
            ' A health level ID other than -1 adds the health name together with the health colour
            ' and a False flag. For -1, the raw ID is written with a True flag and no colour.
            If (atd.com.m_HealthLevelID <> -1) Then
                _chartingRef.AddChartInfo(atd.power.vc_FFT.dsChartXML, _
                                     MultiLang.Translate("Health Level"), _
                                     ConditionCodeControl1.HealthName, _
                                     "", False, atd.com.m_HealthColor)
            Else
                _chartingRef.AddChartInfo(atd.power.vc_FFT.dsChartXML, _
                                     MultiLang.Translate("Health Level"), _
                                     ConditionCodeControl1.HealthLevelID, _
                                     "", True)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub AddGraphInfo()
        Try
            Dim dt As DataTable
            Dim dtr As DataRow
            Dim dsRpt As DataSet

            ' Adds one GraphInfo row whose Displayed_Data and Scale are blank. UpdateGraphInfo
            ' later fills them into row 0, so this must run first; otherwise the row access fails
            ' and the error is swallowed.
            dt = atd.power.vc_FFT.dsChartXML.Tables("GraphInfo")
            dsRpt = Report.getReportLabelDef

            dtr = dt.NewRow()
            dtr("ShowGraph") = "True"
            dtr("Name") = "Voltage and Current FFT"
            dtr("Type") = "XYPlot"
            dtr("Displayed_Data") = ""
            dtr("Scale_Display_Name") = dsRpt.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            dtr("Scale") = ""
            dt.Rows.Add(dtr)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub UpdateGraphInfo()
        Try
            Dim dt As DataTable
            dt = atd.power.vc_FFT.dsChartXML.Tables("GraphInfo")
            ' Only mode 1 is written as "Linear"; any other PlotMode value is written as "DB".
            If PlotMode = 1 Then
                dt.Rows(0).Item("Displayed_Data") = "Linear"
            Else
                dt.Rows(0).Item("Displayed_Data") = "DB"
            End If
            ' Scale index 0 is stored as an empty string; any other choice stores the selected
            ' item itself.
            If cboScale.SelectedIndex = 0 Then
                dt.Rows(0).Item("Scale") = ""
            Else
                dt.Rows(0).Item("Scale") = cboScale.SelectedItem
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub optLinear_Checked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLinear.CheckedChanged
        ' CheckedChanged fires on uncheck as well as check. The guard skips the uncheck event and
        ' any event that arrives while the plot is already linear, so the chart is not replotted
        ' twice.
        If PlotMode = 1 Or optLinear.Checked = False Then
            Exit Sub
        End If
        SelectOptLinear()
        ConvertTablesAndLabels()
    End Sub
    Private Sub SelectOptLinear()
        VCFFTChartPlotting.ConvertAndPlotLinear(atd, chart)
        PlotMode = 1
        UpdateCursorGrid()
        ' Switching mode resets the scale combo to its first entry, which UpdateGraphInfo records
        ' as an empty scale.
        cboScale.SelectedIndex = 0
    End Sub
    Private Sub optDB_Checked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDB.CheckedChanged
        ' Same guard as the linear handler, with mode 2 for DB.
        If PlotMode = 2 Or optDB.Checked = False Then
            Exit Sub
        End If
        ' The DB plot is drawn first, then the FFT data is recalculated, and only then are the
        ' grid values rewritten from the series.
        SelectOptDB()
        'This recalculates the data...
        Dim pwr As New Power(_refs, atd)
        pwr.Calc_vc_FFT()
        ConvertTablesAndLabels()
    End Sub

    Private Sub SelectOptDB()
        VCFFTChartPlotting.ConvertAndPlotDB(atd, chart)
        PlotMode = 2
        UpdateCursorGrid()
        cboScale.SelectedIndex = 0
    End Sub

    Private Sub ConvertTablesAndLabels()
        Dim i As Integer, Col As Short
        Dim fp As FarPoint.Win.Spread.SheetView
        Try
            fp = GridCursor.ActiveSheet
            ' Row 0 of each cursor column holds, in its Tag, the series point index that column
            ' shows. Rows 2 to 10 receive that point's Y from the nine series. "#.00" prints
            ' 3.14159 as "3.14" and 0.5 as ".50", with no leading zero.
            For Col = 2 To fp.ColumnCount - 1 'in FP, cols start at 0
                i = CInt(fp.Cells(0, Col).Tag)
                fp.Cells(2, Col).Text = Format(cLine_I1.Y(i), "#.00")
                fp.Cells(3, Col).Text = Format(cLine_I2.Y(i), "#.00")
                fp.Cells(4, Col).Text = Format(cLine_I3.Y(i), "#.00")
                fp.Cells(5, Col).Text = Format(cLine_V1.Y(i), "#.00")
                fp.Cells(6, Col).Text = Format(cLine_V2.Y(i), "#.00")
                fp.Cells(7, Col).Text = Format(cLine_V3.Y(i), "#.00")
                fp.Cells(8, Col).Text = Format(cLine_V12.Y(i), "#.00")
                fp.Cells(9, Col).Text = Format(cLine_V23.Y(i), "#.00")
                fp.Cells(10, Col).Text = Format(cLine_V13.Y(i), "#.00")
            Next Col
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLeft.Click
        MoveCursor("left")
    End Sub
    Private Sub cmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRight.Click
        MoveCursor("right")
    End Sub
    Private Sub MoveCursor(ByVal Direction As String)
        Dim ByPeriod As Short
        Try
            ' Direction is compared in lower case, so "Left" and "left" behave alike. "up" and
            ' "down" move nothing but still refresh the grid below.
            Select Case Direction.ToLower
                Case "up"
                Case "down"
                Case "left"
                    ByPeriod = -1 'One Period to Left
                    ' The marker shifts by -1 or 1 along the X axis of the primary chart group,
                    ' and the grid is then updated to the new position.
                    _chartingRef.MoveMarkerBy(chart, cLineChart_VLine, atd.power.vc_FFT.chGroup_Prm, "X", ByPeriod)
                Case "right"
                    ByPeriod = 1 'One Period to right
                    _chartingRef.MoveMarkerBy(chart, cLineChart_VLine, atd.power.vc_FFT.chGroup_Prm, "X", ByPeriod)
            End Select
            UpdateCursorGrid()
        Catch ex As Exception
        End Try
    End Sub
End Class
