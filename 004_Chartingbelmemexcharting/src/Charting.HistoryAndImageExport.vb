' Draws a history line chart on a C1Chart and saves charts as image files. GraphHistory copies a
' raw series-by-point matrix into a two-layer array, where layer 0 holds the primary group and
' layer 1 the secondary group. It sets up the chart through helper calls and hands the array to
' GraphHistoryData, which writes the points and fits the axes. saveChartToFileDialog takes a
' default name from chartNameFormatter, asks for a path and writes one or two images through
' chartToImage. The last folder used is shared through _ui. ClearGraphForNextTestLoop empties the
' first two primary series between loop iterations.
Option Strict Off
Option Explicit On
Imports System.Drawing.Printing
Imports System.Drawing
Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread
Imports belmemex.util
Imports System.Windows.Forms
Imports System.IO

Partial Public Class Charting

    ''' <summary>
    ''' Plots RawData, indexed as (series, point), as one line per series in the primary group, then
    ''' styles the series. Returns True on every path that does not throw.
    ''' </summary>
    Public Function GraphHistory(ByRef Chart As C1Chart, ByVal ChGroup_Prm As Byte, ByVal RawData As Object, ByVal RawDate As Object, ByVal NumGroups As Integer, ByVal TestNames As Object) As Boolean

        Const Title As String = "Graph"
        Dim ChGroup_Sec As Byte = getchGroup_Sec(ChGroup_Prm)
        Dim XStep As Double, XStart As Double, YStart As Double
        Dim i As Integer, j As Integer, k As Integer, l As Integer, p As Integer
        Dim GraphData(1, 1, 1) As Object
        p = RawData.GetLength(0)
        l = RawData.GetLength(1)
        ' The first dimension has two layers because GraphHistoryData reads group 0 from layer 0
        ' and group 1, when that group has series, from layer 1.
        ReDim GraphData(1, p - 1, l - 1)

        ' Set holes in graph array.
        For i = 0 To 1
            For j = 0 To p - 1
                For k = 0 To l - 1
                    GraphData(i, j, k) = 0.0
                Next k
            Next j
        Next i
        ' Only layer 0 receives RawData, so any secondary-group series is plotted as a flat line
        ' of zeros.
        For i = 0 To p - 1
            For j = 0 To l - 1
                GraphData(0, i, j) = RawData(i, j)
            Next j
        Next i

        XStep = 1
        XStart = 0
        YStart = 0

        InitializeChart(Chart, "")

        ' Groups and series must exist before GraphHistoryData runs, because it counts each
        ' group's series to decide which parts of GraphData to read.
        Call AddGroups(Chart, ChGroup_Prm, NumGroups, 1)

        Call SetGraphType(Chart, "Line", 1)

        Call GraphHistoryData(Chart, ChGroup_Prm, GraphData, XStart, XStep, YStart)

        ' Set after the data is loaded, so points equal to this value are treated as gaps rather
        ' than plotted.
        Chart.ChartGroups(ChGroup_Prm).ChartData.Hole = -99999999

        Call SetAnnotation(Chart, Title, ChGroup_Prm)

        Dim Series As ChartDataSeriesCollection
        Dim Series_Sec As ChartDataSeriesCollection
        Dim Colors(11) As System.Drawing.Color

        Chart.ChartGroups(0).ChartType() = C1.Win.C1Chart.Chart2DTypeEnum.XYPlot

        'Set Series Colors, label, line pattern and  symbol shapes.
        Series = Chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList
        Series_Sec = Chart.ChartGroups(ChGroup_Sec).ChartData.SeriesList

        Colors(0) = Color.Red
        Colors(1) = Color.Green
        Colors(2) = Color.Black
        Colors(3) = Color.Yellow
        Colors(4) = Color.Brown
        Colors(5) = Color.Blue
        Colors(6) = Color.Orange
        Colors(7) = Color.Olive
        Colors(8) = Color.Violet
        Colors(9) = Color.Teal
        Colors(10) = Color.Silver
        Colors(11) = Color.Pink

        Dim LineColor As Integer = 0
        Dim LinePattern As LinePatternEnum = LinePatternEnum.Solid
        Dim SymShape As SymbolShapeEnum = SymbolShapeEnum.Box
        ' Series n takes Colors(n), so this loop expects NumGroups to be no more than the 12
        ' colours and no more than the primary series count. TestNames must have a label at each
        ' of those indexes.
        For LineColor = 0 To NumGroups - 1
            Series(LineColor).LineStyle.Color = Colors(LineColor)
            Series(LineColor).Display = SeriesDisplayEnum.Show
            Series(LineColor).Label = TestNames(LineColor)
            Series(LineColor).LineStyle.Pattern = LinePattern
            Series(LineColor).SymbolStyle.Shape = SymShape
        Next LineColor
        ' Only series 0 gets RawDate as its X values; the other series keep the 0, 1, 2... X
        ' values written by GraphHistoryData.
        Series(0).X.CopyDataIn(RawDate)

        Series_Sec(0).LineStyle.Color = Color.Blue
        ' The secondary series is excluded from display and given an empty label, so it never
        ' shows in the plot or the legend.
        Series_Sec(0).Display = SeriesDisplayEnum.Exclude
        Series_Sec(0).Label = ""
        Series_Sec(0).LineStyle.Pattern = LinePattern
        Series_Sec(0).SymbolStyle.Shape = SymShape

        Dim chartAr As C1.Win.C1Chart.Area = Chart.ChartArea
        Dim chartG As ChartData = Chart.ChartGroups(ChGroup_Prm).ChartData

        Chart.Legend.Visible = True

        Return True
    End Function

    'Graph History Data: Graph the data points for each twave
    Public Function GraphHistoryData(ByVal Chart As C1Chart, ByVal ChGroup_Prm As Byte, ByVal Data As Object, _
                                     ByVal XStart As Double, ByVal XStep As Double, ByVal YStart As Double) As Boolean


        Dim ChGroup_Sec As Byte = getchGroup_Sec(ChGroup_Prm)
        Dim ChSet, GroupNum, SerNum, NumPoints As Integer
        ' Get maxY.
        Dim maxY As Integer = 500000000

        ' UBound gives the last index, not a count, so every point loop below runs from 0 to
        ' NumPoints inclusive.
        NumPoints = UBound(Data, 3)
        Dim YAxisMin As Double, DefYMin As Double, YAxisMax As Double

        Dim ChartGroups As ChartGroups = Chart.ChartGroups
        Dim tmpNumGroups As Integer
        ' Group 1 is read only when it has series; this means Data must have a second layer in
        ' that case.
        If ChartGroups(1).ChartData.SeriesList.Count > 0 Then tmpNumGroups = 2 Else tmpNumGroups = 1
        Dim tmpGrp As Integer
        Dim tmpSer As Integer

        For tmpGrp = 0 To tmpNumGroups - 1
            For tmpSer = 0 To ChartGroups(tmpGrp).ChartData.SeriesList.Count - 1
                For GroupNum = 0 To NumPoints
                    ' Keeps the smallest value below the starting 500000000 while skipping the
                    ' -100000000 marker. The result is rounded to Integer. For points 7,
                    ' -100000000 and 3 it ends at 3. With no valid points it stays at 500000000.
                    If Data(tmpGrp, tmpSer, GroupNum) < maxY And Data(tmpGrp, tmpSer, GroupNum) <> -100000000.0 Then
                        maxY = Data(tmpGrp, tmpSer, GroupNum)
                    End If
                Next GroupNum
            Next tmpSer
        Next tmpGrp

        ' Arrays to hold the graph data.
        Dim xData() As Single
        Dim yData() As Single
        ' Loop branch control.
        Dim EndCurve As Integer = NumPoints

        Dim i As Integer


        For ChSet = 0 To tmpNumGroups - 1
            For SerNum = 0 To ChartGroups(ChSet).ChartData.SeriesList.Count - 1

                ReDim xData(NumPoints)
                ReDim yData(NumPoints)

                ' Calculate the straight lines to connect points.
                For i = 0 To EndCurve
                    ' X is evenly spaced from XStart. With XStep 1 and XStart 0, the points land
                    ' at 0, 1, 2 and so on, and YStart shifts every Y by a constant.
                    xData(i) = CSng(i * XStep + XStart)
                    yData(i) = CSng(Data(ChSet, SerNum, i) + YStart)
                Next i

                With ChartGroups(ChSet).ChartData.SeriesList(SerNum)
                    .X.CopyDataIn(xData)
                    .Y.CopyDataIn(yData)
                End With

            Next SerNum
        Next ChSet
        ChartGroups = Nothing

        Dim Axes As C1.Win.C1Chart.AxesCollection = Chart.ChartArea.Axes
        Dim chartG As ChartData = Chart.ChartGroups(ChGroup_Prm).ChartData
        ' Axis 0 is X and axis 1 is Y. Both are fitted to the primary group only; the Y maximum
        ' gets 2% headroom, so a MaxY of 100 gives 102.
        Axes.Item(0).Min = 0
        Axes.Item(0).Max = chartG.MaxX
        YAxisMin = 0.05 * (chartG.MaxY - chartG.MinY)
        Axes.Item(1).Max = (chartG.MaxY * 1.02)
        If Not chartG.MinY = -100000000.0 Then
            ' With no marker value, the floor sits 2% below the lowest point: a MinY of 50 gives
            ' 49.
            Axes.Item(1).Min = chartG.MinY - (chartG.MinY * 0.02)
        Else
            ' When a marker value is the minimum, the floor falls back to the smallest valid value
            ' found above. If that value equals the top of the data, for example when every valid
            ' point is 10, the floor becomes 5 so the flat line stays visible.
            If Not maxY = chartG.MaxY Then
                Axes.Item(1).Min = maxY
            Else
                Axes.Item(1).Min = maxY - 5
            End If
        End If
        chartG = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Show file dialog and export image source --- C1Chart instance
    ''' </summary>
    ''' <param name="C1">C1Chart Instance</param>
    ''' <param name="chartName">Default name of saved chart</param>
    ''' <param name="C2">2nd  C1Chart instance (optional, if null, then only 1st image is saved)</param>
    ''' <param name="C2FileNameAddOn">String to use as the 2nd image file's name (optional)</param>
    ''' <param name="showMessage">Should show message box after saving the file</param>
    ''' <returns>True if the file has been saved</returns>
    Public Function saveChartToFileDialog(ByVal C1 As C1Chart, ByVal chartName As String, Optional C2 As C1Chart = Nothing, Optional C2FileNameAddOn As String = "", Optional showMessage As Boolean = True) As Boolean
        Dim dialog As New SaveFileDialog
        Dim result As DialogResult
        Dim filename As String

        Dim chartNameFormatted As String = chartNameFormatter(chartName)

        chartNameFormatted = General.RemoveIllegalFilePaths(chartNameFormatted)

        Try
            With dialog
                .DefaultExt = ".bmp"
                .Title = MultiLang.Translate("Save Graph Image As")
                .Filter = "Bitmap Image (*.bmp)|*.bmp|JPeg Image (*.jpg)|*.jpg|Gif Image (*.gif)|*.gif"
                .AddExtension = True
                ' The dialog opens in the folder last recorded by UpdateDefaultSaveLocation.
                .InitialDirectory = _ui.GetFileSaveLocation
                .OverwritePrompt = True
                .FilterIndex = 0
                .OverwritePrompt = True
                .FileName = chartNameFormatted
            End With

            result = dialog.ShowDialog()

            If result = DialogResult.OK Then
                filename = dialog.FileName

                _ui.UpdateDefaultSaveLocation(dialog.FileName)

                ' Overwrite was already confirmed by the dialog, so the old file is removed before
                ' writing and chartToImage can report success by the file existing.
                If File.Exists(filename) Then File.Delete(filename)


                'delete file if existant
                Dim imgType As Integer = 0
                Dim savePath As New System.IO.FileInfo(filename)
                ' The chosen extension, not the filter index, decides the format, and any other
                ' extension is written as a bitmap.
                Select Case savePath.Extension.ToLower
                    Case ".bmp"
                        imgType = 0
                    Case ".jpg"
                        imgType = 1
                    Case ".gif"
                        imgType = 2
                    Case Else
                        imgType = 0
                End Select

                If Not chartToImage(C1, filename, imgType, False) Then
                    MessageBox.Show(MultiLang.Translate("File could not be saved."), MultiLang.Translate("Save Results"), MessageBoxButtons.OK)
                    Return False
                End If
                If C2 IsNot Nothing Then
                    Dim secondFileName As String
                    ' Builds the second path from the first without its extension. For
                    ' C:\out\run.jpg with no add-on, the result is C:\out\run_secondImage.jpg.
                    Dim dotPos As Integer = savePath.FullName.LastIndexOf(".")
                    Dim len As Integer = savePath.FullName.Length
                    secondFileName = savePath.FullName.Remove(dotPos, len - dotPos) 'without extension
                    If C2FileNameAddOn <> "" Then
                        secondFileName += C2FileNameAddOn
                    Else
                        secondFileName += "_secondImage"
                    End If
                    ' If that name is taken, the first free numbered name is used, such as
                    ' run_secondImage_1.jpg and then run_secondImage_2.jpg.
                    If File.Exists(secondFileName & savePath.Extension.ToLower()) Then
                        Dim idx As Integer = 0
                        Do
                            idx += 1
                        Loop While File.Exists(secondFileName & "_" & idx & savePath.Extension.ToLower())
                        secondFileName = secondFileName & "_" & idx
                    End If
                    secondFileName = secondFileName & savePath.Extension.ToLower()
                    ' The result of the second save is not checked, so the function still returns
                    ' True when only the first image was written.
                    chartToImage(C2, secondFileName, imgType, False)
                End If
                ' Setting the function name as the return value means a cancelled dialog falls
                ' through and returns False.
                saveChartToFileDialog = True
                If showMessage Then MessageBox.Show(MultiLang.Translate("File saved successfully."), MultiLang.Translate("Save Results"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch e As Exception
            MessageBox.Show(MultiLang.Translate("File could not be saved."), MultiLang.Translate("Save Results"), MessageBoxButtons.OK)
            ' The user is shown the failure message, and the exception is then passed on to the
            ' caller.
            Throw e
        End Try
    End Function

    ''' <summary>
    ''' Detect if chart name is well formed, otherwise return a string with wrong characters removed
    ''' </summary>
    ''' <returns>String well formed</returns>
    Public Function chartNameFormatter(ByVal chartName As String) As String
        Dim res As String = ""
        Try
            ' Splits on "-" and treats the last piece as " date time suffix". For "Run - 3/7/2021
            ' 9:5:0 PM" the result is "Run - 20210307T090500PM".
            Dim tokens() As String = chartName.Split("-")
            If tokens.Length > 1 Then
                Dim date_dot_time As String = tokens(tokens.Length - 1)
                Dim date_time() As String = date_dot_time.Split(" ")
                ' Index 1 is the date because the last piece begins with a space, which makes
                ' element 0 empty; a piece without that leading space makes the parse fail and use
                ' the fallback.
                Dim date_tokens() As String = date_time(1).Split("/")
                Dim time_tokens() As String = date_time(2).Split(":")
                For idx As Integer = 0 To tokens.Length - 2
                    res += tokens(idx) & "-"
                Next
                'Day, month and year should be formatted with 2 digits (01, 02, 08...)
                Dim num As Integer
                ' The third date part comes first, then the first and second parts, each padded to
                ' at least two digits: 3/7/2021 becomes 20210307.
                num = CInt(date_tokens(2))
                res += " " + num.ToString("00")
                num = CInt(date_tokens(0))
                res += num.ToString("00")
                num = CInt(date_tokens(1))
                res += num.ToString("00")
                res += "T"
                'Time elements should be formatted with 2 digits too.
                For idx As Integer = 0 To time_tokens.Length - 1
                    num = CInt(time_tokens(idx))
                    res += num.ToString("00")
                Next
                ' Appends the last space-separated element, such as an AM/PM marker, with no
                ' separator.
                res += date_time(date_time.Length - 1)
            Else
                ' Names without a "-" skip parsing and only have ":" and "/" replaced so they can
                ' be used as file names.
                res = chartName.Replace(":", ".")
                res = res.Replace("/", "_")
            End If
        Catch ex As Exception
            'If there are any problem with the original chart name, we just remove the specific character and the string is returned normally.
            res = chartName.Replace(":", ".")
            res = res.Replace("/", "_")
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Generate image from existing chart --- It doesn't generate a file if the image couldn't be saved
    ''' </summary>
    ''' <param name="C1">C1Chart instance</param>
    ''' <param name="savePath">Save location address</param>
    ''' <param name="imageType">0 if bmp, 1 if jpg and 2 if gif </param>
    ''' <returns>True for success save</returns>
    Public Function chartToImage(ByVal C1 As C1Chart, _
                                 ByVal savePath As String, _
                                 Optional ByVal imageType As Integer = 0, _
                                 Optional showError As Boolean = False) As Boolean
        chartToImage = False
        Try
            ' The Using block disposes the chart image once it has been saved.
            Using img As Image = C1.GetImage()
            Dim imgFormat As System.Drawing.Imaging.ImageFormat

            Select Case imageType
                Case 0
                    imgFormat = Imaging.ImageFormat.Bmp
                Case 1
                    imgFormat = Imaging.ImageFormat.Jpeg
                Case 2
                    imgFormat = Imaging.ImageFormat.Gif
                Case Else
                    imgFormat = Imaging.ImageFormat.Bmp
            End Select

            img.Save(savePath, imgFormat)
            End Using

            ' Success is judged by the file existing after the save, not by the save call alone.
            chartToImage = IO.File.Exists(savePath)
        Catch ex As Exception
            ' Errors are shown only when showError is True; otherwise the caller sees just the
            ' False result.
            If showError Then MessageBox.Show(MultiLang.TranslateFormat("An error occurred while tring to sve the image - {0}", ex.Message), MultiLang.Translate("Error Saving File"))
            chartToImage = False
        End Try
    End Function

    '*************************************************************************************
    'This function clears the datapoints for the next test loop iteration
    '*************************************************************************************
    Public Function ClearGraphForNextTestLoop(ByRef Chart As C1Chart, ByVal ChGroup_Prm As Byte) As Boolean


        Dim Ser As ChartDataSeries
        Dim Ser_Sec As ChartDataSeries


        Try
            ' Clears the first two series of the primary group only; any further series keep their
            ' points. A group with fewer than two series throws, and the exception is passed to
            ' the caller.
            Ser = Chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList(0)
            Ser.X.Clear()
            Ser.Y.Clear()
            Ser_Sec = Chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList(1)
            Ser_Sec.X.Clear()
            Ser_Sec.Y.Clear()

            Return True

        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
