Imports System.Drawing.Printing
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormWatchList

    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        printWatchList(False)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        printWatchList(True)
    End Sub

    ''' <summary>
    ''' Prints the watch list as it is shown (the list's column headers and rows, page after page), to a
    ''' printer chosen by the user or into the print preview.
    ''' </summary>
    Private Sub printWatchList(ByVal preview As Boolean)
        Dim sheet = fpList.ActiveSheet
        Dim doc As New PrintDocument With {.DocumentName = Text}
        Dim next_row As Integer = 0
        AddHandler doc.BeginPrint, Sub(s, ev) next_row = 0
        AddHandler doc.PrintPage,
            Sub(s, ev)
                Using font As New Font("Arial", 8)
                    Dim bounds = ev.MarginBounds
                    Dim column_width As Single = bounds.Width / Math.Max(1, sheet.ColumnCount)
                    Dim line_height As Single = font.GetHeight(ev.Graphics) + 2
                    Dim y As Single = bounds.Top
                    ev.Graphics.DrawString(Text, font, Brushes.Black, bounds.Left, y)
                    y += line_height * 2
                    For c = 0 To sheet.ColumnCount - 1
                        ev.Graphics.DrawString(CStr(sheet.ColumnHeader.Cells(0, c).Text), font, Brushes.Black, New RectangleF(bounds.Left + c * column_width, y, column_width, line_height))
                    Next
                    y += line_height
                    While next_row < sheet.RowCount AndAlso y + line_height <= bounds.Bottom
                        For c = 0 To sheet.ColumnCount - 1
                            ev.Graphics.DrawString(CStr(sheet.Cells(next_row, c).Text), font, Brushes.Black, New RectangleF(bounds.Left + c * column_width, y, column_width, line_height))
                        Next
                        y += line_height
                        next_row += 1
                    End While
                    ev.HasMorePages = next_row < sheet.RowCount
                End Using
            End Sub
        Try
            If preview Then
                Using dialog As New PrintPreviewDialog With {.Document = doc}
                    dialog.ShowDialog(Me)
                End Using
            Else
                Using dialog As New PrintDialog With {.Document = doc}
                    If dialog.ShowDialog(Me) = DialogResult.OK Then doc.Print()
                End Using
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "Print Watch List")
            MessageBox.Show(MultiLang.Translate("The watch list could not be printed."), MultiLang.Translate("Print"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace
