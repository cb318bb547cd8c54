Option Strict Off
Option Explicit On

Imports C1.Win.C1Chart

Partial Public Class Charting
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'M:ChartManager:CenterAxisOnZero
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub CenterAxisOnZero(ByVal t_Axis As Axis, ByVal axMax As Double, ByVal axMin As Double)
        'center the wave vertically on the axis
        If axMax < t_Axis.Min Then
            ' Min and Max are set in whichever order keeps Min at or below Max between the two
            ' assignments. This holds as long as axMin is not above axMax. If the new range
            ' lies wholly below the old Min, Min is lowered first.
            t_Axis.Min = axMin
            t_Axis.Max = axMax
        Else
            t_Axis.Max = axMax
            t_Axis.Min = axMin
        End If

        ' The range is made symmetric about zero using the larger magnitude. For example,
        ' -2..5 becomes -5..5 and -8..3 becomes -8..8. Equal magnitudes take the Else branch.
        If Math.Abs(t_Axis.Min) < Math.Abs(t_Axis.Max) Then
            t_Axis.Min = (-Math.Abs(t_Axis.Max))
        Else
            t_Axis.Max = Math.Abs(t_Axis.Min)
        End If

        t_Axis.OnTop = True
        t_Axis.Origin = 0
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'M:ChartManager:CenterAxisOnPoint(ByRef C1Chart, ByVal Single, ByVal Byte, [ByVal Byte = 0])
    'Centers the x (or y) axis v onto point p of group i.
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub CenterAxisOnPoint(ByRef c As C1.Win.C1Chart.C1Chart, ByVal Point As Single, ByVal grp As Byte, Optional ByVal Ax As Byte = 0)
        Try

            'get chart information
            Dim rng As Single = c.ChartArea.Axes(Ax).Max - c.ChartArea.Axes(Ax).Min
            Dim maxVal As Single
            Dim minVal As Single
            If Ax = 0 Then
                maxVal = c.ChartGroups(grp).ChartData.MaxX
                minVal = c.ChartGroups(grp).ChartData.MinX
            Else
                maxVal = c.ChartGroups(grp).ChartData.MaxY
                minVal = c.ChartGroups(grp).ChartData.MinY
            End If
            Dim axs As C1.Win.C1Chart.AxesCollection = c.ChartArea.Axes


            Dim maxed As Boolean
            ' The names are the other way round from what they do. maxed means the window
            ' would start before the data does, and mined means it would end after the data
            ' does.
            If minVal > Point - rng / 2 Then maxed = True
            Dim mined As Boolean
            If maxVal < Point + rng / 2 Then mined = True

            ' With rng 10 and data from 0 to 100: Point 3 gives 0..10, Point 98 gives 90..100,
            ' and Point 50 gives 45..55. If the data is narrower than rng, maxed wins and the
            ' window starts at the data minimum. The colon part runs only in the last Else.
            If maxed Then maxVal = minVal + rng Else If mined Then minVal = maxVal - rng Else minVal = Point - rng / 2 : maxVal = Point + rng / 2

            ' The same ordering rule as in CenterAxisOnZero. A range wholly above the current
            ' Max raises Max first.
            If minVal > axs(Ax).Max Then
                axs(Ax).Max = maxVal
                axs(Ax).Min = minVal
            Else
                axs(Ax).Min = minVal
                axs(Ax).Max = maxVal
            End If

        Catch ex As System.OverflowException
            Debug.DisplayError(ex, "")
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'M:ChartManager:MatchYScales(ByRef C1Chart, [ByVal Byte = 0])
    ' Matches the scaling of graphs on the y-axis to overlayed data
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub MatchYScales(ByRef Chart As C1.Win.C1Chart.C1Chart, Optional ByVal group As Byte = 0)

        Dim grps As ChartGroups = Chart.ChartGroups
        With Chart.ChartArea
            ' Flat data sets Max from the data value. Otherwise the axis is only ever widened
            ' to take in the group's Y data and is never narrowed.
            If grps(group).ChartData.MaxY = grps(group).ChartData.MinY Then
                .AxisY.Max = grps(group).ChartData.MaxY + 1.0E-20
            ElseIf grps(group).ChartData.MaxY > .AxisY.Max Then : .AxisY.Max = grps(group).ChartData.MaxY
            End If
            If grps(group).ChartData.MinY < .AxisY.Min Then : .AxisY.Min = grps(group).ChartData.MinY
            End If
        End With

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'M:ChartManager:SeriesDetermination(ByRef C1Chart, [ByVal Integer = 1])
    'Summary
    '   Determines the index of the last shown line
    'Parameters
    'Return Value
    '   the index of the last shown line
    'Remarks
    'Tested By
    'Version   Date        Comments
    '   1    9/21/00    Created
    'Calls
    'Called by
    'Example
    'See Also
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function SeriesDetermination(ByRef Chart As C1.Win.C1Chart.C1Chart, Optional ByVal Group As Integer = 1) As Long
        Dim i As Long
        ' Returns -1 when the list is empty or nothing is shown. Group defaults to 1 here, not
        ' to 0.
        SeriesDetermination = -1

        With Chart.ChartGroups(Group).ChartData.SeriesList
            For i = 0 To .Count - 1
                If .Item(i).Display = SeriesDisplayEnum.Show Then
                    SeriesDetermination = i
                End If
            Next i
        End With

    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' M:ChartManager:MoveVerticle
    ' Summary
    '   Moves a vertical line to the wanted point
    ' Parameters
    ' Return Value
    ' Remarks
    ' Tested By
    ' Version   Date        Comments
    '   1    5/3/98      Created
    ' Calls
    ' Called by
    ' Example
    ' See Also
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub MoveVerticle(ByVal vCursor As C1.Win.C1Chart.ChartDataSeries, _
        ByVal xIndex As Double, Optional ByVal y0Index As String = "", Optional ByVal y1Index As String = "")
        Dim xArr(1) As Double
        Dim yArr(1) As Double

        'Set the x - index of the vertical line
        xArr(0) = xIndex
        xArr(1) = xIndex

        'Set the y - index of the vertical line
        If y0Index = "" Then
            yArr(0) = CDbl(vCursor.Y(0))
        Else
            yArr(0) = Val(y0Index)
        End If
        If y1Index = "" Then
            yArr(1) = CDbl(vCursor.Y(1))
        Else
            yArr(1) = Val(y1Index)
        End If

        ' CopyDataIn replaces the series data with exactly these two points.
        vCursor.X.CopyDataIn(xArr)
        vCursor.Y.CopyDataIn(yArr)
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'M:ChartManager:MoveHCursorTo(C1.Win.C1Chart.ChartDataSeries,Double,[String = ],[String = ])
    'Summary
    '   Moves the horizontal line to the requested point.
    'Parameters
    'Return Value
    'Remarks
    'Tested By
    'Version   Date        Comments
    '   1    5/4/98      Created
    'Calls
    'Called by
    'Example
    'See Also
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub MoveHCursorTo(ByVal hCursor As C1.Win.C1Chart.ChartDataSeries, _
                             ByVal yIndex As Double, _
                             Optional ByVal x0Index As String = "", _
                             Optional ByVal x1Index As String = "")
        Dim yArr(1) As Double
        Dim xArr(1) As Double

        'Set the y - index of the horizontal line
        yArr(0) = yIndex
        yArr(1) = yIndex

        'Set the x - index of the horizontal line
        If x0Index = "" Then
            xArr(0) = CDbl(hCursor.X(0))
        Else
            xArr(0) = Val(x0Index)
        End If
        If x1Index = "" Then
            xArr(1) = CDbl(hCursor.X(1))
        Else
            xArr(1) = Val(x1Index)
        End If

        'Set the cursor to this point
        hCursor.Y.CopyDataIn(yArr)
        hCursor.X.CopyDataIn(xArr)
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'M:ChartManager:GetPeakAtX(C1.Win.C1Chart.ChartDataSeries,Double,Integer,[Single = 0],[Integer = 0],[Boolean = False])
    'Summary
    '   Finds the highest peak at or surrounding the point requested
    'Parameters
    'Return Value
    '   the X value of the highest peak
    'Remarks
    'Tested By
    'Version   Date        Comments
    '   1    9/27/00     Fixed bug, when center point is at the 0 point
    '   1    5/9/00      Created
    'Calls
    'Called by
    'Example
    'See Also
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function GetPeakAtX(ByVal peak_chart_data_series As C1.Win.C1Chart.ChartDataSeries, _
                                     ByVal center_value As Double, _
                                     ByVal tolerance_value As Integer, _
                                     Optional ByRef return_y_peak As Single = 0, _
                                     Optional ByRef return_array_location_of_peak As Integer = 0, _
                                     Optional ByVal run_dave_interface As Boolean = False) As Single
        Dim ArraySize As Long
        Dim i As Long
        Dim halfwayIndex As Double
        Dim CenterIndex As Long
        Dim BottomInd As Long
        Dim TopIndex As Long
        Dim xPeak As Single


        'Make sure there is data to check on
        ArraySize = peak_chart_data_series.Length


        'Find the Index that represents the middle of the two known 
        'points halfway post LM and Halfway Pre LM
        CenterIndex = ArraySize - 1
        For i = 0 To ArraySize - 1
            ' X must be ascending. This finds the first sample to the right of center_value,
            ' then picks whichever of it and its left neighbour is nearer. For example, with X
            ' 10 and 12, a center of 11.5 is past the midpoint 11, so index i is taken. A
            ' center exactly on the midpoint takes i - 1.
            If center_value < peak_chart_data_series.X(i) Then
                If i > 0 Then
                    halfwayIndex = (peak_chart_data_series.X(i) + peak_chart_data_series.X(i - 1)) / 2
                    'See if the cursor is more inline with index i, or index i - 1,
                    'then set the found index appropriately
                    If center_value > halfwayIndex Then
                        CenterIndex = i
                    Else
                        CenterIndex = i - 1
                    End If
                Else
                    CenterIndex = 0
                End If
                Exit For
            End If

        Next

        'Calculate the bottom and top index values.
        BottomInd = CenterIndex - tolerance_value
        TopIndex = CenterIndex + tolerance_value

        run_dave_interface = False

        'Change request (3/9/2015). Exact Center must be found
        'not resulting peak of size window. This requief offset of center value
        'to the left by a 1/4 of the tolerance value
        If run_dave_interface Then
            BottomInd = CenterIndex - (2 * tolerance_value)
            TopIndex = CenterIndex - (0.25 * tolerance_value)

        End If

        'Check bounderies for a negative or out of range value
        If CenterIndex < 0 Or CenterIndex > ArraySize Then
            GoTo egress
        End If

        If BottomInd < 0 Then BottomInd = 0
        If TopIndex > ArraySize - 1 Then TopIndex = ArraySize - 1


        'Now perform some analysis for a revised PEak and/or locatin
        return_y_peak = CType(peak_chart_data_series.Y(BottomInd), Single)
        xPeak = CType(peak_chart_data_series.X(BottomInd), Single)
        return_array_location_of_peak = BottomInd

        'Check for a new local Peak
        For i = BottomInd + 1 To TopIndex
            ' The strict comparison keeps the leftmost point when two heights are equal.
            If return_y_peak < peak_chart_data_series.Y(i) Then
                'New Peak Found capture the data
                return_y_peak = CType(peak_chart_data_series.Y(i), Single)
                xPeak = CType(peak_chart_data_series.X(i), Single)
                return_array_location_of_peak = i
            End If
        Next


        GetPeakAtX = xPeak
egress:
        Exit Function

    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'M:ChartManager:MoveMarker(C1.Win.C1Chart.C1Chart,Integer,Integer,Byte,C1.Win.C1Chart.ChartDataSeries,[C1.Win.C1Chart.ChartDataSeries = Nothing])
    'Summary
    '   Moves a marker given a graph, the x and y pix values, and an axis
    'Parameters
    'Return Value
    'Remarks
    '   Chart - The chart in question
    '   xC - the x pix value for the marker
    '   yC - the y pix value
    '   grp - the axis group to use
    '   vLine - the vertical line
    '   hLine - the horizontal line
    'Tested By
    'Version   Date        Comments
    '   1    11/4/97     Created
    'Calls
    'Called by
    'Example
    'See Also
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub MoveMarker(ByVal chart As C1.Win.C1Chart.C1Chart, _
                          ByVal xC As Integer, _
                          ByVal yC As Integer, _
                          ByVal grp As Byte, _
                          ByVal vLine As C1.Win.C1Chart.ChartDataSeries, _
                          Optional ByVal hLine As C1.Win.C1Chart.ChartDataSeries = Nothing)
        Dim xDat As Single
        Dim yDat As Single
        Dim group As ChartGroup = chart.ChartGroups(grp)
        Dim plotArea As Area = chart.ChartArea
        group.CoordToDataCoord(xC, yC, xDat, yDat)

        Dim axisX As Double()
        Dim axisY As Double()

        With group.ChartData
            ' X is checked against both the data extents and the visible X axis, but Y only
            ' against the data. A click outside these does nothing.
            If xDat > .MaxX Or xDat < .MinX Or xDat > plotArea.AxisX.Max Or xDat < plotArea.AxisX.Min Or yDat > .MaxY Or yDat < .MinY Then Exit Sub
        End With

        Dim i As Single
        Dim tser As ChartDataSeries = chart.ChartGroups(grp).ChartData.SeriesList(0)
        ' This snaps to the nearer of the two samples in series 0 that bracket xDat, with ties
        ' going to the left sample. X must be ascending. If no pair brackets xDat, the loop
        ' leaves i at the last index, so the line goes to the last sample.
        For i = 0 To tser.Length - 2
            If (tser.X(i) <= xDat) And (tser.X(i + 1) >= xDat) Then
                Dim diff1 As Single
                Dim diff2 As Single
                diff1 = tser.X(i + 1) - xDat
                diff2 = xDat - tser.X(i)
                If diff1 < diff2 Then : i = i + 1
                End If
                Exit For
            End If
        Next i

        axisX = New Double() {CDbl(tser.X(i)), CDbl(tser.X(i))}
        ' The vertical line covers the group's data Y range, not the axis range.
        axisY = New Double() {group.ChartData.MinY, group.ChartData.MaxY}

        With vLine
            .X.CopyDataIn(axisX)
            .Y.CopyDataIn(axisY)
            .Display = SeriesDisplayEnum.Show
        End With

        Dim haxisX() As Double
        Dim haxisY() As Double


        'Set the coordinate values for the horizontal line
        If Not IsNothing(hLine) Then
            ' The horizontal line uses the raw clicked Y and is not snapped. It covers the
            ' data X range. Its Display is left as it was.
            haxisX = New Double() {CDbl(group.ChartData.MinX), CDbl(group.ChartData.MaxX)}
            haxisY = New Double() {CDbl(yDat), CDbl(yDat)}

            With hLine
                .X.CopyDataIn(haxisX)
                .Y.CopyDataIn(haxisY)
            End With
        End If
    End Sub


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'M:ChartManager:MoveToPeak(C1.Win.C1Chart.C1Chart,Int16,Int16,Double)
    'Summary
    'Moves the line to the passed x value
    'Parameters
    'Return Value
    'Remarks
    'Tested By
    'Version   Date        Comments
    '   1    5/16/00     Created
    'Calls
    'Called by
    'Example
    'See Also
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub MoveToPeak(ByVal chart As C1.Win.C1Chart.C1Chart, _
                          ByVal grp As Short, _
                          ByVal series As Short, _
                          ByVal xVal As Double)
        ' The first two X values are changed in place. Y is untouched, and the series must
        ' already hold at least two points.
        With chart.ChartGroups(grp).ChartData.SeriesList(series)
            .X(0) = xVal
            .X(1) = xVal
        End With
    End Sub


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' M:ChartManager:MoveMarkerBy
    '	Summary
    '	Move a vertical line by a programatically entered amount of amt sign. The change
    '	is performed using the following formula:  new position = old position + change.
    '	Parameters
    '		chart - chart to move the cursor on
    '		Axis - the cursor to move
    '		grp - the axis group to use
    '	Return Value
    '	Remarks
    '	Tested By
    '	Version		Date		Comments
    '		1		11/11/94	Created
    '	Calls
    '	Called by
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub MoveMarkerBy(ByVal chart As C1.Win.C1Chart.C1Chart, _
                            ByVal Axis As C1.Win.C1Chart.ChartDataSeries, _
                            ByVal grp As Byte, _
                            ByVal XorY As Char, _
                            ByVal Change As Double)
        ' The comparison is case-sensitive. Any value other than "Y" moves along X.
        If XorY = "Y" Then
            Dim axis_array As Double()
            axis_array = New Double(1) {}
            Dim max As Double
            Dim min As Double
            max = chart.ChartArea.AxisY.Max
            min = chart.ChartArea.AxisY.Min
            ' Change is in Y data units. The clamp applies only in the direction of travel.
            ' For example, with Max 10, Y(0) 9 and Change 2, the line lands on 10. A line
            ' already above Max that moves down is not clamped.
            axis_array(0) = Axis.Y(0) + Change
            If (axis_array(0) > max) And Change > 0 Then
                axis_array(0) = max
            ElseIf axis_array(0) < min And Change < 0 Then
                axis_array(0) = min
            End If
            axis_array(1) = axis_array(0)
            Axis.Y.CopyDataIn(axis_array)
            Exit Sub
        End If

        Dim axisX() As Double
        axisX = New Double(1) {}
        Dim i As Single
        Dim tser As ChartDataSeries = chart.ChartGroups(grp).ChartData.SeriesList(0)
        ' In the X branch, Change is a number of samples. The cursor starts from the first
        ' sample at or to the right of it, comparing to 4 decimals. For example, a cursor on
        ' sample 10 with Change -3 moves to sample 7. At either end of the series, a step
        ' outward keeps the same sample.
        For i = 0 To tser.Length - 1
            If CDbl(Format(Axis.X(0), "#.0000")) <= CDbl(Format(tser.X(i), "#.0000")) Then
                If Not ((i = tser.Length - 1 And Change > 0) Or (i = 0 And Change < 0)) Then
                    i = i + Change
                    If i < 0 Then i = 0
                    If i > tser.Length - 1 Then i = tser.Length - 1
                End If
                Exit For
            End If
        Next i

        ' If the target sample is outside the visible X axis in the direction of travel, the
        ' cursor stays where it is.
        If (tser.X(i) > chart.ChartArea.AxisX.Max And Change > 0) _
        Or (tser.X(i) < chart.ChartArea.AxisX.Min And Change < 0) Then Exit Sub

        axisX(0) = CDbl(tser.X(i))
        axisX(1) = axisX(0)
        Axis.X.CopyDataIn(axisX)

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'M:ChartManager:getCompass(Single)
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function getCompass(ByVal x As Single) As LabelCompassEnum
        ' Degrees are mapped to label quadrants: up to 90 is NorthEast, up to 180 NorthWest,
        ' up to 270 SouthWest, and the rest SouthEast. Negative angles fall into NorthEast.
        Select Case x
            Case Is <= 90 : getCompass = LabelCompassEnum.NorthEast
            Case Is <= 180 : getCompass = LabelCompassEnum.NorthWest
            Case Is <= 270 : getCompass = LabelCompassEnum.SouthWest
            Case Else : getCompass = LabelCompassEnum.SouthEast
        End Select
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'M:ChartManager:SetAxisAnnoFormat(C1.Win.C1Chart.Axis)
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub SetAxisAnnoFormat(ByVal Ax As C1.Win.C1Chart.Axis)
        Dim annoFormat As String
        Dim annoFormat1 As String
        Dim axisCY As Double
        ' The magnitude that picks the label format: with Origin at 0 it is the larger of Max
        ' and -Min (the reach from zero), otherwise the axis span. For example, Min -3 and Max
        ' 2 with Origin 0 give 3.
        If Ax.Origin = 0 Then
            If Ax.Max > -Ax.Min Then
                axisCY = Ax.Max
            Else
                axisCY = -Ax.Min
            End If
        Else
            If Ax.Max >= 0 Then
                axisCY = Ax.Max - Ax.Min
            Else
                axisCY = Ax.Max - Ax.Min
            End If
        End If
        If axisCY < 5 Then
            ' The number is turned into text and cut after the first ".". InStr is 1-based, so
            ' its result is the 0-based index of the character after the point. For example,
            ' "0.0034" gives "0034". If there is no ".", the whole string is kept.
            Dim tmp As String = axisCY
            tmp = tmp.Substring(InStr(tmp, "."))
            Dim tmpLen As Integer = Len(tmp)
            Dim firstNonZero As Integer = -1
            ' Below 1, firstNonZero ends as the index of the first non-zero decimal digit
            ' minus one. For example, "0034" gives 1 and "5" gives -1. From 1 up to 5 it stays
            ' -1.
            If axisCY < 1 Then
                For firstNonZero = 0 To tmpLen - 1
                    If Not tmp.Substring(firstNonZero, 1) = "0" Then
                        firstNonZero = firstNonZero - 1
                        Exit For
                    End If
                Next firstNonZero
            End If
            annoFormat = "#0.0"
            annoFormat1 = "0."
            Dim j As Integer
            ' This adds firstNonZero + 1 zeros. For example, 0.0034 gives "#0.000" and "0.00",
            ' so UnitMajor is 0.005 and UnitMinor is 0.0025. Values from 0.5 up to 5 keep
            ' "#0.0", with ticks of 0.5 and 0.25.
            For j = 0 To firstNonZero
                annoFormat = annoFormat + "0"
                annoFormat1 = annoFormat1 + "0"
            Next j
            Ax.UnitMajor = Val(annoFormat1 + "5")
            Ax.UnitMinor = Val(annoFormat1 + "25")
        Else
            ' At 5 or more, the units come from the count of integer digits, not from the
            ' value itself. For example, 250 has 3 digits, so UnitMajor is 3 and UnitMinor is
            ' 1.5.
            Dim tmpLen As Integer = Len(Format(axisCY, "#"))
            annoFormat = "#0"
            Ax.UnitMajor = tmpLen * 1
            Ax.UnitMinor = tmpLen * 0.5
        End If

        Ax.AnnoFormatString = annoFormat
        Ax.AutoMajor = True
        Ax.AutoMinor = True

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'M:ChartManager:convertRGBStringToInteger(String)
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function convertRGBStringToInteger(ByVal display_color As String) As Integer
        Dim rgb_str_values() As String
        rgb_str_values = Split(display_color, ",")
        Dim red As Integer = rgb_str_values(0)
        Dim green As Integer = rgb_str_values(1)
        Dim blue As Integer = rgb_str_values(2)
        ' The text must be "r,g,b" with at least three parts. RGB puts red in the low byte.
        ' For example, "0,0,255" gives 16711680.
        convertRGBStringToInteger = RGB(red, green, blue)
    End Function


    ' Function that convert a color integer to a string value.
    Public Function convertIntegerToHex(ByVal ColorInt As Integer) As String
        Dim basicHex As String
        ' Hex is uppercase and is padded on the left to 6 digits. For example, 255 gives
        ' "0000FF". A value built by RGB reads blue, green, red, so RGB(255,0,0) gives
        ' "0000FF". Negative values give 8 digits and get no padding.
        basicHex = Hex(ColorInt)

        Const KnownLen As Short = 6
        Dim curLen As Short = CShort(Len(basicHex))
        If curLen < 6 Then
            Dim padding As String
            padding = Mid("000000", 1, KnownLen - curLen)
            basicHex = padding & basicHex
        End If
        convertIntegerToHex = basicHex


    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'M:ChartManager:SetMarkerUse(C1.Win.C1Chart.C1Chart,Byte,Int16,Int16,Boolean,[Int16 = 1],[Int16 = 4])
    'Summary
    '   Sets the markers for a given chart
    'Parameters
    'Return Value
    'Remarks
    '   pass the markers positions
    'Tested By
    'Version   Date        Comments
    '   1    4/29/98     Created
    'Calls
    'Called by
    'Example
    'See Also
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub SetMarkerUse(ByVal chart As C1.Win.C1Chart.C1Chart, _
                  ByVal grp As Byte, _
                      ByVal StartLine As Short, _
                      ByVal TotalLine As Short, _
                      ByVal show As Boolean, _
                      Optional ByVal x As Short = 1, _
                      Optional ByVal sz As Short = 4)

        Dim EndLine As Short
        Dim ind As Integer

        Try

            'Calculate the last series that needs to be setup
            EndLine = CShort(StartLine + TotalLine - 1)
            With chart.ChartGroups(grp).ChartData.SeriesList
                If EndLine >= .Count Then EndLine = CShort(.Count - 1)
                If .Count < StartLine Then Exit Sub
                If .Count < EndLine Then EndLine = CShort(.Count)
                For ind = StartLine To EndLine
                    If show Then
                        ' Each shown series gets the next shape number after x. For example, x
                        ' = 1 gives series 2, 3 and 4 shapes 1, 2 and 3. A Cornsilk symbol is
                        ' swapped for Aquamarine.
                        .Item(ind).SymbolStyle.Shape = CType(x, C1.Win.C1Chart.SymbolShapeEnum)
                        .Item(ind).SymbolStyle.Size = sz
                        If .Item(ind).SymbolStyle.Color = Color.Cornsilk Then : .Item(ind).SymbolStyle.Color = Color.Aquamarine
                        End If
                        x = CShort(x + 1)
                    Else
                        .Item(ind).SymbolStyle.Shape = SymbolShapeEnum.None
                    End If
                Next ind
            End With
        Catch ex As System.Exception
            ' An error here leaves any series already processed as changed.
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'M:ChartManager:SetMarkerUseForPower(C1.Win.C1Chart.C1Chart,Byte,Int16,Int16,Boolean,[Int16 = 1],[Int16 = 4])
    'Summary
    '   Sets the markers(Data points) for a given chart associated power curves
    'Parameters
    'Return Value
    'Remarks
    '   pass the markers positions.  This routine was created to dynamically set the shape
    '   of data points used in AGC Responses.  In these graph there are six ElementID's, each with
    '   three different power values.  Depending on the StartLine value, this routine sets one
    '   shape for the first three data points, another for the next three, and a third for the rest.
    'Tested By
    'Version   Date        Comments
    '   1    3/26/10     Created
    'Calls
    'Called by
    'Example
    'See Also
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub SetMarkerUseForPower(ByVal chart As C1.Win.C1Chart.C1Chart, _
                      ByVal grp As Byte, _
                      ByVal StartLine As Short, _
                      ByVal TotalLine As Short, _
                      ByVal show As Boolean, _
                      Optional ByVal x As Short = 1, _
                      Optional ByVal sz As Short = 4)

        Dim EndLine As Short
        Dim ind As Integer


        'Calculate the last series that needs to be setup
        EndLine = CShort(StartLine + TotalLine - 1)
        With chart.ChartGroups(grp).ChartData.SeriesList
            If .Count < StartLine Then Exit Sub
            If .Count < EndLine Then EndLine = CShort(.Count)
            If EndLine >= .Count Then EndLine = CShort(.Count - 1)
            For ind = StartLine To EndLine
                If show Then
                    .Item(ind).SymbolStyle.Size = sz
                    ' Shapes depend on the absolute series index. With StartLine 0, indices
                    ' 0-2 get Tri, 3-5 get Dot and 6 onward get Box. Otherwise, indices below
                    ' 12 get Tri, 12-14 get Dot and 15 onward get Box.
                    If StartLine = 0 Then
                        ' For first
                        If ind < 3 Then
                            .Item(ind).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Tri
                        ElseIf ind < 6 Then
                            .Item(ind).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Dot
                        Else
                            .Item(ind).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Box

                        End If
                    Else
                        ' For the others
                        If ind < 12 Then
                            .Item(ind).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Tri
                        ElseIf ind < 15 Then
                            .Item(ind).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Dot
                        Else
                            .Item(ind).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Box

                        End If
                    End If

                Else
                    .Item(ind).SymbolStyle.Shape = SymbolShapeEnum.None
                End If

            Next ind
        End With

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'M:ChartManager:SetPatternUse(C1.Win.C1Chart.C1Chart,Byte,Int16,Int16,Boolean,[Int16 = 1])
    'Summary
    '   Sets the Patterns for a given chart
    'Parameters
    'Return Value
    'Remarks
    '   pass the Patterns positions
    'Tested By
    'Version   Date        Comments
    '   1    4/29/98     Created
    'Calls
    'Called by
    'Example
    'See Also
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub SetPatternUse(ByVal chart As C1.Win.C1Chart.C1Chart, _
                  ByVal grp As Byte, _
                      ByVal StartLine As Short, _
                      ByVal TotalLine As Short, _
                      ByVal show As Boolean, _
                      Optional ByVal x As Short = 1)

        Dim EndLine As Short
        Dim ind As Integer

        Try

            'Calculate the last series that needs to be setup
            EndLine = CShort(StartLine + TotalLine - 1)
            With chart.ChartGroups(grp).ChartData.SeriesList
                If EndLine >= .Count Then EndLine = CShort(.Count - 1)
                If .Count < StartLine Then Exit Sub
                If .Count < EndLine Then EndLine = CShort(.Count)
                For ind = StartLine To EndLine
                    If show Then
                        ' Patterns count up from x and wrap from 5 back to 0, not back to x.
                        ' For example, x = 3 gives 3, 4, 0, 1, 2, 3.
                        .Item(ind).LineStyle.Pattern = CType(x, LinePatternEnum)
                        x = CShort(x + 1)
                        If x = 5 Then x = 0
                    Else
                        ' Hidden patterns are reset to Solid, not kept.
                        .Item(ind).LineStyle.Pattern = LinePatternEnum.Solid
                    End If
                Next ind
            End With
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub


    Public Sub ChangeChartType(ByVal chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal GraphInfo() As String, ByRef newGraphType As C1.Win.C1Chart.Chart2DTypeEnum)
        Dim secGroup As Byte = getchGroup_Sec(ChGroup_Prm)
        Dim primSerCol As C1.Win.C1Chart.ChartDataSeriesCollection = chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList
        Dim secndSerCol As C1.Win.C1Chart.ChartDataSeriesCollection = chart.ChartGroups(secGroup).ChartData.SeriesList
        Dim tmpChartData As C1.Win.C1Chart.ChartData = Nothing

        Dim tmpChartArea As C1.Win.C1Chart.Area = chart.ChartArea

        'Set the passed graph type 
        chart.ChartGroups(ChGroup_Prm).ChartType = newGraphType

        chart.ChartGroups(secGroup).ChartType = newGraphType
        ' Note that since the second Axis is inheriting graphic parameters first group information it is
        ' possible to create a graph using group 0 that has none of the information needed to be 
        ' place on the second group. for thsi reason no parameters are transfered.

        Dim yValuePadIn As Single
        ' GraphInfo(0) is the graph kind, GraphInfo(1) the previous type as a number, and
        ' GraphInfo(2) the RIC subtype. Only "RIC" changes any axes.
        Select Case GraphInfo(0)
            Case "PIDA"

            Case "RIC"   'QPC-3647

                If newGraphType = C1.Win.C1Chart.Chart2DTypeEnum.XY Then 'QPC-5993

                    If GraphInfo(2) = "IndImb" Then
                        ' note the value for the new group.
                        ShowRicIndmbalance(chart, ChGroup_Prm, GraphInfo)
                        ' Since the above showRicIndImbalance function is seting it self up as 
                        '  an XY graph set the Y axis' coordinated to the correct axis.
                        tmpChartArea.AxisY.Visible = False
                        tmpChartArea.AxisY2.Visible = True
                        tmpChartData = chart.ChartGroups(secGroup).ChartData

                        SetAxisAnnoFormat(tmpChartArea.AxisY2)
                    ElseIf GraphInfo(2) = "PhToPh" Then

                        ShowRicPhToPh(chart, ChGroup_Prm, GraphInfo)
                        tmpChartData = chart.ChartGroups(ChGroup_Prm).ChartData

                        SetAxisAnnoFormat(tmpChartArea.AxisY)
                    End If

                    ' Adds 20% of the data's Y span to each side. For example, MinY 10 and
                    ' MaxY 60 give a pad of 10, so the axis runs from 0 to 70.
                    yValuePadIn = CType(((tmpChartData.MaxY - tmpChartData.MinY) * 0.2), Single)
                    'Find the min and max values for the graph
                    If tmpChartData.MaxY < tmpChartArea.AxisY.Max Then
                        tmpChartArea.AxisY.Min = CDbl(tmpChartData.MinY - yValuePadIn)
                        tmpChartArea.AxisY.Max = CDbl(tmpChartData.MaxY + yValuePadIn)
                    Else
                        tmpChartArea.AxisY.Max = CDbl(tmpChartData.MaxY + yValuePadIn)
                        tmpChartArea.AxisY.Min = CDbl(tmpChartData.MinY - yValuePadIn)
                    End If
                    ' GraphInfo(1) still holds the type before this change, so this applies
                    ' when going from Polar to XY. A polar radius does not go below 0.
                    If CDbl(GraphInfo(1)) = Chart2DTypeEnum.Polar And tmpChartArea.AxisY.Min < 0 Then
                        tmpChartArea.AxisY.Min = 0
                    End If
                    'Set the x min and max values
                    If tmpChartData.MaxX < tmpChartArea.AxisX.Max Then
                        tmpChartArea.AxisX.Min = tmpChartData.MinX
                        tmpChartArea.AxisX.Max = tmpChartData.MaxX
                    Else
                        tmpChartArea.AxisX.Max = tmpChartData.MaxX
                        tmpChartArea.AxisX.Min = tmpChartData.MinX
                    End If

                    tmpChartArea.AxisX.AutoMajor = True
                    tmpChartArea.AxisX.AutoMinor = True

                ElseIf newGraphType = Chart2DTypeEnum.Polar Then
                    ' Y2 is hidden first and then shown again only for IndImb.
                    chart.ChartArea.AxisY2.Visible = False
                    If GraphInfo(2) = "IndImb" Then
                        tmpChartArea.AxisY.Visible = False
                        tmpChartArea.AxisY2.Visible = True
                        tmpChartData = chart.ChartGroups(secGroup).ChartData
                    ElseIf GraphInfo(2) = "PhToPh" Then
                        tmpChartArea.AxisY.Visible = True
                        tmpChartArea.AxisY2.Visible = False
                        tmpChartData = chart.ChartGroups(ChGroup_Prm).ChartData
                    End If

                    yValuePadIn = CType(((tmpChartData.MaxY - tmpChartData.MinY) * 0.2), Single)

                    'Find the min and max values for the graph
                    'While both serietype have the same scale, using either series collection
                    'will suffice
                    If Not Single.IsNaN(yValuePadIn) Then
                        tmpChartArea.AxisY.Max = primSerCol(0).MaxY + yValuePadIn
                        tmpChartArea.AxisY.Min = primSerCol(0).MinY - yValuePadIn
                    End If

                    SetAxisAnnoFormat(tmpChartArea.AxisY)

                    ' Fixed polar angle ticks: major every 15 and minor every 7.5. Auto is
                    ' turned off so the chart keeps them.
                    tmpChartArea.AxisX.UnitMajor = 15
                    tmpChartArea.AxisX.UnitMinor = 7.5
                    tmpChartArea.AxisX.AutoMajor = False
                    tmpChartArea.AxisX.AutoMinor = False

                End If

            Case "DemodSpectrum"

            Case "CTimeDomain"

            Case "VCTimeDomain"

            Case "Phasor"

            Case "StartUp"

        End Select
        ' The new type is stored back as a number. The array is shared with the caller, so the
        ' caller sees the change, and the next call reads it as the previous type.
        GraphInfo(1) = CStr(newGraphType)
    End Sub

End Class
