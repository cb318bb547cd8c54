' Gives a demodulation chart its zoom, peak labelling, rescaling and spreadsheet export, built on
' C1Chart and FarPoint Spread. ChartZoom and DemodCharts each keep a chart helper that is passed
' in and held as Object, and they hand it the axis zooming, centering, label and axis-format work.
' DemodCharts.LoadPeaks rebuilds the band alarm table, labels each peak and colours the alarm
' grid. ChangeScalingToFitDataIntoBestFitView then fits the axes and places the speed and band
' cursors. ExportToExcel copies an asset summary and chart series into a new sheet that is added
' to a given spread.
Imports System.IO
Imports C1.Win.C1Chart
Imports ZenroLin
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports ZenroLin.belmemex.emax

#Region "Core Class"
Namespace charts
    ''' <summary>
    ''' Moves a chart's zoom and its vertical marker together, using the chart helper given to the
    ''' constructor.
    ''' </summary>
    Public Class ChartZoom
#Region "Fields"
        ''' <summary>
        ''' Held as Object, so calls such as ChartZoom and CenterAxisOnPoint are bound at run time,
        ''' and a member the object lacks fails only when it is called.
        ''' </summary>
        Private _chartingRef As Object
#End Region 'Fields

#Region "Constructors"

        Public Sub New(ByRef chartingRef As Object)
            Me._chartingRef = chartingRef
        End Sub

#End Region 'Constructors

#Region "Methods"

        ''' <summary>
        ''' Zooms the X axis to the selected scale, looks up the data point nearest the marker's
        ''' current X, takes that point's X from series 0 of the group, recenters on it and moves
        ''' both marker ends there. Errors are shown to the user and not passed on to the caller.
        ''' </summary>
        Public Sub ZoomInOnCursor(ByRef chart As C1Chart, _
                                     ByVal selectedScaleIndex As Integer, _
                                     ByVal chartGroupIndex As Byte, _
                                     ByVal xPointData As Array, _
                                     ByVal verticalMarkerDataSeries As ChartDataSeries, _
                                     ByVal mode As ZenroLin.belmemex.emax.Mode, _
                                     Optional ByVal horizontalScrollBar As HScrollBar = Nothing)
            Try

                ' Zooming comes first so that the centering below works within the new scale
                ' range.
                Me._chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(chartGroupIndex), selectedScaleIndex, horizontalScrollBar)

                Dim intGroupIndex As Byte = chartGroupIndex
                ' The result is used as an index into series 0 of the chosen group, so xPointData
                ' must be in step with that series' X values.
                Dim singleDataPt As Single = ChartDataPoints.FindPoint(xPointData, verticalMarkerDataSeries.X(0), mode)
                Dim singleCenterXPoint As Single = chart.ChartGroups(intGroupIndex).ChartData.SeriesList(0).X(singleDataPt)

                'this is for placing the cursor, not changing the axis scroll bars
                Me._chartingRef.CenterAxisOnPoint(chart, singleCenterXPoint, intGroupIndex, False)

                ' Both ends get the same X so the two-point marker series stays a vertical line on
                ' the snapped data point.
                With verticalMarkerDataSeries
                    .X(0) = singleCenterXPoint
                    .X(1) = singleCenterXPoint

                End With 'verticalMarkerDataSeries

            Catch ex As Exception
                Debug.DisplayError(ex, "An error occurred while attempting to zoom in on the graph")
            End Try

        End Sub

#End Region 'Methods

#Region "Properties"

#End Region 'Properties

    End Class
End Namespace

''' <summary>
''' Loads band alarm peaks onto a demodulation chart and its alarm grid, and fits the chart's axes
''' and cursors to the data, all through the chart helper given to the constructor.
''' </summary>
Public Class DemodCharts
    'To find the line by peak for demodulation

#Region "Fields"
    Private _chartingRef As Object
#End Region 'Fields

#Region "Constructors"

    Public Sub New(ByRef chartingRef As Object)
        Me._chartingRef = chartingRef
    End Sub

#End Region 'Constructors

#Region "Methods"

    ''' <summary>
    ''' Filters the band alarm rows to the current range, renumbers them, puts one label per band at
    ''' its peak and, if a grid is given, writes each band's amplitude and frequency into its own
    ''' column. Returns False only when rebuilding the table fails.
    ''' </summary>
    Public Function LoadPeaks(ByRef atd As ActiveTestData, _
                                         ByRef chart As C1Chart, _
                                         Optional ByRef GridAlarms As FpSpread = Nothing) As Boolean

        Dim maxAMPLabels As Integer
        Dim pmax As Integer
        Dim pmax_freq As Double
        Dim pmax_ampl As Double
        Dim rowsLabel() As DataRow = Nothing
        Dim GriddmaxAmp As Single
        Dim GridAlertmaxAmp As Single
        ' Multiplies every peak frequency used for label placement and grid text. In RMS speed
        ' mode it becomes 60, so a peak at 2.5 is placed and shown at 150.
        Dim ptlocDivider As Short = 1

        If atd.demod.Spec.Speed_CurrentMode = atd.demod.Spec.SpeedMode_RMS Then
            ptlocDivider = 60
        End If

        ' Labels from an earlier call are removed first so repeated loads do not pile up.
        chart.ChartLabels.LabelsCollection.Clear() 'clear existing labels

        With atd.demod.dsBandAlarms

            Try
                ' Taking a copy keeps the rows being filtered apart from the Tables(0).Clear
                ' below.
                Dim ParMaxTable As DataTable = .Tables("actualTable").Copy

                ' Keeps only bands whose centre frequency is at or below the demod range, in their
                ' stored order.
                Dim pmaxRows() As DataRow = ParMaxTable.Select("centerFreq<=" & atd.demod.Range, "LCOrderSeq ASC")

                'clears table, so new rows can be added
                .Tables(0).Clear()

                ' Rows are imported in sorted order and renumbered from 1, so sequence values 2, 5
                ' and 9 become 1, 2 and 3 with no gaps.
                For i As Integer = 0 To pmaxRows.Length - 1

                    'adds the rows that we have to the table. they should already be selected from the select statement in the select import part of this sub
                    .Tables(0).ImportRow(pmaxRows(i))

                    'the i+1 basically just re-orders them back properly, so they are in the right order

                    .Tables(0).Rows(i)("LCOrderSeq") = i + 1

                Next
                ' If any step above throws, the error is shown and the function returns False.
                rowsLabel = .Tables(0).Select("centerFreq<=" & atd.demod.Range, "LCOrderSeq ASC") 'default order

            Catch ex As Exception
                Debug.DisplayError(ex, "An error occurred while loading the band alarm peaks")
                Return False
            End Try

        End With

        ' The upper bound is the row count minus one. With no matching rows it is -1 and the loop
        ' does not run.
        maxAMPLabels = rowsLabel.GetUpperBound(0)
        For ptloc As Integer = 0 To maxAMPLabels

            ' pmax is 1-based and serves as both the label index and the grid column for this
            ' band.
            pmax = pmax + 1

            ' The plot mode decides whether the linear or the dB peak columns feed the label and
            ' the grid.
            Select Case atd.demod.Spec.PlotMode
                Case atd.demod.Spec.LinearPlot
                    pmax_freq = rowsLabel(ptloc)("PeakFreq")
                    pmax_ampl = rowsLabel(ptloc)("PeakLevel")
                Case atd.demod.Spec.dBPlot
                    pmax_freq = rowsLabel(ptloc)("dBPeakFreq")
                    pmax_ampl = rowsLabel(ptloc)("dBPeakLevel")
            End Select

            ' The label shows the band name and is attached in data coordinates at the scaled peak
            ' frequency and amplitude, placed to the left of the point.
            Me._chartingRef.AddLabel(chart, _
                                    atd.demod.Spec.chGroup_Prm, _
                                    pmax, _
                                    pmax, "x", _
                                    rowsLabel(ptloc)("BandName"), C1.Win.C1Chart.LabelCompassEnum.Left, _
                                     C1.Win.C1Chart.AlignImageEnum.VBottom, _
                                     C1.Win.C1Chart.RotationEnum.Rotate0, _
                                     Color.Blue, False, C1.Win.C1Chart.AttachMethodEnum.DataCoordinate, pmax_freq * ptlocDivider, pmax_ampl)

            ' with the above function, you can add labels to the chart at a spot. makes graph look cleaner


            Dim rGB As Integer = Global.belmemex.util.General.convertRGBStringToInteger("255,255,255") 'white

            ' In dB mode the thresholds are converted with a factor of 20, so they are compared on
            ' the same scale as the dB peak level.
            Select Case atd.demod.Spec.PlotMode
                Case atd.demod.Spec.LinearPlot
                    GriddmaxAmp = rowsLabel(ptloc)("max_amplitude")
                    GridAlertmaxAmp = rowsLabel(ptloc)("alert_max_amplitude")
                Case atd.demod.Spec.dBPlot
                    GriddmaxAmp = VoltageCurrentConversion.ConvertToDecibelVC(rowsLabel(ptloc)("max_amplitude"), 20)
                    GridAlertmaxAmp = VoltageCurrentConversion.ConvertToDecibelVC(rowsLabel(ptloc)("alert_max_amplitude"), 20)
            End Select

            ' Zero means no background colour. Only an exceeded threshold below sets a value that
            ' gets applied.
            rGB = 0 'no color

            If GridAlarms IsNot Nothing Then
                ' Row 5 holds amplitudes and row 6 frequencies, one column per band.
                Dim cell As Cell = GridAlarms.Sheets(0).Cells(5, pmax) '5 is the amp row

                cell.ForeColor = Color.Black
                If cell.Font Is Nothing Then
                    cell.Font = Control.DefaultFont
                End If
                'the font style sets bold, italic, etc.
                cell.Font = New Font(cell.Font, FontStyle.Regular)

                GridAlarms.Sheets(0).Cells(5, pmax).BackColor = Nothing
                ' A threshold of zero turns that check off. The alarm check runs after the alert
                ' check, so with alert 2, alarm 4 and amplitude 5 the alarm colour and white text
                ' win.
                If Not rowsLabel(ptloc)("alert_max_amplitude") = 0 Then
                    If pmax_ampl > GridAlertmaxAmp Then
                        rGB = Global.belmemex.util.General.convertRGBStringToInteger(rowsLabel(ptloc)("alert_color"))
                        cell.ForeColor = Color.Black
                        cell.Font = New Font(cell.Font, FontStyle.Bold)
                    End If
                End If

                If Not rowsLabel(ptloc)("max_amplitude") = 0 Then
                    If pmax_ampl > GriddmaxAmp Then
                        rGB = Global.belmemex.util.General.convertRGBStringToInteger(rowsLabel(ptloc)("alarm_color"))
                        cell.ForeColor = Color.White
                        cell.Font = New Font(cell.Font, FontStyle.Bold)
                    End If
                End If
                ' Shows up to four decimals, so 3.14159 is shown as 3.1416 and 2 as 2.
                GridAlarms.Sheets(0).Cells(5, pmax).Text = Format(pmax_ampl, "0.####")
                GridAlarms.Sheets(0).Cells(6, pmax).Text = Format(pmax_freq * ptlocDivider, "0.####")
                If rGB <> 0 Then
                    ' The stored integer is read as a Win32 colour value, which holds the red,
                    ' green and blue bytes in reverse order.
                    GridAlarms.Sheets(0).Cells(5, pmax).BackColor = ColorTranslator.FromWin32(rGB)
                End If
            End If 'GridAlarms
        Next ptloc

        Return True
    End Function
    'To Change scaling in the cursor to fit the screen
    Public Function ChangeScalingToFitDataIntoBestFitView(ByRef atd As ActiveTestData, _
                                      ByVal chart As C1Chart) As Boolean
        ' Sets both Y axes, either from the data in linear mode or automatically in dB mode. It
        ' then places the speed and band cursor series, resets the zoom to scale 0 and lets
        ' exceptions go to the caller.
        Try
            ' Series 1 and 2 of the primary group are the speed cursor and the band selection
            ' cursor, and series 0 holds the plotted data.
            Dim cds_3 As ChartDataSeries = chart.ChartGroups(atd.demod.Spec.chGroup_Prm).ChartData.SeriesList(1)
            Dim cds_4 As ChartDataSeries = chart.ChartGroups(atd.demod.Spec.chGroup_Prm).ChartData.SeriesList(2)
            Dim cdsc As ChartDataSeriesCollection = chart.ChartGroups(atd.demod.Spec.chGroup_Prm).ChartData.SeriesList
            Dim cdscMag As ChartDataSeriesCollection = chart.ChartGroups(atd.demod.Spec.chGroup_Sec).ChartData.SeriesList
            ' An axis index is the chart group index plus one.
            Dim axParam As Axis = chart.ChartArea.Axes(atd.demod.Spec.chGroup_Prm + 1)
            Dim axMag As Axis = chart.ChartArea.Axes(atd.demod.Spec.chGroup_Sec + 1)

            Dim magMin As Double
            Dim magMax As Double
            ' With no magnitude series, both values stay 0, so only the parameter data sets the
            ' scale.
            If cdscMag.Count > 0 Then
                magMax = cdscMag(0).MaxY
                magMin = cdscMag(0).MinY
            End If
            '---Param's Axis
            If atd.demod.Spec.PlotMode = atd.demod.Spec.LinearPlot Then
                'Linear
                Dim paramMax As Double = cdsc(0).MaxY


                If paramMax < magMax Then ' either Magnitude Max or Parameter Max
                    paramMax = magMax
                End If

                ' The larger of the two maxima plus 10% goes on both axes so the traces share one
                ' scale. A maximum of 8 gives 8.8.
                axParam.Max = paramMax + paramMax * 0.1 '+ 10% 
                axMag.Max = paramMax + paramMax * 0.1
                axParam.Min = 0
                axMag.Min = 0
            Else
                'dB
                axParam.AutoMax = True
                ' In dB mode the chart picks both limits itself, since values can be negative.
                axParam.AutoMin = True
                axMag.AutoMin = True
                axMag.AutoMax = True
            End If

            '---Speed Cursor
            If atd.demod.Spec.spSpeedFq = 0 Then
                ' With no speed frequency the cursor goes to the middle of the range, so a range
                ' of 400 puts it at 200.
                cds_3.X(0) = atd.demod.Range / 2 'current (1x) in middle so 1/2
            Else
                cds_3.X(0) = atd.demod.Spec.spSpeedFq
            End If
            ' Both ends share one X and span the data's full Y range, which draws a vertical line.
            cds_3.X(1) = CSng(cds_3.X(0))
            cds_3.Y(0) = CSng(cdsc(0).MinY)
            cds_3.Y(1) = CSng(cdsc(0).MaxY)

            '---Band Selection Cursor      
            cds_4.X(0) = CSng(cdsc(0).MinX)
            cds_4.X(1) = CSng(cdsc(0).MaxX)

            ' The band cursor is a horizontal line at the data's vertical midpoint. With MinY 0
            ' and MaxY 10 it sits at 5.
            cds_4.Y(0) = CSng(cdsc(0).MaxY - (cdsc(0).MaxY - cdsc(0).MinY) / 2)
            cds_4.Y(1) = CSng(cds_4.Y(0))

            Me._chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisX)
            Me._chartingRef.SetAxisAnnoFormat(axParam)
            ' The scale index is set back to 0 before zooming, so the zoom below starts from the
            ' first scale.
            atd.demod.Spec.ScaleIndex = 0 'manual zooming via trackers broke because selecteddScaleindex is not being changed automatically, but via emax's zoom function only
            Me._chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.demod.Spec.chGroup_Prm), atd.demod.Spec.ScaleIndex)

            Return True
        Catch ex As Exception

            ' Unlike LoadPeaks, failures here go back to the caller rather than being shown.
            Throw ex
        End Try

    End Function

#End Region 'Methods

#Region "Properties"

#End Region 'Properties

End Class

''' <summary>
''' Copies chart data into a new spreadsheet sheet.
''' </summary>
Public Class ExportToExcel
    ''' <summary>
    ''' Writes an optional asset summary block, then one header row and one row per X point, with X
    ''' in column 0, the first set of series after it and an optional second set to the right. The
    ''' sheet is then added to NewGrid.
    ''' </summary>
    Public Shared Sub SaveChartDataToExcel(ByVal atd As ActiveTestData, _
                                    ByVal Title As String, _
                                   ByVal NewGrid As FpSpread, _
                                  ByVal seriesOne As ChartDataSeriesCollection, _
                                    Optional ByVal StartSeries As Integer = 0, _
                                      Optional ByVal NumOfSeries As Integer = Integer.MaxValue, _
                                        Optional ByVal seriesTwo As ChartDataSeriesCollection = Nothing, _
                                           Optional ByVal StartSeries2 As Integer = -1, _
                                           Optional ByVal NumOfSeries2 As Integer = 0)

        'This subroutine copies the Current Graph Data into Spreadsheet format

        Try


            Dim I, J As Long
            Dim InitRow, maxRow As Long


            ' The row count comes from the first exported series. Longer series are cut off, and
            ' shorter ones leave blank cells.
            maxRow = seriesOne(StartSeries).PointData.Length
            ' The default Integer.MaxValue means all series. The value is limited to the
            ' collection's count, not to the count after StartSeries.
            If seriesOne.Count < NumOfSeries Then NumOfSeries = seriesOne.Count
            If seriesTwo IsNot Nothing Then
                If seriesTwo.Count < NumOfSeries2 Then NumOfSeries2 = seriesTwo.Count
            End If
            Dim NewSheet As New SheetView

            NewSheet.DefaultStyle.HorizontalAlignment = CellHorizontalAlignment.Center
            NewSheet.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center

            ' One X column plus a column for each series in both sets.
            NewSheet.ColumnCount = NumOfSeries + NumOfSeries2 + 1
            NewSheet.SheetName = Title 'Save Title

            Dim IntEndseries As Integer
            Dim EndRowname As Integer
            Dim StartColumn As Integer
            ' This end is exclusive, so the header loop covers StartSeries to StartSeries +
            ' NumOfSeries - 1.
            IntEndseries = StartSeries + NumOfSeries
            EndRowname = 0

            ' Both references are late-bound, so the asset lookups are resolved at run time.
            Dim pdoRef As Object = atd.GetPDORef()
            Dim uiRef As Object = atd.GetUIRef()
            Dim orgSite As String = uiRef.activeSelection.testHistory.asset_org_site
            Dim assetDir As String = uiRef.activeSelection.testHistory.asset_UUID()
            Dim ds_prop As DataSet = pdoRef.getBelmeMexAssetSummaryList(orgSite, assetDir)

            Try
                ' The summary block is written only when the asset summary table is present.
                ' Otherwise the series data starts near the top of the sheet.
                If ds_prop.Tables.Contains("q_belmemex_as_sum") Then
                    'Asset General Infomation Summary
                    Dim ds_assets As DataSet = pdoRef.getAssetsList(orgSite, assetDir)
                    Dim dt_assets As DataTable = ds_assets.Tables("asset")
                    ' The asset type id of the first asset row picks a translated type name. Ids
                    ' outside 1 to 8 show N/A.
                    Dim belmemex_as_type_id As Integer = CInt(dt_assets.Rows(0).Item("belmemex_as_type_id"))
                    Dim type As String
                    NewSheet.Models.Span.Add(0, 0, 1, 2)
                    NewSheet.Cells(0, 0).Value = Global.belmemex.util.MultiLang.Translate("Nameplate Information")
                    NewSheet.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.Center
                    NewSheet.Cells(1, 0).Value = Global.belmemex.util.MultiLang.Translate("Type")
                    Select Case belmemex_as_type_id
                        Case 1
                            type = Global.belmemex.util.MultiLang.Translate("AC Mtr.")
                        Case 2
                            type = Global.belmemex.util.MultiLang.Translate("Sync Mtr.")
                        Case 3
                            type = Global.belmemex.util.MultiLang.Translate("Wound Mtr.")
                        Case 4
                            type = Global.belmemex.util.MultiLang.Translate("DC Mtr.")
                        Case 5
                            type = Global.belmemex.util.MultiLang.Translate("AC Gen.")
                        Case 6
                            type = Global.belmemex.util.MultiLang.Translate("Sync Gen.")
                        Case 7
                            type = Global.belmemex.util.MultiLang.Translate("Wound Gen.")
                        Case 8
                            type = Global.belmemex.util.MultiLang.Translate("DC Gen.")
                        Case Else
                            type = Global.belmemex.util.MultiLang.Translate("N/A")
                    End Select
                    NewSheet.Cells(1, 1).Value = type
                    NewSheet.Cells(1, 0).HorizontalAlignment = CellHorizontalAlignment.Right
                    NewSheet.Cells(1, 1).HorizontalAlignment = CellHorizontalAlignment.Right
                    ' Summary rows start under the spanned title at row 0 and the type row at row
                    ' 1.
                    EndRowname = 2
                    For Each drow As DataRow In ds_prop.Tables("q_belmemex_as_sum").Rows
                        NewSheet.Cells(EndRowname, 0).HorizontalAlignment = CellHorizontalAlignment.Right
                        NewSheet.Cells(EndRowname, 1).HorizontalAlignment = CellHorizontalAlignment.Right
                        NewSheet.Cells(EndRowname, 0).Value = drow.Item("belmemex_point_name_abbr").ToString
                        NewSheet.Cells(EndRowname, 1).Value = drow.Item("data_value").ToString
                        EndRowname = EndRowname + 1
                    Next
                    ' With three summary rows these fill rows 2 to 4, and after this step and the
                    ' one below the series header lands on row 7. Without a summary it lands on
                    ' row 1.
                    EndRowname = EndRowname + 1
                End If

            Catch exception As Exception
                ' A failure in the summary is shown, but the series data is still exported.
                Debug.DisplayError(exception, "")
            End Try

            'start saving data
            EndRowname += 1
            J = 1
            NewSheet.Cells(EndRowname, 0).Value = "X"
            For I = StartSeries To IntEndseries - 1
                NewSheet.Cells(EndRowname, J).Value = seriesOne(I).Label
                J += 1
            Next

            ' The header row is remembered so the second set can put its headers on the same row.
            InitRow = EndRowname
            EndRowname += 1
            ' The sheet is sized to hold the header, the summary and every data row.
            NewSheet.RowCount = EndRowname + maxRow
            For I = 0 To maxRow - 1
                Try
                    NewSheet.Cells(EndRowname, 0).Value = seriesOne(StartSeries).X(I)
                    J = 1
                    For JLoop As Integer = StartSeries To StartSeries + NumOfSeries - 1
                        Try
                            ' A series shorter than maxRow leaves its remaining cells empty.
                            If I < seriesOne(JLoop).Y.Length Then
                                NewSheet.Cells(EndRowname, J).Value = seriesOne(JLoop).Y(I)
                            End If
                            J += 1
                        Catch te As Exception
                            Debug.DisplayError(te, "")
                        End Try
                    Next JLoop
                Catch td As Exception
                    Debug.DisplayError(td, "")
                End Try
                EndRowname += 1
            Next I

            ' The second set's first column comes from the first set's series count. For example,
            ' StartSeries 0 and NumOfSeries 3 put the first set in columns 1-3 and start the
            ' second set at column 4.
            StartColumn = NumOfSeries + 1
            IntEndseries = StartColumn + NumOfSeries2

            If seriesTwo IsNot Nothing Then
                'Add Cross Channel Nyquist Plot
                J = StartColumn
                ' Headers for the second set go on the first set's header row, starting at
                ' StartColumn.
                For JLoop As Integer = StartSeries2 To StartSeries2 + NumOfSeries2 - 1
                    NewSheet.Cells(InitRow, J).Value = seriesTwo(JLoop).Label
                    J += 1
                Next
                ' Moving past the header makes the second set's values line up with the first
                ' set's rows.
                InitRow += 1

                ' This also uses the first set's length, so the second set's rows match the X
                ' column.
                For I = 0 To maxRow - 1
                    Try
                        J = StartColumn
                        For JLoop As Integer = StartSeries2 To StartSeries2 + NumOfSeries2 - 1
                            If I < seriesTwo(JLoop).Y.Length Then
                                NewSheet.Cells(InitRow, J).Value = seriesTwo(JLoop).Y(I)
                            End If
                            J += 1
                        Next JLoop
                        InitRow += 1
                    Catch te As Exception
                        Debug.DisplayError(te, "")
                    End Try
                Next I

            End If

            ' Every column is given the widest preferred width, so all columns have the same
            ' width.
            Dim maxwidth As Integer = 0
            For I = 0 To (NewSheet.ColumnCount - 1)
                If maxwidth < NewSheet.Columns.Get(I).GetPreferredWidth Then
                    maxwidth = NewSheet.Columns.Get(I).GetPreferredWidth
                End If
            Next
            For I = 0 To (NewSheet.ColumnCount - 1)
                NewSheet.Columns.Get(I).Width = maxwidth
            Next
            NewSheet.Protect = False
            ' The sheet is added as a new sheet of NewGrid.
            NewGrid.Sheets.Add(NewSheet)

            InformUser.Info(Global.belmemex.util.MultiLang.Translate("Excel file saved successfully."), Global.belmemex.util.MultiLang.Translate("File Saved"))

        Catch ex As Exception
            ' Errors outside the inner handlers are passed on to the caller.
            Throw ex
        End Try

    End Sub


End Class
#End Region 'Core Class
