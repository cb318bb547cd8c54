' Builds print-ready copies of on-screen controls. A chart only loses its border, while a
' spreadsheet grid's active sheet is copied cell by cell into a new borderless spread control with
' hidden headers and a skin without grid lines. PrepareGrid calls GetNewSheetSkin for that skin,
' and neither method keeps state between calls.
Imports Emax.belmemex.util
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports C1.Win.C1Chart


Public Class PrintingPreparation


    ''' <summary>
    ''' Changes the passed chart itself and returns that same instance, so the on-screen chart loses
    ''' its border too.
    ''' </summary>
    Public Shared Function PrepareChart(ByRef c As C1Chart) As C1Chart
        c.Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.None
        Return c
    End Function

    ''' <summary>
    ''' Only reads O and returns a new control, or Nothing after tracing any exception. The header
    ''' flags treat the first data column or row as headers.
    ''' </summary>
    Public Shared Function PrepareGrid(ByRef O As FarPoint.Win.Spread.FpSpread, Optional ByRef RowHeader As Boolean = True, Optional ByRef ColHeader As Boolean = True) As FarPoint.Win.Spread.FpSpread
        Try
            Dim sht, sht1 As SheetView
            Dim i, j As Integer
            Dim f As Font = Nothing

            ' Only the active sheet is copied; any other sheets are ignored.
            sht = O.ActiveSheet

            Dim p As New FarPoint.Win.Spread.FpSpread
            p.Name = "p" & O.Name
            sht1 = New SheetView
            p.Sheets.Add(sht1)
            p.TabIndex = 0
            sht1.RowCount = sht.RowCount
            sht1.ColumnCount = sht.ColumnCount
            For i = 0 To sht1.RowCount - 1
                For j = 0 To sht1.ColumnCount - 1
                    ' Column settings are copied once, on the first row, and row settings once, on
                    ' the first column; with zero rows no column settings are copied.
                    If i = 0 Then
                        sht1.Columns(j).VerticalAlignment = sht.Columns(j).VerticalAlignment
                        sht1.Columns(j).HorizontalAlignment = sht.Columns(j).HorizontalAlignment
                        sht1.Columns(j).Visible = sht.Columns(j).Visible
                        sht1.Columns(j).Width = sht.Columns(j).Width
                    End If
                    If j = 0 Then
                        sht1.Rows(i).VerticalAlignment = sht.Rows(i).VerticalAlignment
                        sht1.Rows(i).HorizontalAlignment = sht.Rows(i).HorizontalAlignment
                        sht1.Rows(i).Visible = sht.Rows(i).Visible
                        sht1.Rows(i).Height = sht.Rows(i).Height
                    End If
                    sht1.Cells(i, j).CellType = sht.Cells(i, j).CellType
                    sht1.Cells(i, j).ColumnSpan = sht.Cells(i, j).ColumnSpan
                    sht1.Cells(i, j).RowSpan = sht.Cells(i, j).RowSpan
                    sht1.Cells(i, j).BackColor = sht.Cells(i, j).BackColor
                    sht1.Cells(i, j).Border = sht.Cells(i, j).Border
                    ' The font falls back from cell, to sheet default style, to
                    ' Control.DefaultFont; f is not reset per cell, so if all three are Nothing
                    ' the previous cell's font is reused.
                    If (Not sht.Cells(i, j).Font Is Nothing) Then
                        f = sht.Cells(i, j).Font
                    Else
                        If (Not sht.DefaultStyle.Font Is Nothing) Then
                            f = sht.DefaultStyle.Font
                        Else
                            If (Not Control.DefaultFont Is Nothing) Then f = Control.DefaultFont
                        End If
                    End If
                    ' Each copied cell gets its own Font built from family, size and style.
                    If (Not f Is Nothing) Then sht1.Cells(i, j).Font = New Font(f.FontFamily, f.Size, f.Style)
                    sht1.Cells(i, j).ForeColor = sht.Cells(i, j).ForeColor
                    sht1.Cells(i, j).Tag = sht.Cells(i, j).Tag
                    sht1.Cells(i, j).Text = sht.Cells(i, j).Text
                    sht1.Cells(i, j).Value = sht.Cells(i, j).Value
                    sht1.Cells(i, j).HorizontalAlignment = sht.Cells(i, j).HorizontalAlignment
                    sht1.Cells(i, j).VerticalAlignment = sht.Cells(i, j).VerticalAlignment

                Next
            Next
            sht1.RowHeader.Visible = False
            sht1.ColumnHeader.Visible = False
            If RowHeader Then
                ' For a 10x5 sheet this range covers cells (0,0) to (9,0), blanking borders and
                ' whitening the first column.
                sht1.Cells(0, 0, sht1.RowCount - 1, 0).Border = New FarPoint.Win.EmptyBorder()
                sht1.Cells(0, 0, sht1.RowCount - 1, 0).BackColor = Color.White
            End If
            If ColHeader Then
                ' For a 10x5 sheet this covers (0,0) to (0,4), the first row.
                sht1.Cells(0, 0, 0, sht1.ColumnCount - 1).Border = New FarPoint.Win.EmptyBorder()
                sht1.Cells(0, 0, 0, sht1.ColumnCount - 1).BackColor = Color.White
            End If

            ' The new skin comes from the source's active skin.
            p.ActiveSheet.ActiveSkin = GetNewSheetSkin(sht.ActiveSkin)
            p.BorderStyle = System.Windows.Forms.BorderStyle.None
            Return p
        Catch ex As Exception
            System.Diagnostics.Trace.TraceError(ex.ToString())
            Return Nothing
        End Try
    End Function
    Private Shared Function GetNewSheetSkin(ByVal O1Skin As SheetSkin) As SheetSkin
        ' Every property passes through unchanged except the grid lines, which are forced to None.
        Return New SheetSkin(O1Skin.Name, O1Skin.BackColor, O1Skin.CellBackColor, O1Skin.CellForeColor, O1Skin.GridLineColor, GridLines.None, O1Skin.HeaderBackColor, O1Skin.HeaderForeColor, O1Skin.SelectionBackColor, O1Skin.SelectionForeColor, O1Skin.EvenRowBackColor, O1Skin.OddRowBackColor, O1Skin.FlatColumnHeader, O1Skin.FlatRowHeader, O1Skin.HeaderFontBold, O1Skin.ShowColumnHeader, O1Skin.ShowRowHeader)
    End Function

End Class
