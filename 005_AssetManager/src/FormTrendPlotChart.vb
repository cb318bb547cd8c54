' Builds a minute-by-minute trend chart from a JSON package string and lets the user read values
' under a movable vertical cursor, zoom and scroll along X, and send a time range to another form.
' The constructor strips whitespace and calls chartNew, which replaces each package's Base64 XML
' "data" field with a JSON table and deserializes the result into TrendPlotObj. chartNew then
' fills missing minutes through createMissingDates and EachInterval and loads one Group0 series
' per package. When the chart loads, chartLoad appends the cursor series as the last Group0 entry;
' the mouse handlers move it with MoveMarker and refresh the labels. dateList (point index to
' local time text) and dateMOCKList (synthesized minutes) are filled during loading and read by
' the cursor and double-click handlers, while cbo1, SetScale, SetMinXandMaxX and SliderScroll
' handle zoom and scroll.
Imports C1.Win.C1Chart
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

Public Class FormTrendPlotChart
    Private cLinelegend_I1, cLinelegend_I2, cLinelegend_I3 As C1.Win.C1Chart.ChartDataSeries
    Private cLineChart_I1, cLineChart_I2, cLineChart_I3, cLineChart_Alarm, cLineChart_Alert As C1.Win.C1Chart.ChartDataSeries
    ''' <summary>
    ''' Cursor series created by chartLoad as the last Group0 series; its X(0) is used as a point
    ''' index for series values and for dateList lookups.
    ''' </summary>
    Private cLineChart_VLine As C1.Win.C1Chart.ChartDataSeries
    ''' <summary>
    ''' Keys are point indexes 0..n-1 of the first package after gap filling; values are local-time
    ''' strings. Built in chartNew and looked up with the cursor X.
    ''' </summary>
    Private dateList As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Every minute timestamp synthesized by EachInterval, across all packages, with no duplicates;
    ''' the double-click handler checks whether the cursor minute is one of them.
    ''' </summary>
    Private dateMOCKList As New List(Of Date)
    Public _refs As ReferenceObjects
    ''' <summary>
    ''' Rewritten in stages by chartNew: first the whitespace-stripped input, then the text with
    ''' each Base64 field spliced into a JSON array, and finally the re-serialized, gap-filled
    ''' object.
    ''' </summary>
    Public orgData As String
    Public isformInit As Boolean = False
    ''' <summary>
    ''' X axis bounds captured at the end of chartNew; cbo1 index 0 restores them to undo a zoom.
    ''' </summary>
    Public orgMaxX As Double
    Public orgMinX As Double

    ''' <summary>
    ''' The whole chart is built inside the constructor, so the form either comes up loaded or
    ''' throws. In diagnostic mode the whitespace-stripped input is first written to a timestamped
    ''' file in the working directory.
    ''' </summary>
    Public Sub New(ByVal s As String, ByVal refs As ReferenceObjects)
        _refs = refs
        ' This runs before the Try, so an exception here reaches the caller as it is and is not
        ' turned into "No data found".
        orgData = RemoveWhitespace(s)
        Try
            InitializeComponent()
            If _refs.UI.isDiagnosticMode Then
                Dim w As New StreamWriter("Debug_Case1TrendPlotPackageDECOMPRES_" & DateTime.Now.ToString("yyyy_MM_dd__T_HH_mm_ss") & ".txt", False)
                w.Write(orgData)
                w.Close()
            End If
            ' chartNew has to run after InitializeComponent because it configures C1Chart2. Any
            ' exception from parsing, decoding or charting becomes the generic exception below,
            ' and the full error text is saved to a file only in diagnostic mode.
            chartNew()
        Catch ex As Exception
            If _refs.UI.isDiagnosticMode Then
                Dim w As New StreamWriter("Debug_Case1TrendPlotPackageERROR_" & DateTime.Now.ToString("yyyy_MM_dd__T_HH_mm_ss") & ".txt", False)
                w.Write(ex.ToString)
                w.Close()
            End If
            Throw New Exception("No data found")
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 restores the full range from orgMaxX/orgMinX with hourly grid lines. Index k zooms
    ''' through SetScale to 1/2^k of the data span around the current center, so index 2 shows a
    ''' quarter, with finer grid spacing and the scrollbar shown.
    ''' </summary>
    Private Sub cbo1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo1.SelectedIndexChanged

        If cbo1.SelectedIndex = 0 Then
            Me.C1Chart2.ChartArea.AxisX.Max = orgMaxX
            Me.C1Chart2.ChartArea.AxisX.Min = orgMinX
            HScroll.Visible = False
            Me.C1Chart2.ChartArea.AxisX.GridMajor.Spacing = 60
            Me.C1Chart2.ChartArea.AxisX.GridMinor.Spacing = 30

        Else
            Me.C1Chart2.ChartArea.AxisX.GridMajor.Spacing = 10
            Me.C1Chart2.ChartArea.AxisX.GridMinor.Spacing = 5
            HScroll.Visible = True
            SetScale(Me.C1Chart2.ChartArea.AxisX, Me.C1Chart2.ChartGroups.Group0, cbo1.SelectedIndex)
        End If
    End Sub
    Public Function RemoveWhitespace(ByVal fullString As String) As String
        ' Removes every whitespace character, including those inside JSON string values such as
        ' series names.
        Return New String(fullString.Where(Function(x) Not Char.IsWhiteSpace(x)).ToArray())
    End Function
    ''' <summary>
    ''' Order matters: the text splice must finish before deserializing, gap filling must finish
    ''' before dateList and the series are built, and the axis bounds are saved last for cbo1.
    ''' Group0 is emptied first, so series positions match package order.
    ''' </summary>
    Public Sub chartNew()
        Dim y As String = ""
        Dim demo = JObject.Parse(orgData)
        Dim onepackage = DirectCast(demo("showMeventNumData")("dataArea")("meventNumData")("package"), JArray)
        Dim eachpos As Integer = 0
        Dim temp As String = ""
        Dim singleD As TrendPlotObj
        For Each obj As JObject In onepackage

            Dim ml_file = obj.GetValue("data").ToString
            ' Each package's "data" field holds Base64 of UTF-16 text, which is read as XML into a
            ' DataSet. Only the first table is kept, re-serialized as a JSON array of row objects.
            Dim asBinary = System.Convert.FromBase64String(ml_file)
            Dim ml_name_val = System.Text.Encoding.Unicode.GetString(asBinary)
            Dim dst As DataSet = New DataSet
            Dim tr As TextReader = New StringReader(ml_name_val)
            dst.ReadXml(tr)
            Dim inLineData As String = JsonConvert.SerializeObject(dst.Tables(0))
            Dim strArr() As Char = orgData.ToCharArray()
            Dim strc As String = """data"":"
            ' The splice works on raw text. It finds the next "data": at or after eachpos, so the
            ' k-th occurrence in the text must be the k-th package's data field. Adding 7, the
            ' length of "data":, leaves eachpos on the character after the colon.
            eachpos = orgData.IndexOf(strc, eachpos)
            eachpos += 7
            Dim ft As Integer = 0
            Dim cterm As String = strArr(eachpos)
            Dim pos As Integer = 0
            ' Scans forward to the opening quote of the Base64 string; ft is its offset from
            ' eachpos, which is 0 when the quote directly follows the colon, as it does once
            ' whitespace is gone.
            For index1 As Integer = eachpos To strArr.Length
                If strArr(index1) = """" Then
                    ft = pos
                    Exit For


                End If
                pos += 1
            Next
            eachpos += ft
            Dim spos As Integer = 0
            ' Finds the closing quote; Base64 text contains no quote characters, so the first
            ' quote after the opening one ends the string.
            For index2 As Integer = eachpos + 1 To strArr.Length
                If strArr(index2) = """" Then
                    spos = index2
                    Exit For
                End If
            Next
            ' Removes the quoted string including both quotes, then inserts the JSON array at the
            ' same place, so "data":"…" becomes "data":[{…},…]. eachpos now points at the inserted
            ' array, and the next search starts there; the inserted keys are not "data", so the
            ' next hit belongs to the following package.
            Dim removeS As String = orgData.Remove(eachpos, spos - eachpos + 1)
            Dim fFirst As String = strArr(eachpos)
            Dim lLast As String = strArr(spos)
            removeS = removeS.Insert(eachpos, inLineData)
            Dim newString As String = removeS.Replace(vbCr, "").Replace(vbLf, "")
            orgData = RemoveWhitespace(newString)
        Next
        ' Each package's rows are sorted by time, gap-filled, and sorted again, because
        ' createMissingDates appends the filler rows after the originals.
        singleD = CType(JsonConvert.DeserializeObject(Of TrendPlotObj)(orgData), TrendPlotObj)
        For os = 0 To singleD.showMeventNumData.dataArea.meventNumData.package.Length - 1
            Dim tempList = singleD.showMeventNumData.dataArea.meventNumData.package(os).data

            tempList = tempList.OrderBy(Function(p) p.gmt_event).ToArray
            singleD.showMeventNumData.dataArea.meventNumData.package(os).data = tempList
            singleD.showMeventNumData.dataArea.meventNumData.package(os).data = createMissingDates(singleD.showMeventNumData.dataArea.meventNumData.package(os).data)
            tempList = singleD.showMeventNumData.dataArea.meventNumData.package(os).data

            tempList = tempList.OrderBy(Function(p) p.gmt_event).ToArray

            singleD.showMeventNumData.dataArea.meventNumData.package(os).data = tempList
        Next
        ' Round-trips through JSON so the gap-filled rows can be walked as JObjects below.
        orgData = JsonConvert.SerializeObject(singleD)
        Dim demo2 = JObject.Parse(orgData)
        Dim allpackages = DirectCast(demo2("showMeventNumData")("dataArea")("meventNumData")("package"), JArray)
        dateList = New Dictionary(Of Integer, String)
        Dim isFirst As Boolean = False
        Dim dateListPos As Integer = 0
        ' Only the first package adds to dateList, since isFirst turns True after it. The
        ' index-to-time mapping and every time label therefore follow the first package;
        ' dateListPos keeps counting afterwards, but later packages add nothing.
        For Each onepack As JObject In allpackages
            Dim belmemex_ml_name As String = onepack.GetValue("belmemex_ml_name").ToString
            Dim dataList = DirectCast(onepack.GetValue("data"), JArray)
            For Each onedata As JObject In dataList

                ' The local-time DateTime is stored as text in the current culture's format; later
                ' code turns it back into a DateTime with DateTime.Parse.
                Dim datevar As String = DateTime.Parse(onedata.GetValue("gmt_event").ToString).ToLocalTime
                If Not isFirst Then
                    dateList.Add(dateListPos, datevar)
                End If
                dateListPos += 1
            Next
            isFirst = True
        Next
        Dim mLine_I1 = ""

        C1Chart2.ChartGroups.Group0.ChartData.SeriesList.RemoveAll()

        C1Chart2.ChartGroups.Group1.ChartData.SeriesList.RemoveAll()

        ' Chart Layout
        With C1Chart2
            .Style.Border.BorderStyle = BorderStyleEnum.Solid
            .Style.Border.Thickness = 3
            .Style.BackColor = Color.White
            .Style.BackColor2 = Color.White


            With .Header
                ' mLine_I1 is empty at this point, so the header is hidden.
                If mLine_I1 <> "" Then
                    .Text = mLine_I1
                    .Style.ForeColor = Color.Black
                    .Style.BackColor = Color.White
                    .Style.Border.BorderStyle = BorderStyleEnum.Solid
                    .Style.Border.Thickness = 0
                Else
                    .Visible = False
                End If
            End With

            With .Legend
                .Text = ""
                .Style.ForeColor = Color.Black
                .Style.BackColor = Color.White
                .Style.Border.BorderStyle = BorderStyleEnum.Solid
                .Style.Border.Thickness = 2
            End With

            With .ChartArea
                .Style.ForeColor = Color.Black
                .Style.BackColor = Color.White
                .Style.Border.BorderStyle = BorderStyleEnum.Solid
                .Style.Border.Thickness = 2
            End With

        End With
        Me.C1Chart2.ChartArea.AxisY.AutoMax = True
        Me.C1Chart2.ChartArea.AxisX.NoAnnoOverlap = True

        With Me.C1Chart2.ChartGroups.Group0.ChartData.SeriesList

            Dim pos As Integer = 0

            Dim maxX As Integer = 0

            Dim max2 As Integer = 0
            Dim min As Integer = 0


            For Each onepack As JObject In allpackages
                Dim belmemex_ml_name As String = onepack.GetValue("belmemex_ml_name").ToString
                Dim dataList = DirectCast(onepack.GetValue("data"), JArray)
                ' VB array sizes are upper bounds, so dataDate and dataVal hold Count+1 slots; the
                ' last slot stays Nothing and 0.
                Dim dataDate(dataList.Count) As String
                Dim dataVal(dataList.Count) As Double
                Dim pData As Integer = 0
                For Each onedata As JObject In dataList

                    Dim datevar As String = DateTime.Parse(onedata.GetValue("gmt_event").ToString).ToLocalTime
                    Dim sdata_value = Convert.ToDouble(onedata.GetValue("data_value").ToString)

                    Dim slc_status = onedata.GetValue("lc_status").ToString

                    ' Rows whose lc_status is not "0" get the filler value, which equals the Hole
                    ' set below, so they show as gaps. Filler rows from EachInterval already carry
                    ' that number in data_value, so they show as gaps whatever lc_status they
                    ' copied.
                    If slc_status = "0" Then
                        dataDate(pData) = datevar
                        dataVal(pData) = sdata_value
                    Else
                        dataDate(pData) = datevar
                        dataVal(pData) = 0.00123456789
                    End If

                    pData += 1
                Next

                With C1Chart2.ChartGroups
                    Dim sR As New C1.Win.C1Chart.ChartDataSeries()
                    sR.Label = belmemex_ml_name

                    sR.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.InvertedTri
                    ' The series is added before its data is copied, so .Item(pos) below refers to
                    ' it; this holds because Group0 was emptied by RemoveAll and pos advances once
                    ' per package.
                    Me.C1Chart2.ChartGroups.Item(0).ChartData.SeriesList.Add(sR)

                    With .Group0
                        With .ChartData
                            ' C1Chart treats Y values equal to Hole as missing points, so filler
                            ' and non-zero-status rows leave breaks in the line.
                            .Hole = 0.00123456789

                            With .SeriesList
                                Dim dtoX(dataList.Count) As String
                                ' Fills X labels for indexes 0 to Length-2, which covers each real
                                ' row, and leaves the spare last slot empty.
                                For aD = 0 To dataDate.Length - 2

                                    Dim dP As DateTime = DateTime.Parse(dataDate(aD))
                                    dtoX(aD) = dP.ToShortTimeString

                                Next
                                .Item(pos).X.CopyDataIn(dtoX)
                                .Item(pos).Y.CopyDataIn(dataVal)

                                ' n is an Integer, so each value is rounded before the comparison.
                                ' max2 and min start at 0, so the Y range always includes 0;
                                ' values 2.4 and 7.6 give a Y range of 0 to 8.
                                For Each n As Integer In dataVal
                                    If n > max2 Then max2 = n
                                    If n < min Then min = n
                                Next

                            End With
                        End With
                    End With
                End With

                pos += 1
                ' maxX keeps the largest array length, which is Count+1, so AxisX.Max = maxX - 2
                ' is the last real index of the longest package. For example, 120 rows give arrays
                ' of 121 and an axis maximum of 119.
                If (dataDate.Length > maxX) Then maxX = dataDate.Length
            Next
            .Item(0).Display = SeriesDisplayEnum.Showing
            Me.C1Chart2.ChartArea.AxisX.Max = maxX - 2
            Me.C1Chart2.ChartArea.AxisY.Max = max2
            Me.C1Chart2.ChartArea.AxisY.Min = min
            orgMaxX = Me.C1Chart2.ChartArea.AxisX.Max
            orgMinX = Me.C1Chart2.ChartArea.AxisX.Min

            With Me.C1Chart2.ChartArea.AxisX
                .TickMajor = 0
                .TickMinor = 0
                .TickMajor = 0
                ' After gap filling each package has one row per minute, so 60 X units span an
                ' hour and 30 span half an hour.
                .UnitMajor = 60
                .UnitMinor = 30
                .GridMajor.Spacing = 60
                .GridMinor.Spacing = 30
            End With

            Me.C1Chart2.ChartArea.AxisX.ScrollBar.Max = dateList.Count - 1
        End With
    End Sub

    ''' <summary>
    ''' The vertical cursor is a two-point line at the middle of the current X view, running from Y
    ''' min to Y max; it is shown and kept out of the legend. The horizontal line runs across the
    ''' group's data X range at the middle of the Y view and stays hidden. vLine and HLine are read
    ''' only when their flag is set, so chartLoad can pass -1 for the unused one. Both paths return
    ''' True; an exception is written to a file only in diagnostic mode.
    ''' </summary>
    Public Function InitializeCursors(ByRef chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal Verticle As Boolean, ByVal Horizontal As Boolean, ByVal group As Short,
    ByVal vLine As Short, ByVal HLine As Short) As Boolean
        'Open x values in a time format.
        Try

            Dim i As Byte = 1
            Dim XArr(1) As Double
            Dim YArr(1) As Double

            If Verticle = True Then

                With chart
                    XArr(0) = (.ChartArea.AxisX.Max + .ChartArea.AxisX.Min) / 2
                    XArr(1) = XArr(0)
                    YArr(0) = .ChartArea.AxisY.Min
                    YArr(1) = .ChartArea.AxisY.Max
                End With

                With chart.ChartGroups(group).ChartData.SeriesList(vLine)
                    .X.CopyDataIn(XArr)
                    .Y.CopyDataIn(YArr)
                    .LineStyle.Color = Color.Blue
                    .LineStyle.Thickness = 1
                    .Display = SeriesDisplayEnum.Showing
                    .Label = "XLineMarker"
                    .LegendEntry = False
                    .LineStyle.Pattern = LinePatternEnum.Solid
                    .SymbolStyle.Shape = SymbolShapeEnum.None
                End With


            End If

            If Horizontal = True Then

                XArr = New Double(1) {}
                YArr = New Double(1) {}

                With chart
                    XArr(0) = .ChartGroups(ChGroup_Prm).ChartData.MaxX
                    XArr(1) = .ChartGroups(ChGroup_Prm).ChartData.MinX
                    YArr(0) = (.ChartArea.AxisY.Max + .ChartArea.AxisY.Min) / 2
                    YArr(1) = YArr(0)

                    With chart.ChartGroups(group).ChartData.SeriesList(HLine)
                        .X.CopyDataIn(XArr)
                        .Y.CopyDataIn(YArr)
                        .LineStyle.Color = Color.Blue
                        .LineStyle.Thickness = 1
                        .Display = SeriesDisplayEnum.Hide
                        .Label = "YLineMarker"
                        .LineStyle.Pattern = LinePatternEnum.Solid
                        .SymbolStyle.Shape = SymbolShapeEnum.None

                    End With

                End With

            End If
            Return True
        Catch ex As Exception
            If _refs.UI.isDiagnosticMode Then
                Dim w As New StreamWriter("Debug_Case1TrendPlotPackageCurInit_" & DateTime.Now.ToString("yyyy_MM_dd__T_HH_mm_ss") & ".txt", False)
                w.Write(ex.ToString)
                w.Close()
            End If
            Return True
        End Try


    End Function
    ''' <summary>
    ''' Must run after chartNew. The cursor series is appended after the package series, so its
    ''' index is Count-1, and setAxisYMinMax relies on it being last.
    ''' </summary>
    Public Sub chartLoad()

        With Me.C1Chart2.ChartGroups.Group0.ChartData.SeriesList

            cLineChart_VLine = New C1.Win.C1Chart.ChartDataSeries()
            cLineChart_VLine.Label = Me.Name
            cLineChart_VLine.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.InvertedTri

            .Add(cLineChart_VLine)

            cLineChart_VLine = .Item(.Count - 1)

            InitializeCursors(Me.C1Chart2, 0, True, False, 0, .Count - 1, -1)

            ' Pixel (0,0) normally lies outside the plot area. In that case MoveMarker returns
            ' early and the cursor stays at the midpoint set by InitializeCursors.
            MoveMarker(C1Chart2, 0, 0, 0, cLineChart_VLine)
            Dim pos As Integer = 0
            ' Labels follow SeriesList order for the first four entries, and the cursor series
            ' counts as one of them. Values are read at the cursor's X as an index and shown with
            ' two decimals; the time comes from dateList at the same index. A midpoint of 59.5 is
            ' converted to the Integer key 60 by banker's rounding.
            For Each d As ChartDataSeries In C1Chart2.ChartGroups.Group0.ChartData.SeriesList
                If pos = 0 Then
                    lblSeries1.BackColor = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).LineStyle.Color
                    lblSeries1.Text = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Label
                    lblSeries1Val.Text = Format(C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Y(cLineChart_VLine.X(0)), "#.00")
                ElseIf pos = 1 Then
                    lblSeries2.BackColor = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).LineStyle.Color
                    lblSeries2.Text = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Label
                    lblSeries2Val.Text = Format(C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Y(cLineChart_VLine.X(0)), "#.00")
                ElseIf pos = 2 Then
                    lblSeries3.BackColor = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).LineStyle.Color
                    lblSeries3.Text = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Label
                    lblSeries3Val.Text = Format(C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Y(cLineChart_VLine.X(0)), "#.00")
                ElseIf pos = 3 Then
                    lblSeries4.BackColor = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).LineStyle.Color
                    lblSeries4.Text = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Label
                    lblSeries4Val.Text = Format(C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Y(cLineChart_VLine.X(0)), "#.00")
                End If
                lblDateTimeVal.Text = dateList(cLineChart_VLine.X(0))
                pos += 1
            Next

        End With


    End Sub
    Private Sub C1Chart2_Load(sender As Object, e As EventArgs) Handles C1Chart2.Load

        ' DoEvents lets the wait cursor appear before chartLoad blocks the UI thread.
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        chartLoad()

        Me.Cursor = Cursors.Default

        ' Setting Checked raises CheckedChanged only when the value changes, so each handler is
        ' also called directly to apply its display state and refit Y. They index SeriesList 0 to
        ' 3, so Group0 must hold at least four series here, the cursor included.
        chkKPI1.Checked = True
        chkKPI2.Checked = False
        chkKPI3.Checked = False
        chkKPI4.Checked = False
        chkKPI1_CheckedChanged(chkKPI1, New EventArgs)
        chkKPI2_CheckedChanged(chkKPI2, New EventArgs)
        chkKPI3_CheckedChanged(chkKPI3, New EventArgs)
        chkKPI4_CheckedChanged(chkKPI4, New EventArgs)
    End Sub

    Private Sub C1Chart2_MouseMove(sender As Object, e As MouseEventArgs) Handles C1Chart2.MouseMove
        ' Hover tracking runs only below 1000 points; with more points the cursor moves only on
        ' click.
        If dateList.Count < 1000 Then

            MoveMarker(C1Chart2, e.X, e.Y, 0, cLineChart_VLine)

            With Me.C1Chart2.ChartGroups.Group0.ChartData.SeriesList
                Dim pos As Integer = 0
                For Each d As ChartDataSeries In C1Chart2.ChartGroups.Group0.ChartData.SeriesList
                    If pos = 0 Then
                        lblSeries1.BackColor = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).LineStyle.Color
                        lblSeries1.Text = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Label
                        lblSeries1Val.Text = Format(C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Y(cLineChart_VLine.X(0)), "#.00")
                    ElseIf pos = 1 Then
                        lblSeries2.BackColor = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).LineStyle.Color
                        lblSeries2.Text = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Label
                        lblSeries2Val.Text = Format(C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Y(cLineChart_VLine.X(0)), "#.00")
                    ElseIf pos = 2 Then
                        lblSeries3.BackColor = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).LineStyle.Color
                        lblSeries3.Text = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Label
                        lblSeries3Val.Text = Format(C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Y(cLineChart_VLine.X(0)), "#.00")
                    ElseIf pos = 3 Then
                        lblSeries4.BackColor = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).LineStyle.Color
                        lblSeries4.Text = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Label
                        lblSeries4Val.Text = Format(C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Y(cLineChart_VLine.X(0)), "#.00")
                    End If
                    lblDateTimeVal.Text = dateList(cLineChart_VLine.X(0))
                    pos += 1
                Next
            End With
        End If
    End Sub


    ''' <summary>
    ''' Converts the pointer's pixel position to data coordinates and ignores points outside the
    ''' data range or the current X view. It snaps to the nearest X of series 0 and draws vLine
    ''' there from the data MinY to MaxY; when hLine is given, that line runs across the data X
    ''' range at the pointer's Y.
    ''' </summary>
    Public Sub MoveMarker(ByVal chart As C1.Win.C1Chart.C1Chart, ByVal xC As Integer, ByVal yC As Integer, ByVal grp As Byte, vLine As C1.Win.C1Chart.ChartDataSeries _
                , Optional ByVal hLine As C1.Win.C1Chart.ChartDataSeries = Nothing)

        With chart.ChartGroups(grp)
            Dim area = chart.ChartArea
            Dim i As Integer
            Dim X0 As Single
            Dim Y0 As Single

            .CoordToDataCoord(xC, yC, X0, Y0)
            With .ChartData
                If (X0 > .MaxX) Or (X0 < .MinX) Or (X0 > area.AxisX.Max) Or (X0 < area.AxisX.Min) Or (Y0 > .MaxY) Or (Y0 < .MinY) Then
                    Exit Sub
                End If
            End With

            Dim s0 = chart.ChartGroups(grp).ChartData.SeriesList(0)

            ' Scans adjacent pairs of series 0 for the one around X0 and keeps the nearer end,
            ' taking the lower one on a tie. With X values 5 and 6, X0 = 5.4 stays on 5 and X0 =
            ' 5.7 moves to 6. If no pair surrounds X0, the For loop ends with i at Length-1.
            For i = 0 To s0.Length - 2
                If (s0.X(i) <= X0) And (s0.X(i + 1) >= X0) Then
                    Dim v1 = CSng(s0.X(i + 1) - X0)
                    Dim v2 = CSng(X0 - s0.X(i))
                    If v1 < v2 Then
                        i += 1
                    End If
                    Exit For
                End If
            Next i

            Dim XArr(1) As Double
            Dim YArr(1) As Double

            XArr(0) = s0.X(i)
            YArr(0) = .ChartData.MinY
            XArr(1) = s0.X(i)
            YArr(1) = .ChartData.MaxY

            With vLine
                ' Move vertical marker on chart.
                .X.CopyDataIn(XArr)
                .Y.CopyDataIn(YArr)
                'Display
                .Display = SeriesDisplayEnum.Showing
            End With


            If IsNothing(hLine) = False Then
                'Move Horizontal cursor.
                Dim hXArr(1) As Double
                Dim hYArr(1) As Double
                hXArr(0) = .ChartData.MinX
                hYArr(0) = Y0
                hXArr(1) = .ChartData.MaxX
                hYArr(1) = Y0

                With hLine
                    .X.CopyDataIn(hXArr)
                    .Y.CopyDataIn(hYArr)
                End With

            End If

        End With

    End Sub

    Private Sub C1Chart2_MouseClick(sender As Object, e As MouseEventArgs) Handles C1Chart2.MouseClick
        ' This groups as (ModifierKeys = Keys.Control) = False, so a click moves the cursor unless
        ' Ctrl alone is held; Ctrl together with Shift still moves it.
        If Control.ModifierKeys = Keys.Control = False Then

            MoveMarker(C1Chart2, e.X, e.Y, 0, cLineChart_VLine)

            With C1Chart2.ChartGroups.Group0.ChartData.SeriesList
                Dim pos As Integer = 0
                For Each d As ChartDataSeries In C1Chart2.ChartGroups.Group0.ChartData.SeriesList
                    If pos = 0 Then
                        lblSeries1.BackColor = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).LineStyle.Color
                        lblSeries1.Text = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Label
                        lblSeries1Val.Text = Format(C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Y(cLineChart_VLine.X(0)), "#.00")
                    ElseIf pos = 1 Then
                        lblSeries2.BackColor = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).LineStyle.Color
                        lblSeries2.Text = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Label
                        lblSeries2Val.Text = Format(C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Y(cLineChart_VLine.X(0)), "#.00")
                    ElseIf pos = 2 Then
                        lblSeries3.BackColor = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).LineStyle.Color
                        lblSeries3.Text = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Label
                        lblSeries3Val.Text = Format(C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Y(cLineChart_VLine.X(0)), "#.00")
                    ElseIf pos = 3 Then
                        lblSeries4.BackColor = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).LineStyle.Color
                        lblSeries4.Text = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Label
                        lblSeries4Val.Text = Format(C1Chart2.ChartGroups.Group0.ChartData.SeriesList(pos).Y(cLineChart_VLine.X(0)), "#.00")
                    End If
                    lblDateTimeVal.Text = dateList(cLineChart_VLine.X(0))
                    pos += 1
                Next
            End With

        End If

    End Sub
    ''' <summary>
    ''' Builds a window of about ten real points around the cursor, skipping filler points. It
    ''' passes the window's start and end times, converted back to UTC, to
    ''' FormSiteNavigator.getTestHistoryPackage.
    ''' </summary>
    Private Sub C1Chart2_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles C1Chart2.MouseDoubleClick
        Dim fsn As New belmemex.assetmanager.FormSiteNavigator(_refs)

        ' The series 0 value at the cursor with twelve decimals; the filler value formatted this
        ' way is ".001234567890", the string the walks below compare against to skip filler
        ' points.
        Dim valToFind As String = Format(C1Chart2.ChartGroups.Group0.ChartData.SeriesList(0).Y(cLineChart_VLine.X(0)), "#.000000000000")
        Dim fCount As Integer = 0
        Dim countLast As Integer = 0
        Dim index As Integer = 1

        Dim index2 As Integer = 1
        Dim fCountFirst As Integer = 0
        Dim pLast As Integer = 0
        Dim pFirst As Integer = 0
        Dim countFirst As Integer = 1
        Dim loopCount As Integer = 100000


        Dim lastSuc As Integer = 0


        Dim nFirst As Integer = 0


        ' index counts the real points found. It starts at 1 to count the cursor point itself and
        ' drops to 0 when the cursor minute was synthesized or its value formats as zero.
        If dateMOCKList.Contains(DateTime.Parse(dateList(cLineChart_VLine.X(0))).ToUniversalTime) Then
            index = 0
        End If
        If valToFind = ".000000000000" Or valToFind = ".00123567890" Then
            index = 0
        End If
        lastSuc = 0
        Try
            ' Walks backward one point at a time until index reaches 4, counting only non-filler
            ' points; countLast is the offset of the furthest real point reached. Any exception
            ' ends the walk with the counts so far. With no gaps before a real cursor point, this
            ' takes three steps and leaves countLast at 3.
            While index < 4 Or lastSuc = loopCount


                lastSuc += 1
                pFirst += 1
                If Format(C1Chart2.ChartGroups.Group0.ChartData.SeriesList(0).Y(cLineChart_VLine.X(0) - pFirst), "#.000000000000") = ".001234567890" Then
                Else
                    index += 1
                    fCount += 1
                    countLast = pFirst

                End If


            End While


        Catch ex As Exception

        End Try
        lastSuc = 0
        Try
            ' The forward walk continues until index reaches 10; countFirst is the offset of the
            ' furthest real point ahead. Continuing the example, six more real points give
            ' countFirst 6, so the window holds ten real points.
            While index < 10 Or lastSuc = loopCount
                lastSuc += 1
                pLast += 1
                If Format(C1Chart2.ChartGroups.Group0.ChartData.SeriesList(0).Y(cLineChart_VLine.X(0) + pLast), "#.000000000000") = ".001234567890" Then
                Else
                    index += 1
                    fCountFirst += 1
                    countFirst = pLast
                End If


            End While
        Catch ex As Exception

        End Try
        ' When the forward walk runs past the last minute (into the spare slot or off the end),
        ' countFirst is clamped so the end key stays inside dateList.
        Dim tSet As Double = cLineChart_VLine.X(0) + countFirst
        If tSet >= dateList.Count Then
            countFirst = (dateList.Count - cLineChart_VLine.X(0)) - 1
        End If

        lastSuc = 0
        Try
            ' If the forward walk stopped before index reached 10, the backward walk resumes from
            ' pFirst to make up the rest, which widens countLast.
            While index < 10 Or lastSuc = loopCount
                lastSuc += 1
                pFirst += 1
                If Format(C1Chart2.ChartGroups.Group0.ChartData.SeriesList(0).Y(cLineChart_VLine.X(0) - pFirst), "#.000000000000") = ".001234567890" Then
                Else
                    index += 1
                    fCount += 1
                    countLast = pFirst

                End If


            End While
        Catch ex As Exception

        End Try
        Dim vallast As Double = cLineChart_VLine.X(0) - 4
        Dim vallast1 As Double = cLineChart_VLine.X(0) - 1
        Dim vallast2 As Double = cLineChart_VLine.X(0) + 5
        Dim e0 As String = If(vallast < 0, "", Format(C1Chart2.ChartGroups.Group0.ChartData.SeriesList(0).Y(vallast), "#.00"))
        ' The start and end keys are the cursor index minus countLast and plus countFirst.
        ' dateList holds local-time text, so both are parsed and converted to UTC before the call.
        fsn.getTestHistoryPackage(DateTime.Parse(dateList(cLineChart_VLine.X(0) - countLast)).ToUniversalTime, DateTime.Parse(dateList(cLineChart_VLine.X(0) + countFirst)).ToUniversalTime)

    End Sub
    ''' <summary>
    ''' chkKPI1 to chkKPI4 control series 0 to 3. Exclude takes a series out of the plot, and
    ''' setAxisYMinMax then refits Y to the series still Showing.
    ''' </summary>
    Private Sub chkKPI1_CheckedChanged(sender As Object, e As EventArgs) Handles chkKPI1.CheckedChanged
        If chkKPI1.Checked Then
            Me.C1Chart2.ChartGroups.Group0.ChartData.SeriesList(0).Display = SeriesDisplayEnum.Showing
        Else
            Me.C1Chart2.ChartGroups.Group0.ChartData.SeriesList(0).Display = SeriesDisplayEnum.Exclude
        End If
        setAxisYMinMax()
    End Sub

    Private Sub chkKPI2_CheckedChanged(sender As Object, e As EventArgs) Handles chkKPI2.CheckedChanged
        If chkKPI2.Checked Then
            Me.C1Chart2.ChartGroups.Group0.ChartData.SeriesList(1).Display = SeriesDisplayEnum.Showing
        Else
            Me.C1Chart2.ChartGroups.Group0.ChartData.SeriesList(1).Display = SeriesDisplayEnum.Exclude
        End If
        setAxisYMinMax()
    End Sub

    Private Sub chkKPI3_CheckedChanged(sender As Object, e As EventArgs) Handles chkKPI3.CheckedChanged
        If chkKPI3.Checked Then
            Me.C1Chart2.ChartGroups.Group0.ChartData.SeriesList(2).Display = SeriesDisplayEnum.Showing
        Else
            Me.C1Chart2.ChartGroups.Group0.ChartData.SeriesList(2).Display = SeriesDisplayEnum.Exclude
        End If
        setAxisYMinMax()

    End Sub

    Private Sub chkKPI4_CheckedChanged(sender As Object, e As EventArgs) Handles chkKPI4.CheckedChanged
        If chkKPI4.Checked Then
            Me.C1Chart2.ChartGroups.Group0.ChartData.SeriesList(3).Display = SeriesDisplayEnum.Showing
        Else
            Me.C1Chart2.ChartGroups.Group0.ChartData.SeriesList(3).Display = SeriesDisplayEnum.Exclude
        End If
        setAxisYMinMax()
    End Sub
    ''' <summary>
    ''' Scans every series except the last, which is the cursor series from chartLoad, and only
    ''' those set to Showing. maxV and minV start at 0, so visible values from 3 to 12 give a Y
    ''' range of 0 to 12; unlike chartNew, no rounding is applied.
    ''' </summary>
    Public Sub setAxisYMinMax()
        Dim maxV As Double = 0
        Dim minV As Double = 0
        For index As Integer = 0 To C1Chart2.ChartGroups.Group0.ChartData.SeriesList.Count - 2
            If C1Chart2.ChartGroups.Group0.ChartData.SeriesList(index).Display = SeriesDisplayEnum.Showing Then
                Dim sLength As Double = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(index).Length
                For opts As Double = 0 To sLength
                    If C1Chart2.ChartGroups.Group0.ChartData.SeriesList(index).Y(opts) > maxV Then maxV = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(index).Y(opts)
                    If C1Chart2.ChartGroups.Group0.ChartData.SeriesList(index).Y(opts) < minV Then minV = C1Chart2.ChartGroups.Group0.ChartData.SeriesList(index).Y(opts)
                Next
            End If
        Next
        Me.C1Chart2.ChartArea.AxisY.Max = maxV
        Me.C1Chart2.ChartArea.AxisY.Min = minV
    End Sub

    ''' <summary>
    ''' Zooms to a window of (data span)/2^ChartScale centered on the current view's center; a
    ''' negative scale is ignored and 0 is treated as 1. With data X 0..1440, view 0..1440 and scale
    ''' 2, the length is 360 and the center 720, giving 540..900 before SetMinXandMaxX clamps it.
    ''' </summary>
    Public Sub SetScale(ByVal Ax As C1.Win.C1Chart.Axis, ByVal chartGroup As C1.Win.C1Chart.ChartGroup, ByVal ChartScale As Integer)
        Dim Max As Double
        Dim Min As Double
        If (ChartScale < 0) Then Exit Sub
        If (ChartScale = 0) Then ChartScale = 1
        If Ax.Name = "X" Then
            Max = chartGroup.ChartData.MaxX
            Min = chartGroup.ChartData.MinX
        Else
            Max = chartGroup.ChartData.MaxY
            Min = chartGroup.ChartData.MinY
        End If

        Ax.AutoMajor = True 'The Axis ChartScale should affect the major tick marks.
        Dim nCenter As Double

        If Ax.Max = 1.0E+308 Or Ax.Min = 1.0E+308 Then
            nCenter = 0
        Else
            nCenter = ((Ax.Max - Ax.Min) / 2) + Ax.Min
        End If
        Dim nLength As Double = ((Max - Min) / (2 ^ ChartScale))

        Dim nMin As Double = nCenter - (nLength / 2)
        Dim nMax As Double = nMin + nLength
        SetMinXandMaxX(Ax, chartGroup, nMin, nMax, nLength)

    End Sub
    ''' <summary>
    ''' Applies nMin..nMax but keeps a window of width vRange inside the data range by sliding it
    ''' back against whichever edge it crosses; a NaN request changes nothing. When the current Min
    ''' is below nMin the left edge is checked first, otherwise the right edge, so a window wider
    ''' than the data sticks to the edge checked first. With data 0..1440, a request of 1200..1560
    ''' and width 360 becomes 1080..1440.
    ''' </summary>
    Public Sub SetMinXandMaxX(ByVal ax As C1.Win.C1Chart.Axis, ByVal chartGroup As C1.Win.C1Chart.ChartGroup, ByVal nMin As Double, ByVal nMax As Double, ByVal vRange As Double)


        With chartGroup.ChartData
            Dim Max As Double
            Dim Min As Double
            If ax.Name = "X" Then
                Max = .MaxX
                Min = .MinX
            Else
                Max = .MaxY
                Min = .MinY
            End If


            If Double.IsNaN(nMin) Or Double.IsNaN(nMax) Then
                Debug.WriteLine("Tried to set nMin or nMax in Charting.SetMinXandMaxX() to something that is NaN")
                Exit Sub
            End If
            If ax.Min < nMin Then
                If Min > (nMin) Then
                    ax.Min = Min
                    ax.Max = Min + vRange
                Else
                    If Max < (nMax) Then
                        ax.Max = Max
                        ax.Min = Max - vRange
                    Else
                        ax.Max = nMax
                        ax.Min = nMin
                    End If
                End If
            Else
                If Max < (nMax) Then
                    ax.Max = Max
                    ax.Min = Max - vRange
                Else

                    If Min > (nMin) Then
                        ax.Min = Min
                        ax.Max = Min + vRange

                    Else
                        ax.Min = nMin
                        ax.Max = nMax
                    End If
                End If
            End If

        End With

    End Sub

    Private Sub FormTrendPlotChart_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Maps the slider Value linearly onto the view start: 0 gives the data Min, sliderMax gives
    ''' Max minus the view length, and the width stays the same. With Minimum 0 and Maximum 100,
    ''' sliderMax is 98; for data 0..1440 and a 360-wide view, Value 49 gives 540..900. The view is
    ''' left as it is when the new end would reach dateList.Count.
    ''' </summary>
    Public Sub SliderScroll(ByVal Ax As C1.Win.C1Chart.Axis, ByVal chartGroup As C1.Win.C1Chart.ChartGroup, ByRef pSlider As HScrollBar)

        Dim Max As Double
        Dim Min As Double
        If Ax.Name = "X" Then
            Max = chartGroup.ChartData.MaxX
            Min = chartGroup.ChartData.MinX
        Else
            Max = chartGroup.ChartData.MaxY
            Min = chartGroup.ChartData.MinY
        End If

        Dim length As Double = Ax.Max - Ax.Min

        ' sliderMax uses the LargeChange SetSlider derived from the slider bounds, whatever the lines below reassign.
        Dim sliderMax As Double = pSlider.Maximum - (CInt((pSlider.Maximum - pSlider.Minimum) / pSlider.Maximum) + 1)
        'move the slider so you can see all your data
        Dim largeAxis As Integer = CInt(Math.Ceiling(Ax.UnitMajor * 3))
        Dim smallAxis As Integer = CInt(Math.Ceiling(Ax.UnitMinor * 3))
        ' LargeChange becomes three major units, with a minimum of 1; UnitMajor 60 gives a
        ' LargeChange of 180.
        If largeAxis < 1 Then pSlider.LargeChange = 1 Else pSlider.LargeChange = CInt(largeAxis)
        If smallAxis < 1 Then pSlider.SmallChange = 1 Else pSlider.SmallChange = CInt(largeAxis)

        If sliderMax > 0 Then
            Dim newMin As Double = ((Max - length - Min) / sliderMax) * pSlider.Value + Min
            Dim newMax As Double = newMin + length
            If newMax >= dateList.Count Then Exit Sub
            Dim cacheMin As Double = Ax.Min
            SetMinXandMaxX(Ax, chartGroup, newMin, newMax, length)

        Else
            Debug.WriteLine("Was about to divide by 0 with SliderMax in Charting.SliderScroll()")
        End If

    End Sub
    Private Sub HScroll_ValueChanged(sender As Object, e As EventArgs) Handles HScroll.ValueChanged
        SliderScroll(Me.C1Chart2.ChartArea.AxisX, Me.C1Chart2.ChartGroups(0), HScroll)
    End Sub
    ''' <summary>
    ''' Inverse of SliderScroll. It sets Maximum to the data maximum (100 when that floors to 0 or
    ''' less) and LargeChange to CInt(length/Maximum), which is 1 when Minimum is 0. SmallChange is
    ''' at least 2. The slider position comes from the current view start, and the bounds widen to
    ''' contain it. With data 0..1440 and view 540..900, sliderMax is 1438 and current is
    ''' 540/(1080/1438), about 719. At zScale 0 the slider is hidden.
    ''' </summary>
    Public Sub SetSlider(ByVal Ax As C1.Win.C1Chart.Axis, ByVal ChartGroup As C1.Win.C1Chart.ChartGroup, ByVal pSlider As HScrollBar, ByVal zScale As Integer)
        If Double.IsNaN(ChartGroup.ChartData.MaxX) Or Double.IsNaN(ChartGroup.ChartData.MaxY) Then Exit Sub

        Dim length As Double
        Dim sliderMax As Double
        Dim Max As Double
        Dim Min As Double

        If Ax.Name = "X" Then
            Max = ChartGroup.ChartData.MaxX
            Min = ChartGroup.ChartData.MinX
        Else
            Max = ChartGroup.ChartData.MaxY
            Min = ChartGroup.ChartData.MinY
        End If

        With pSlider
            Dim cValue As Integer = .Value

            If Math.Floor(Max) > 0 Then
                .Maximum = CInt(Max)
            Else : .Maximum = 100
            End If
            length = (.Maximum) - (.Minimum)
            .LargeChange = CInt(length / .Maximum)
            .SmallChange = CInt(.LargeChange / (2 ^ zScale))
            If .SmallChange < 2 Then
                .SmallChange = 2
            End If

            Dim chartLength As Double = Ax.Max - Ax.Min
            sliderMax = pSlider.Maximum - (pSlider.LargeChange + 1)

            Dim current As Double

            If sliderMax < 1 Then
                current = 0
            Else
                current = Ax.Min - Min
                If ((Max - chartLength - Min) <> 0) And current <> 0 Then current /= ((Max - chartLength - Min) / (sliderMax))
            End If

            If current < .Minimum Then .Minimum = CInt(current)
            If current > .Maximum Then .Maximum = CInt(current)

            .Value = CInt(current)

        End With


        If zScale = 0 Then pSlider.Visible = False Else pSlider.Visible = True

    End Sub

    Private Sub FormTrendPlotChart_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick

    End Sub
    ''' <summary>
    ''' Returns only new filler rows, never the originals: one per missing minute between
    ''' consecutive rows, one per minute from the top of the first row's hour up to that row, and a
    ''' run after the last row. Each filler has seconds dropped, the filler data_value, and
    ''' lc_status copied from the row at the loop index (or from the last row when the index is out
    ''' of range). Its time is also recorded in dateMOCKList. The input must be sorted and
    ''' non-empty.
    ''' </summary>
    Public Function EachInterval(ByVal orgData() As Datum) As List(Of Datum)

        Dim ls As New List(Of Datum)
        Dim fDate As Datum = orgData(0)
        Dim eDate As Datum = orgData(orgData.Length - 1)
        Dim dateFD As DateTime = New DateTime(fDate.gmt_event.Year, fDate.gmt_event.Month, fDate.gmt_event.Day, fDate.gmt_event.Hour, 0, 0, 0)
        Dim dateED As DateTime = New DateTime(eDate.gmt_event.Year, eDate.gmt_event.Month, eDate.gmt_event.Day, eDate.gmt_event.Hour, 0, 0, 0).AddHours(1)

        Dim cMinFT As Integer = DateDiff(DateInterval.Minute, dateFD, fDate.gmt_event)
        Dim cMinED As Integer = DateDiff(DateInterval.Minute, eDate.gmt_event, dateED)

        Dim hDFirstPackage As Datum = fDate
        Dim listDF As List(Of Datum) = orgData.ToList(), iC As Integer = 0
        Dim dNext As DateTime
        Dim dCurrent As DateTime
        'get missing rows from origin data
        'to orgin data insert row if minute + 1 is not equal as minute of next data
        For i = 0 To orgData.Length - 2


            dCurrent = orgData(i).gmt_event
            dNext = orgData(i + 1).gmt_event

            Dim [cBool] As Boolean = True
            ' Steps one minute at a time until the next row falls in the same or the following
            ' minute, also across an hour. Example: rows at 10:05 and 10:08 add fillers at 10:06
            ' and 10:07, and rows at 10:59 and 11:00 add none.
            While [cBool]

                If dNext.Ticks \ TimeSpan.TicksPerMinute - dCurrent.Ticks \ TimeSpan.TicksPerMinute <= 1 Then
                    [cBool] = False
                Else
                    dCurrent = dCurrent.AddMinutes(1)
                    Dim newD As Datum = New Datum() With {.gmt_event = New Date(dCurrent.Year, dCurrent.Month, dCurrent.Day, dCurrent.Hour, dCurrent.Minute, 0, 0), .data_value = "0.00123456789", .lc_status = orgData(i).lc_status}
                    If dateMOCKList.Contains(newD.gmt_event) = False Then
                        dateMOCKList.Add(newD.gmt_event)
                    End If


                    ls.Add(newD)

                End If
            End While
        Next

        ' A first row at 10:05 gives cMinFT = 5 and fillers at 10:00 to 10:04.
        For i = 0 To cMinFT - 1

            Dim secondaryDate As Datum
            If i >= orgData.Length - 1 Then
                secondaryDate = New Datum() With {.gmt_event = New Date(fDate.gmt_event.Year, fDate.gmt_event.Month, fDate.gmt_event.Day, fDate.gmt_event.Hour, i, 0, 0), .data_value = "0.00123456789", .lc_status = orgData(orgData.Length - 1).lc_status}

            Else
                secondaryDate = New Datum() With {.gmt_event = New Date(fDate.gmt_event.Year, fDate.gmt_event.Month, fDate.gmt_event.Day, fDate.gmt_event.Hour, i, 0, 0), .data_value = "0.00123456789", .lc_status = orgData(i).lc_status}
            End If
            If dateMOCKList.Contains(secondaryDate.gmt_event) = False Then
                dateMOCKList.Add(secondaryDate.gmt_event)
            End If

            ls.Add(secondaryDate)
        Next

        Dim lastPackageD As DateTime = eDate.gmt_event
        ' A last row at 10:37 gives cMinED = 23, so the loop runs 24 times and adds 10:38 through
        ' 11:01. The loop runs at least once, so the result is non-empty for any non-empty input.
        For i = 0 To cMinED
            lastPackageD = lastPackageD.AddMinutes(1)
            Dim secondaryDate As Datum
            If i >= orgData.Length - 1 Then
                secondaryDate = New Datum() With {.gmt_event = New Date(lastPackageD.Year, lastPackageD.Month, lastPackageD.Day, lastPackageD.Hour, lastPackageD.Minute, 0, 0), .data_value = "0.00123456789", .lc_status = orgData(orgData.Length - 1).lc_status}

            Else
                secondaryDate = New Datum() With {.gmt_event = New Date(lastPackageD.Year, lastPackageD.Month, lastPackageD.Day, lastPackageD.Hour, lastPackageD.Minute, 0, 0), .data_value = "0.00123456789", .lc_status = orgData(i).lc_status}
            End If
            If dateMOCKList.Contains(secondaryDate.gmt_event) = False Then
                dateMOCKList.Add(secondaryDate.gmt_event)
            End If
            ls.Add(secondaryDate)
        Next
        Return ls
    End Function
    ''' <summary>
    ''' Appends the fillers after the original rows without sorting, which is why chartNew sorts
    ''' again. The Nothing branch applies only when EachInterval returns no rows.
    ''' </summary>
    Public Function createMissingDates(ByVal orgDateVal() As Datum) As Datum()
        Dim pDL = EachInterval(orgDateVal)
        If pDL.Count > 0 Then
            Dim newOrg As List(Of Datum) = orgDateVal.ToList()
            newOrg.AddRange(pDL)
            Return newOrg.ToArray
        Else
            Return Nothing
        End If

    End Function
End Class
