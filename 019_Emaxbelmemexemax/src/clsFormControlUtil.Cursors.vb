Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread

''' <summary>
''' The cursor tables and labels of the spectrum windows (Add Tables / Add Labels / Add Both). Each
''' window keeps its cursor grid as the field GridCursor (or gridSpectrum) and its chart as chart:
''' column 0 holds the row names, column 1 the live cursor, stored cursors follow from column 2, and
''' row 0's Tag holds the point index the cursor stands on (as ConvertTablesAndLabels reads it).
''' </summary>
Partial Public Class ClsFormControlUtil

    Private Function FindMember(Of T As Class)(ParamArray names() As String) As T
        Const flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
        For Each member_name In names
            Dim type As Type = Me.GetType()
            While type IsNot Nothing
                Dim field = type.GetField(member_name, flags)
                If field IsNot Nothing Then
                    Dim value = TryCast(field.GetValue(Me), T)
                    If value IsNot Nothing Then Return value
                End If
                Dim prop = type.GetProperty(member_name, flags Or Reflection.BindingFlags.DeclaredOnly)
                If prop IsNot Nothing AndAlso prop.GetIndexParameters().Length = 0 Then
                    Dim value = TryCast(prop.GetValue(Me, Nothing), T)
                    If value IsNot Nothing Then Return value
                End If
                type = type.BaseType
            End While
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Keeps the live cursor: add_table copies its column into a new stored column of the cursor grid;
    ''' add_label puts its values as a label on the chart at the cursor's point of the first series.
    ''' </summary>
    Protected Sub AddTableLabel(ByVal add_table As Boolean, ByVal add_label As Boolean)
        Dim grid = FindMember(Of FpSpread)("GridCursor", "gridCursor", "gridSpectrum")
        If grid Is Nothing Then Exit Sub
        Dim sheet As SheetView = grid.ActiveSheet
        If sheet.ColumnCount < 2 Then Exit Sub
        Dim point_index As Object = sheet.Cells(0, 1).Tag
        If add_table Then
            Dim column As Integer = sheet.ColumnCount
            sheet.ColumnCount = column + 1
            sheet.ColumnHeader.Cells(0, column).Text = MultiLang.Translate("Cursor") & " " & (column - 1).ToString
            For row As Integer = 0 To sheet.RowCount - 1
                sheet.Cells(row, column).Text = sheet.Cells(row, 1).Text
            Next
            sheet.Cells(0, column).Tag = point_index
        End If
        If add_label Then
            Dim chart = FindMember(Of C1Chart)("chart")
            If chart Is Nothing OrElse chart.ChartGroups(0).ChartData.SeriesList.Count = 0 Then Exit Sub
            Dim text As New System.Text.StringBuilder
            For row As Integer = 0 To sheet.RowCount - 1
                Dim value As String = sheet.Cells(row, 1).Text
                If String.IsNullOrEmpty(value) Then Continue For
                If text.Length > 0 Then text.AppendLine()
                text.Append(sheet.Cells(row, 0).Text & " " & value)
            Next
            Dim label As Label = chart.ChartLabels.LabelsCollection.AddNewLabel()
            label.Text = text.ToString
            label.Connected = True
            label.Compass = LabelCompassEnum.North
            If point_index IsNot Nothing AndAlso IsNumeric(point_index) Then
                label.AttachMethod = AttachMethodEnum.DataIndex
                label.AttachMethodData.GroupIndex = 0
                label.AttachMethodData.SeriesIndex = 0
                label.AttachMethodData.PointIndex = CInt(point_index)
            Else
                label.AttachMethod = AttachMethodEnum.DataCoordinate
                label.AttachMethodData.X = Val(sheet.Cells(1, 1).Text)
                label.AttachMethodData.Y = chart.ChartArea.AxisY.Max
            End If
            label.Visible = True
        End If
    End Sub
    Private Function InvokeOwn(ByVal method_name As String, ParamArray args() As Object) As Boolean
        Const flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
        Dim type As Type = Me.GetType()
        While type IsNot Nothing
            For Each method In type.GetMethods(flags Or Reflection.BindingFlags.DeclaredOnly)
                If method.Name = method_name AndAlso method.GetParameters().Length = args.Length Then
                    method.Invoke(Me, args)
                    Return True
                End If
            Next
            type = type.BaseType
        End While
        Return False
    End Function

    ''' <summary>
    ''' A left click on the chart (without Ctrl, which starts a drag instead) puts the window's vertical
    ''' cursor on the nearest point through the Charting component (MoveMarker) and updates the cursor grid
    ''' the way the window's own Left/Right buttons do (its MoveCursor with no move).
    ''' </summary>
    Protected Sub chart_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button <> MouseButtons.Left OrElse Control.ModifierKeys = Keys.Control Then Exit Sub
        MoveCursorToPoint(TryCast(sender, C1Chart), e.X, e.Y)
    End Sub

    ''' <summary>Dragging with the left button moves the cursor along; otherwise the pointer shows a cross over the plot area.</summary>
    Protected Sub chart_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim chart = TryCast(sender, C1Chart)
        If chart Is Nothing Then Exit Sub
        If e.Button = MouseButtons.Left AndAlso Control.ModifierKeys <> Keys.Control Then
            MoveCursorToPoint(chart, e.X, e.Y)
        Else
            chart.Cursor = If(chart.ChartRegionFromCoord(e.X, e.Y) = ChartRegionEnum.PlotArea, Cursors.Cross, Cursors.Default)
        End If
    End Sub

    Private Sub MoveCursorToPoint(ByVal chart As C1Chart, ByVal x As Integer, ByVal y As Integer)
        If chart Is Nothing Then Exit Sub
        Dim v_line = FindMember(Of ChartDataSeries)("cLineChart_VLine", "_chartLineChart_VLine", "_cLineChartVLine", "cLine_VLine", "_verticalCursor")
        Dim charting = FindMember(Of Object)("_chartingRef", "_chartingObj", "_charting")
        If v_line Is Nothing OrElse charting Is Nothing Then Exit Sub
        Dim group As Integer = 0
        For g As Integer = 0 To chart.ChartGroups.Count - 1
            For Each series As ChartDataSeries In chart.ChartGroups(g).ChartData.SeriesList
                If series Is v_line Then group = g
            Next
        Next
        charting.MoveMarker(chart, x, y, CByte(group), v_line)
        If Not InvokeOwn("MoveCursor", "") Then
            If Not InvokeOwn("UpdateGridSpectrumCursor") Then InvokeOwn("UpdateTimeDomainCursorPointData")
        End If
    End Sub

    ''' <summary>
    ''' The in-rush windows' RMS chart cursor: one point left or right (Charting MoveMarkerBy), then the
    ''' values at the cursor are shown again (UpdateRMSCursorPointData).
    ''' </summary>
    Protected Sub MoveRMSCursor(ByVal direction As inrush.MoveDirection)
        Dim chart_rms = FindMember(Of C1Chart)("chartRMS")
        Dim v_line = FindMember(Of ChartDataSeries)("_verticalCursorRMS")
        Dim charting = FindMember(Of Object)("_chartingRef", "_charting", "_chartingObj")
        If chart_rms Is Nothing OrElse v_line Is Nothing OrElse charting Is Nothing Then Exit Sub
        Select Case direction
            Case inrush.MoveDirection.Left
                charting.MoveMarkerBy(chart_rms, v_line, CByte(0), "X"c, -1)
            Case inrush.MoveDirection.Right
                charting.MoveMarkerBy(chart_rms, v_line, CByte(0), "X"c, 1)
        End Select
        InvokeOwn("UpdateRMSCursorPointData")
    End Sub
    ''' <summary>
    ''' Shades on the in-rush window's chart the part that will be saved: from start for duration
    ''' seconds, the full height of the plot (an alarm zone named "SaveBox", replaced on each call).
    ''' </summary>
    Protected Sub DrawSaveBoxOnChart(ByVal start As Single, ByVal duration As Single)
        Dim chart = FindMember(Of C1Chart)("chart")
        If chart Is Nothing Then Exit Sub
        Dim zones = chart.ChartArea.PlotArea.AlarmZones
        Dim box As AlarmZone = zones("SaveBox")
        If box Is Nothing Then
            box = zones.AddNewZone()
            box.Name = "SaveBox"
            box.BackColor = Color.FromArgb(60, Color.SteelBlue)
        End If
        box.NearExtent = start
        box.FarExtent = start + duration
        box.LowerExtent = chart.ChartArea.AxisY.Min
        box.UpperExtent = chart.ChartArea.AxisY.Max
        box.Visible = True
        chart.Refresh()
    End Sub
End Class
