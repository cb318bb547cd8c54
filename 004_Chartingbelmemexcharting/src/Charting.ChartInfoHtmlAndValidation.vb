' Rescales a C1 chart's axes when a RIC graph switches display type, builds and fills the
' ReportInfo, ChartInfo and GraphInfo tables, exports a FarPoint sheet either as an HTML table or
' as one data row per header and cell, and checks keystrokes and strings typed into text and combo
' boxes. The chart, DataSet and sheet are all passed in, and the methods here keep no fields of
' their own. CreateChartDataSet has to run before AddChartInfo or EditChartInfo, which look up the
' ChartInfo table by name. TextBox_ComboBox_NumbersOnly passes digit keys on to
' ValidateDecimalPointPosition_TextBox_ComboBox, which applies the length limits on each side of
' the separator.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Data
Imports System.Drawing
Imports System.Web.UI
Imports FarPoint.Win.Spread

Partial Public Class Charting


    ''' <summary>
    ''' Only the RIC graph type does any work: it redraws through ShowRicPhToPh or
    ''' ShowRicIndmbalance, then fits the Y or Y2 axis and the X axis to the data of the group just
    ''' drawn. GraphInfo(0) picks the graph type and GraphInfo(1) the mode, which is compared
    ''' against 0 and 4. GraphInfo(2) receives the new display type in every case, including the
    ''' empty ones.
    ''' </summary>
    Public Sub ChangeDisplayType(ByVal chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal GraphInfo() As String, ByRef newDisplayType As String)

        ' The secondary group is whichever of groups 0 and 1 the primary is not; see
        ' getchGroup_Sec.
        Dim ChGroup_Sec As Byte = getchGroup_Sec(ChGroup_Prm)

        Dim series As C1.Win.C1Chart.ChartDataSeriesCollection
        Dim series2 As C1.Win.C1Chart.ChartDataSeriesCollection

        series = chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList
        series2 = chart.ChartGroups(ChGroup_Sec).ChartData.SeriesList

        Dim ca As C1.Win.C1Chart.Area = chart.ChartArea
        Dim ChDt As C1.Win.C1Chart.ChartData = Nothing
        Dim XLocation As Single

        Select Case GraphInfo(0)
            Case "PIDA"
            Case "RIC"
                If newDisplayType = "PhToPh" Then
                    ShowRicPhToPh(chart, ChGroup_Prm, GraphInfo)
                    ChDt = chart.ChartGroups(ChGroup_Prm).ChartData
                    ' Pads the Y range by 40% of the data span on each side. With MinY 10 and MaxY
                    ' 60 the span is 50 and the pad is 20, so the axis becomes -10 to 80. A NaN
                    ' span leaves the axis limits as they were.
                    XLocation = (ChDt.MaxY - ChDt.MinY) * 0.4
                    If GraphInfo(1) = 0 Then
                        chart.ChartArea.AxisY.Visible = True
                        chart.ChartArea.AxisY2.Visible = False
                        ca.AxisY.Visible = True
                        ca.AxisY2.Visible = False
                        If Not Single.IsNaN(XLocation) Then
                            ' When the data max is below the current axis max, Min is set before
                            ' Max; otherwise Max goes first. A range that shifts down or up is
                            ' therefore applied from the side that keeps Min below Max along the
                            ' way.
                            If ChDt.MaxY < ca.AxisY.Max Then
                                ca.AxisY.Min = ChDt.MinY - XLocation
                                ca.AxisY.Max = ChDt.MaxY + XLocation
                            Else
                                ca.AxisY.Max = ChDt.MaxY + XLocation
                                ca.AxisY.Min = ChDt.MinY - XLocation
                            End If
                        End If
                    ElseIf GraphInfo(1) = 4 Then
                        ' Mode 4 scales exactly as mode 0 does here. The difference is the clamp
                        ' of the minimum to zero after the branch.
                        chart.ChartArea.AxisY.Visible = True
                        chart.ChartArea.AxisY2.Visible = False
                        ca.AxisY.Visible = True
                        ca.AxisY2.Visible = False
                        If Not Single.IsNaN(XLocation) Then
                            If ChDt.MaxY < ca.AxisY.Max Then
                                ca.AxisY.Min = ChDt.MinY - XLocation
                                ca.AxisY.Max = ChDt.MaxY + XLocation
                            Else
                                ca.AxisY.Max = ChDt.MaxY + XLocation
                                ca.AxisY.Min = ChDt.MinY - XLocation
                            End If
                        End If
                    End If

                ElseIf newDisplayType = "IndImb" Then
                    ShowRicIndmbalance(chart, ChGroup_Prm, GraphInfo)
                    ' Imbalance mode reads the secondary group and pads by only 20% of its span,
                    ' with no NaN check on the pad. NaN limits are caught later by the reset to 1.
                    ChDt = chart.ChartGroups(ChGroup_Sec).ChartData
                    XLocation = (ChDt.MaxY - ChDt.MinY) * 0.2
                    ' Mode 0 moves the scale to the secondary Y axis and hides the primary one.
                    ' Mode 4 keeps the primary axis and scales it from the secondary group's data.
                    If GraphInfo(1) = 0 Then
                        chart.ChartArea.AxisY.Visible = False
                        chart.ChartArea.AxisY2.Visible = True
                        ca.AxisY.Visible = False
                        ca.AxisY2.Visible = True
                        If ChDt.MaxY < ca.AxisY.Max Then
                            ca.AxisY2.Min = ChDt.MinY - XLocation
                            ca.AxisY2.Max = ChDt.MaxY + XLocation
                        Else
                            ca.AxisY2.Max = ChDt.MaxY + XLocation
                            ca.AxisY2.Min = ChDt.MinY - XLocation
                        End If
                    ElseIf GraphInfo(1) = 4 Then
                        ca.AxisY.Visible = True
                        ca.AxisY2.Visible = False
                        chart.ChartArea.AxisY.Visible = True
                        chart.ChartArea.AxisY2.Visible = False
                        If ChDt.MaxY < ca.AxisY.Max Then
                            ca.AxisY.Min = ChDt.MinY - XLocation
                            ca.AxisY.Max = ChDt.MaxY + XLocation
                        Else
                            ca.AxisY.Max = ChDt.MaxY + XLocation
                            ca.AxisY.Min = ChDt.MinY - XLocation
                        End If
                    End If
                End If
                ' In mode 4 the primary Y axis never starts below zero, so the -10 to 80 from the
                ' example above becomes 0 to 80.
                If GraphInfo(1) = 4 And ca.AxisY.Min < 0 Then
                    ca.AxisY.Min = 0
                End If
                ' The X axis takes the exact data range with no padding, using the same assignment
                ' order as the Y axis.
                If ChDt.MaxX < ca.AxisX.Max Then
                    ca.AxisX.Min = ChDt.MinX
                    ca.AxisX.Max = ChDt.MaxX
                Else
                    ca.AxisX.Max = ChDt.MaxX
                    ca.AxisX.Min = ChDt.MinX
                End If
                ' Any limit still NaN at this point is set to 1, so none of these four bounds is
                ' left undefined.
                If Single.IsNaN(ca.AxisY.Max) Then ca.AxisY.Max = 1
                If Single.IsNaN(ca.AxisY.Min) Then ca.AxisY.Min = 1
                If Single.IsNaN(ca.AxisY2.Max) Then ca.AxisY2.Max = 1
                If Single.IsNaN(ca.AxisY2.Min) Then ca.AxisY2.Min = 1
            Case "DemodSpectrum"
            Case "CTimeDomain"
            Case "VCTimeDomain"
            Case "Phasor"
            Case "StartUp"
        End Select
        GraphInfo(2) = newDisplayType
    End Sub


    ''' <summary>
    ''' Adds the three empty tables. Columns added by name alone are String columns, so every value
    ''' stored later is held as text. Calling this twice on the same DataSet fails because the table
    ''' names are already taken.
    ''' </summary>
    Public Sub CreateChartDataSet(ByVal ds As DataSet)
        Dim dt As DataTable

        dt = ds.Tables.Add("ReportInfo")
        dt.Columns.Add("Name")
        dt.Columns.Add("Display_Name")
        dt.Columns.Add("Value")

        dt = ds.Tables.Add("ChartInfo")
        dt.Columns.Add("Name")
        dt.Columns.Add("Value")
        dt.Columns.Add("Display_EU_Type")
        dt.Columns.Add("Color_isTransparent")
        dt.Columns.Add("Color")

        dt = ds.Tables.Add("GraphInfo")
        dt.Columns.Add("ShowGraph")
        dt.Columns.Add("Name")
        dt.Columns.Add("Type")
        dt.Columns.Add("Displayed_Data")
        dt.Columns.Add("Scale_Display_Name")
        dt.Columns.Add("Scale")


    End Sub

    ''' <summary>
    ''' Appends one ChartInfo row, storing isTrans as its text form. The color goes through
    ''' convertIntegerToHex only for opaque entries; transparent ones store an empty color.
    ''' </summary>
    Public Sub AddChartInfo(ByVal ds As DataSet, ByVal DisplayName As String, ByVal Value As String, _
                                ByVal EU As String, ByVal isTrans As Boolean, Optional ByVal bColor As String = "")
        Dim dt As DataTable
        Dim dr As DataRow
        dt = ds.Tables("ChartInfo")
        dr = dt.NewRow
        dr("Name") = DisplayName
        dr("Value") = Value
        dr("Display_EU_Type") = EU
        dr("Color_isTransparent") = isTrans
        If Not isTrans Then
            dr("Color") = convertIntegerToHex(bColor)
        Else
            dr("Color") = ""

        End If
        ' NewRow only creates a detached row with the table's schema, and the row becomes part of
        ' the table here.
        dt.Rows.Add(dr)
    End Sub

    Public Sub EditChartInfo(ByVal ds As DataSet, ByVal DisplayName As String, ByVal Value As String, _
                                ByVal EU As String, ByVal isTrans As Boolean, Optional ByVal bColor As String = "")
        Dim dt As DataTable
        Dim dr As DataRow
        dt = ds.Tables("ChartInfo")

        ' Doubling single quotes keeps a name that contains an apostrophe a valid string literal
        ' inside the Select filter.
        Dim selected() As DataRow = dt.Select("Name='" & Replace(DisplayName, "'", "''") & "'", "")

        ' Only the first matching row is updated, and its Name is kept as it is. When nothing
        ' matches, the call does nothing.
        If selected.Length > 0 Then
            dr = selected(0)


            dr("Value") = Value
            dr("Display_EU_Type") = EU
            dr("Color_isTransparent") = isTrans

            If Not isTrans Then
                dr("Color") = convertIntegerToHex(bColor)
            Else
                dr("Color") = ""

            End If

        End If
    End Sub

    ''' <summary>
    ''' Writes the sheet to sw as an HTML table with one tr per sheet row. A leading header row is
    ''' added when column headers are visible, and a leading cell per row when row headers are
    ''' visible. Each cell copies alignment, back color, font face and bold from the sheet and uses
    ''' fsize as the font size attribute. Text is padded with &amp;nbsp on both sides, and empty
    ''' text becomes a lone &amp;nbsp so the cell still has content.
    ''' </summary>
    Public Sub SaveAsHtml(ByVal ss As SheetView, ByVal sw As StringWriter, Optional ByVal fsize As Byte = 0)
        ' These are the upper loop bounds, so an empty sheet gives -1 and the loops below write no
        ' rows or cells.
        Dim DataRowCount As Integer = ss.RowCount - 1
        Dim DataColumnCount As Integer = ss.ColumnCount - 1
        Dim ColumnHeader As Boolean = ss.ColumnHeader.Visible
        Dim RowHeader As Boolean = ss.RowHeader.Visible

        Dim i As Integer
        Dim j As Integer
        Dim b As Boolean

        ' Indent follows the nesting depth of the tag written next: 0 for table, 1 for body, 2 for
        ' tr and 3 for td.
        Dim c As HtmlTextWriter = New HtmlTextWriter(sw)
        c.Indent = 0
        c.WriteBeginTag("table")
        c.WriteAttribute("border", "1")
        c.WriteAttribute("cellspacing", "0")
        c.Write(HtmlTextWriter.TagRightChar)
        c.WriteLine()
        c.Indent = 1
        c.WriteBeginTag("body")
        c.Write(HtmlTextWriter.TagRightChar)
        c.WriteLine()

        ' The header row opens with an empty first cell, written whether or not row headers are
        ' visible. Since i is still 0 here, that cell takes column 0's back color.
        If ColumnHeader Then
            c.Indent = 2
            c.WriteFullBeginTag("tr")
            c.WriteLine()
            c.Indent = 3
            c.WriteBeginTag("td")
            c.WriteAttribute("bgcolor", ColorTranslator.ToHtml(ss.Columns(i).BackColor))
            c.Write(HtmlTextWriter.TagRightChar)
            c.WriteEndTag("td")
            c.WriteLine()

            For i = 0 To DataColumnCount
                b = ss.Columns(i).Font.Bold
                c.WriteBeginTag("td")
                ' Column header cells take their formatting from the column itself, not from any
                ' of its cells.
                c.WriteAttribute("align", SetAlignmentToHtml(ss.Columns(i).HorizontalAlignment))
                c.WriteAttribute("bgcolor", ColorTranslator.ToHtml(ss.Columns(i).BackColor))
                c.Write(HtmlTextWriter.TagRightChar)
                c.WriteBeginTag("font")
                c.WriteAttribute("face", ss.Columns(i).Font.Name)
                c.WriteAttribute("size", fsize)
                c.Write(HtmlTextWriter.TagRightChar)
                ' Bold text is wrapped in b inside font, and the tags are closed in reverse order
                ' so they nest properly.
                If (b = True) Then c.WriteFullBeginTag("b")

                If ss.Columns(i).Label = "" Then
                    c.Write("&nbsp")
                Else
                    c.Write("&nbsp " & ss.Columns(i).Label & " &nbsp")
                End If
                If b = True Then c.WriteEndTag("b")
                c.WriteEndTag("font")
                c.WriteEndTag("td")
                c.WriteLine()
            Next
            c.Indent = 2
            c.WriteEndTag("tr")
            c.WriteLine()
        End If

        For j = 0 To DataRowCount
            c.Indent = 2
            c.WriteFullBeginTag("tr")
            c.WriteLine()
            c.Indent = 3
            ' The row header cell takes its formatting and label from the row object.
            If RowHeader Then
                b = ss.Rows(j).Font.Bold
                c.WriteBeginTag("td")
                c.WriteAttribute("align", SetAlignmentToHtml(ss.Rows(j).HorizontalAlignment))
                c.WriteAttribute("bgcolor", ColorTranslator.ToHtml(ss.Rows(j).BackColor))
                c.Write(HtmlTextWriter.TagRightChar)
                c.WriteBeginTag("font")
                c.WriteAttribute("face", ss.Rows(j).Font.Name)
                c.WriteAttribute("size", fsize)
                c.Write(HtmlTextWriter.TagRightChar)
                If (b = True) Then c.WriteFullBeginTag("b")

                If ss.Rows(j).Label = "" Then
                    c.Write("&nbsp")
                Else
                    c.Write("&nbsp " & ss.Rows(j).Label & " &nbsp")
                End If
                If b = True Then c.WriteEndTag("b")
                c.WriteEndTag("font")
                c.WriteEndTag("td")
                c.WriteLine()
            End If
            For i = 0 To DataColumnCount
                ' Data cells read formatting and text from the individual cell, so per-cell
                ' overrides show up in the output.
                b = ss.Cells(j, i).Font.Bold
                c.WriteBeginTag("td")
                c.WriteAttribute("align", SetAlignmentToHtml(ss.Cells(j, i).HorizontalAlignment))
                c.WriteAttribute("bgcolor", ColorTranslator.ToHtml(ss.Cells(j, i).BackColor))
                c.Write(HtmlTextWriter.TagRightChar)
                c.WriteBeginTag("font")
                c.WriteAttribute("face", ss.Cells(j, i).Font.Name)
                c.WriteAttribute("size", fsize)
                c.Write(HtmlTextWriter.TagRightChar)
                If (b = True) Then c.WriteFullBeginTag("b")

                If ss.Cells(j, i).Text = "" Then
                    c.Write("&nbsp")
                Else
                    c.Write("&nbsp " & ss.Cells(j, i).Text & " &nbsp")
                End If
                If b = True Then c.WriteEndTag("b")
                c.WriteEndTag("font")
                c.WriteEndTag("td")
                c.WriteLine()
            Next
            c.Indent = 2
            c.WriteEndTag("tr")
            c.WriteLine()
        Next

        c.Indent = 1
        c.WriteEndTag("body")
        c.WriteLine()
        c.Indent = 0
        c.WriteEndTag("table")
        c.WriteLine()
    End Sub

    ''' <summary>
    ''' Flattens the sheet into an existing table named TableName. That table must already have the
    ''' data_value, RowVisible, ColVisible, row, col, colSpan, HAlign, Bold, IsColumnHeader and
    ''' IsRowHeader columns. Column headers are written first, then for each sheet row its row
    ''' header followed by its cells.
    ''' </summary>
    Public Sub CreateGridDataSet(ByVal TableName As String, ByVal ds As DataSet, ByVal ss As SheetView)
        Dim dt As DataTable
        dt = ds.Tables(TableName)
        Dim dr As DataRow

        Dim DataRowCount As Integer = ss.RowCount - 1
        Dim DataColumnCount As Integer = ss.ColumnCount - 1
        Dim ColumnHeader As Boolean = ss.ColumnHeader.Visible
        Dim RowHeader As Boolean = ss.RowHeader.Visible

        Dim i As Integer
        Dim j As Integer
        Dim b As Boolean

        If ColumnHeader Then

            For i = 0 To DataColumnCount
                b = ss.Columns(i).Font.Bold
                dr = dt.NewRow
                ' Column header rows leave row empty and set col to the column index, while row
                ' header rows do the reverse. Data cells fill both row and col.
                dr("data_value") = ss.Columns(i).Label
                dr("ColVisible") = ss.Columns(i).Visible
                dr("row") = ""
                dr("col") = i
                dr("colSpan") = ""
                dr("HAlign") = ss.Columns(i).HorizontalAlignment
                dr("Bold") = b
                dr("IsColumnHeader") = "True"
                dr("IsRowHeader") = "False"
                dt.Rows.Add(dr)
            Next


        End If

        For j = 0 To DataRowCount

            If RowHeader Then
                b = ss.Rows(j).Font.Bold
                dr = dt.NewRow
                dr("data_value") = ss.Rows(j).Label
                dr("RowVisible") = ss.Rows(j).Visible
                dr("row") = j
                dr("col") = ""
                dr("colSpan") = ""
                dr("HAlign") = ss.Rows(j).HorizontalAlignment
                dr("Bold") = b
                dr("IsColumnHeader") = "False"
                dr("IsRowHeader") = "True"
                dt.Rows.Add(dr)
            End If

            For i = 0 To DataColumnCount
                b = ss.Cells(j, i).Font.Bold

                dr = dt.NewRow
                dr("data_value") = ss.Cells(j, i).Text
                dr("RowVisible") = ss.Rows(j).Visible
                dr("ColVisible") = ss.Columns(i).Visible
                dr("row") = j
                dr("col") = i
                ' Only data cells record the column span and both visibility flags. A 2x3 sheet
                ' with both headers visible yields 3 + 2 + 6 = 11 rows.
                dr("colSpan") = ss.Cells(j, i).ColumnSpan
                dr("HAlign") = ss.Cells(j, i).HorizontalAlignment
                dr("Bold") = b
                dr("IsColumnHeader") = "False"
                dr("IsRowHeader") = "false"
                dt.Rows.Add(dr)
            Next

        Next
    End Sub

    ''' <summary>
    ''' Every alignment value other than Center and Right maps to Left.
    ''' </summary>
    Private Function SetAlignmentToHtml(ByVal pAlignment As CellHorizontalAlignment) As String
        If pAlignment = CellHorizontalAlignment.Center Then
            Return "Center"
        ElseIf pAlignment = CellHorizontalAlignment.Right Then
            Return "Right"
        Else
            Return "Left"
        End If
    End Function

    ''' <summary>
    ''' Returns 0 when Primary is 1 and 1 for any other value, including 2 or more.
    ''' </summary>
    Private Function getchGroup_Sec(ByVal Primary As Byte) As Byte
        Dim Secondary As Byte
        Secondary = 1
        If Primary = 1 Then Secondary = 0
        Return Secondary
    End Function

    ''' <summary>
    ''' Decides whether key c may go into t, which must expose Text, SelectionLength and
    ''' SelectionStart. Backspace always passes. The only other candidates are digits, '.', ',' and,
    ''' when allowNeg is set, '+' and '-'. For a sign key the method edits t.Text itself and still
    ''' returns False.
    ''' </summary>
    Public Function TextBox_ComboBox_NumbersOnly(ByRef t As Object, _
                                                 ByVal c As Char, _
                                                 Optional ByVal LeftLength As Integer = 10, _
                                                 Optional ByVal Rightlength As Integer = 4, _
                                                 Optional ByVal allowNeg As Boolean = False) As Boolean
        TextBox_ComboBox_NumbersOnly = False

        If Asc(c) = 8 Then
            TextBox_ComboBox_NumbersOnly = True
            Exit Function
        ElseIf Not IsNumeric(c) And Not (CStr(c) = "." Or CStr(c) = ",") And Not (Asc(c) = 43) And Not (Asc(c) = 45) Or (Not allowNeg And (Asc(c) = 43 Or Asc(c) = 45)) Then
            Exit Function
        ElseIf t.Text = "" Then
            TextBox_ComboBox_NumbersOnly = True
            Exit Function
        ElseIf t.SelectionLength > 0 Then
            If t.SelectionLength = t.Text.Length And Not (Asc(c) = 45) Then
                TextBox_ComboBox_NumbersOnly = True
            Else
                'pass it on
            End If
            Exit Function
        Else
            'pass it on
        End If

        ' A separator is refused when either separator is already present, when the text begins
        ' with one, or when Rightlength is 0 and no fraction is allowed.
        If (CStr(c) = "." Or CStr(c) = ",") And _
           (InStr(t.Text, ".") > 0 Or InStr(t.Text, ",") > 0 Or _
                (t.Text.Substring(0, 1) = "." Or t.Text.Substring(0, 1) = ",") Or Rightlength = 0) Then
            Exit Function
        ElseIf Asc(c) = 43 Or Asc(c) = 45 Then
            If Asc(c) = 43 Then
                If t.Text.Substring(0, 1) = "-" Then
                    t.Text = t.Text.Substring(1, t.Text.Length - 1)
                End If
            End If
            If Asc(c) = 45 Then
                If t.Text.Substring(0, 1) <> "-" Then
                    If t.SelectionLength = 0 Then
                        t.Text = "-" & t.Text
                    Else
                        t.Text = "-"
                    End If
                End If
            End If
            t.SelectionStart = t.Text.Length
            Exit Function
        Else
            ' Digits must pass the per-side length check before they are accepted.
            If Not ValidateDecimalPointPosition_TextBox_ComboBox(t, c, LeftLength, Rightlength) Then
                Exit Function
            Else
                'pass it on
            End If
        End If

        TextBox_ComboBox_NumbersOnly = True
    End Function

    ''' <summary>
    ''' Checks whether a digit typed at the caret would overflow the integer part (LeftLength) or
    ''' the fractional part (RightLength). Non-digit keys, and any key typed with a selection, pass
    ''' unchecked. A leading '-' is dropped and the caret shifted left by one, so positions count
    ''' digits and separators only.
    ''' </summary>
    Public Function ValidateDecimalPointPosition_TextBox_ComboBox(ByVal t As Object, _
                                                                  ByVal KeyValue As Char, _
                                                                  Optional ByVal LeftLength As Short = 10, _
                                                                  Optional ByVal RightLength As Short = 4) As Boolean

        ValidateDecimalPointPosition_TextBox_ComboBox = False
        If t.SelectionLength = 0 And IsNumeric(KeyValue) Then
            Dim tText As String = t.Text.ToString.Trim(" ")
            Dim selStart As Short
            If tText.Substring(0, 1) = "-" Then
                tText = tText.Substring(1, tText.Length - 1)
                selStart = t.SelectionStart - 1
            Else
                selStart = t.SelectionStart
            End If
            ' The text is split on '.' if present, otherwise on ','. decimalIndex is the length of
            ' the integer part, or the whole length when there is no separator.
            Dim tempArray() As String = {}
            Dim decimalIndex As Integer
            If tText.ToString.Contains(".") Then
                tempArray = tText.ToString.Split(".")
                decimalIndex = tempArray(0).Length
            ElseIf Not tText.ToString.Contains(",") Then
                tempArray = New String() {tText}
                decimalIndex = tText.Length
            Else
                tempArray = tText.ToString.Split(",")
                decimalIndex = tempArray(0).Length
            End If
            If tempArray.Length > 0 Then
                ' A caret right after the separator, or later, is in the fraction. For "123.45"
                ' with RightLength 2 and the caret at 5, the fraction "45" already has 2 digits,
                ' so the key is refused. A caret at 3 or before counts toward the integer part, so
                ' at caret 2 "123" is below LeftLength 10 and passes.
                If selStart > decimalIndex Then
                    If tempArray.Length > 1 Then
                        If tempArray(1).Length >= RightLength Then
                            Exit Function
                        End If
                    End If
                Else
                    If tempArray(0).Length >= LeftLength Then
                        Exit Function
                    End If
                End If

            End If
        End If
        ValidateDecimalPointPosition_TextBox_ComboBox = True
    End Function
    ''' <summary>
    ''' Checks s against the length bounds, then character by character: ASCII digits need
    ''' AllowNumeric, ASCII letters need AllowAlpha, and every other character, spaces included,
    ''' must appear in ExceptionsAllow. Any character found in ExceptionsDeny fails the string even
    ''' if it passed its class check. The default bounds place no limit on length. For "AB-1" with
    ''' ExceptionsAllow "-" the result is True, but adding ExceptionsDeny "1" makes it False.
    ''' </summary>
    Public Function ValidateTextBoxString(ByVal t As Object, _
                                          ByVal s As String, _
                                          Optional ByVal AllowNumeric As Boolean = True, _
                                          Optional ByVal AllowAlpha As Boolean = True, _
                                          Optional ByVal ExceptionsAllow As String = "", _
                                          Optional ByVal ExceptionsDeny As String = "", _
                                          Optional ByVal MinimumLength As Int64 = Int64.MinValue, _
                                          Optional ByVal MaximumLength As Int64 = Int64.MaxValue) As Boolean
        ValidateTextBoxString = False

        If s.Length > MaximumLength Then
            Exit Function
        ElseIf s.Length < MinimumLength Then
            Exit Function
        End If

        Dim i As Integer
        Dim L As Integer
        For i = 0 To s.Length - 1
            L = Asc(s.Chars(i))
            Select Case True
                'Numeric
                Case L >= 48 AndAlso L <= 57 : If Not AllowNumeric Then Exit Function
                'Capital Letters
                Case L >= 65 AndAlso L <= 90 : If Not AllowAlpha Then Exit Function
                'Small Letters
                Case L >= 97 AndAlso L <= 122 : If Not AllowAlpha Then Exit Function
                'Allowed Exceptions
                Case Else : If ExceptionsAllow.IndexOf(s.Chars(i)) < 0 Then Exit Function
            End Select
            If ExceptionsDeny.IndexOf(s.Chars(i)) > -1 Then Exit Function
        Next

        Return True
    End Function


End Class
