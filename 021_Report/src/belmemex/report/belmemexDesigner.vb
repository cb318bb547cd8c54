' Pastes a dragged chart or spreadsheet into a report-designer control group, and loads an image
' file into such a group. Each group is tied together by name: a shape called "ShapeBorder_" plus
' a suffix, a picture called by that suffix (or "Picture_" plus the suffix in header sections),
' and a rich text box called "RichTextBox_" plus the suffix. MIPaste_Click reads the drag source
' held in _ui. It renders that source to a bitmap sized in pixels from the selected shape, and
' stores the render object in the picture's Tag. It also fills the note and tags the shape
' "[ImageWithNote]", the same tag InsertPicture sets. Before a spreadsheet is rendered, the trim
' helpers reduce a copy of it, and of its DataSet, to at most 24 or 11 rows and at most 5 columns.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Design
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.SectionReportModel
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects

Namespace belmemex.report
Partial Public Class belmemexDesigner
    Inherits GrapeCity.ActiveReports.Design.Designer

#Region "Copy Paste/Drag Drop"
    ' The last dragged spread TrimPowerResultsSpreadForARC cut down. The cut changes the spread
    ' itself, so a spread pasted again is not cut again.
    Private Shared _trimmedPowerResultsSpread As FarPoint.Win.Spread.FpSpread

    ''' <summary>
    ''' Runs only when the drag state holds a source object; otherwise it returns at once. Every
    ''' error is caught and shown in a message box.
    ''' </summary>
    Sub MIPaste_Click(sender As Object, e As EventArgs)
        Dim spreadRef As methodInterfaceObjects.BelmemexRefType
        Dim renderChart As Chart
        Dim renderChartImage As Bitmap
        Dim spreadImage As Bitmap
        Dim renderSpread As Spread

        Try
            spreadRef = _ui.activeselection.reportitems_dragdrop.dragitemslist

            If spreadRef Is Nothing Then Exit Sub

            'Only allow pasting on Single Motor Report if copied from same asset.
            If _repDetails.isSingleMotor = False Or (_repDetails.isSingleMotor = True And spreadRef.AssetUUID = _currentSelection.s_assetUUID) Then
                Dim IMarc As Graphics
                Dim IMShape As Picture
                Dim IMSize As Size
                Dim ARControl As ARControl
                Const selectedName = "ShapeBorder_ "
                Dim rtb_name As String

                ' The Graphics object is used only for its DPI, to turn the control's inch size
                ' into pixels, and is disposed in the Finally block.
                IMarc = CreateGraphics()

                ' Any exception up to the end of this block ends the paste with a message, and
                ' SaveOnClose is then left unchanged.
                Try
                    ARControl = Selection(0)
                    ' Example: a control 3 inches wide and 2 inches high at 96 DPI gives a size of
                    ' 288 by 192 pixels.
                    IMSize = New Size(ARControl.Width * IMarc.DpiX, ARControl.Height * IMarc.DpiY)
                    ' selectedName has a trailing space, so its length is 13. Mid is 1-based, so
                    ' starting at character 13 skips exactly the 12-character prefix
                    ' "ShapeBorder_". For example "ShapeBorder_Item1" becomes "Item1", which is
                    ' the name of the picture control.
                    rtb_name = Mid(ARControl.Name, selectedName.Length)

                    IMShape = ARControl.Parent.Controls(rtb_name)

                    If spreadRef.ObjectType = "chart" Then
                        renderChart = New Chart(CType(_ui.activeselection.reportitems_dragdrop.chart, C1.Win.C1Chart.C1Chart))
                        renderChart.keyObject = spreadRef
                        IMShape.Image = renderChart.chart.GetImage(IMSize)
                        IMShape.Tag = renderChart
                    Else
                        If spreadRef.ObjectType = "spread" Then
                            Dim spreadsheet As New FarPoint.Win.Spread.FpSpread
                            Dim DS As New System.Data.DataSet

                            ' Sources that are not test history are cut down to copies that fit
                            ' the control, and the original stays untouched. Test-history sources
                            ' (event type "300000") are instead used as the original object.
                            If spreadRef.DisplayEventType <> "300000" Then
                                spreadsheet = TrimSpreadForARC(_ui.activeselection.reportitems_dragdrop.spread, IMSize)
                                DS = TrimDataForARC(_ui.activeselection.reportitems_dragdrop.spreadinfo, IMSize)
                            ElseIf IMSize.Height > 300 Then
                                ' This changes the dragged spread itself, once however often it is
                                ' pasted. DS stays an empty DataSet on this path.
                                spreadsheet = _ui.activeselection.reportitems_dragdrop.spread
                                If spreadsheet IsNot _trimmedPowerResultsSpread Then _trimmedPowerResultsSpread = TrimPowerResultsSpreadForARC(spreadsheet)
                            Else
                                ' Reached only when the test-history height is 300 pixels or less.
                                ' A height below 300 ends the paste silently, with SaveOnClose
                                ' unchanged. Exactly 300 uses the spread and its data untrimmed.
                                If IMSize.Height < 300 Then Exit Sub
                                spreadsheet = _ui.activeselection.reportitems_dragdrop.spread
                                DS = _ui.activeselection.reportitems_dragdrop.spreadinfo
                            End If

                            renderSpread = New Spread(spreadsheet)
                            renderSpread.keyObject = spreadRef
                            renderSpread.StateDataSet = DS

                            Dim SpreadName As String
                            SpreadName = renderSpread.Name

                            ' The test-history name applies only while the image is rendered
                            ' below; the original name is put back afterwards.
                            If spreadRef.ObjectID = "300000" Or spreadRef.DisplayEventType = "300000" Then renderSpread.Name = "Test History Spread"

                            Dim spreadsheetSkin As FarPoint.Win.Spread.SheetSkin
                            spreadsheetSkin = renderSpread.spread.ActiveSheet.ActiveSkin

                            renderSpread.spread.ActiveSheet.DefaultStyle.ResetBorder()

                            Dim spreadBorder As Border

                            ' The image is rendered at pixelSize(IMShape), not at IMSize, so the
                            ' spread's bitmap follows the picture's own size.
                            IMShape.Image = renderSpread.getImage(pixelSize(IMShape), False)
                            IMShape.Location = New PointF(IMShape.Location.X, IMShape.Location.Y)
                            spreadBorder = IMShape.Border
                            IMShape.Border.LeftColor = Color.LightGray
                            IMShape.Border.LeftStyle = BorderLineStyle.Solid

                            renderSpread.Name = SpreadName
                            IMShape.Tag = renderSpread
                        Else
                            ' Any object type other than "spread" or "chart" is also rendered as a
                            ' chart.
                            renderChart = New Chart(CType(_ui.activeselection.reportitems_dragdrop.chart, C1.Win.C1Chart.C1Chart))
                            renderChart.keyObject = spreadRef
                            IMShape.Image = renderChart.chart.GetImage(IMSize)
                            IMShape.Tag = renderChart
                        End If
                    End If

                    Dim RTB As RichTextBox
                    ' The note box is found by the same suffix as the picture, with the
                    ' "RichTextBox_" prefix added.
                    RTB = ARControl.Parent.Controls("RichTextBox_" & Mid(ARControl.Name, selectedName.Length))
                    ' For test history, the note is cleared and rebuilt with bold "Test:" and
                    ' "Section:" labels ahead of the source's test and section names.
                    If spreadRef.ObjectID = "300000" Or spreadRef.DisplayEventType = "300000" Then
                        RTB.Text = ""
                        Dim textAppend, decision As String

                        textAppend = FormatTextWithBoldedHtml(spreadRef.TestName, MultiLang.Translate("Test: "), 0)
                        decision = FormatTextWithBoldedHtml(spreadRef.SectionName, MultiLang.Translate("Section: "), 0)
                        FormatTextboxWithHtmlStrings(RTB, {textAppend, decision})
                    End If

                    If _repDetails.isSingleMotor = False Then
                        If spreadRef.ObjectType = "spread" Then
                            ' On multi-asset reports, a pasted spread gets a bold "Asset Name:"
                            ' label, filled with the source's DisplayEventType.
                            FormatTextboxWithHtmlString(RTB, FormatTextWithBoldedHtml(spreadRef.DisplayEventType, MultiLang.Translate("Asset Name: "), 0))
                        End If
                    End If

                    ' This tag is the same value InsertPicture sets, and marks the group as
                    ' holding an image with a note.
                    ARControl.Tag = "[ImageWithNote]"

                    SaveOnClose = True

                Catch ex As Exception
                    MsgBox(ex.Message)
                Finally
                    IMarc.Dispose()
                End Try

            Else
                'Block bad paste
                If _repDetails.isSingleMotor = True And spreadRef.ObjectType = "spread" Then
                    MessageBox.Show(MultiLang.Translate("Paste of spreadsheet to a single asset report not yet implemented."), MultiLang.Translate("Spreadsheet Paste Failed"), MessageBoxButtons.OK)
                    Exit Sub
                End If

                If _repDetails.isSingleMotor = True And spreadRef.AssetUUID <> _currentSelection.s_assetUUID Then
                    MessageBox.Show(MultiLang.Translate("Can not paste from a different asset to a single asset report."), MultiLang.Translate("Paste Failed"), MessageBoxButtons.OK)
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Changes the given spread in place and returns the same object. MIPaste_Click stores that
    ''' reference so a spread is trimmed only once. Any error is swallowed, which can leave the
    ''' spread partly trimmed.
    ''' </summary>
    Public Function TrimPowerResultsSpreadForARC(fps_spread As FarPoint.Win.Spread.FpSpread) As FarPoint.Win.Spread.FpSpread
        Try
            Dim rowIndex As Integer = 0

            fps_spread.ActiveSheet.Columns(5).Width = fps_spread.ActiveSheet.Columns(5).Width / 5
            ' Row 15 is removed before the loop, so the row indices below refer to the rows as
            ' they stand after the removal.
            fps_spread.ActiveSheet.Rows(15).Remove()

            Do While rowIndex < 29
                ' Rows 8, 14 and 23 shrink to a twentieth of their height, and every other row up
                ' to index 28 loses 4. For example, a 24-high row becomes 1.2 or 20.
                If rowIndex = 8 Or rowIndex = 14 Or rowIndex = 23 Then
                    fps_spread.ActiveSheet.Rows(rowIndex).Height = fps_spread.ActiveSheet.Rows(rowIndex).Height / 20
                Else
                    fps_spread.ActiveSheet.Rows(rowIndex).Height = fps_spread.ActiveSheet.Rows(rowIndex).Height - 4
                End If
                rowIndex += 1
            Loop
        Catch ex As Exception
        End Try

        Return fps_spread
    End Function

    ''' <summary>
    ''' Works on a copy, so the incoming DataSet is left unchanged. Only a table named "DragDrop" is
    ''' trimmed; without it, the copy is returned as is.
    ''' </summary>
    Public Function TrimDataForARC(incoming_dataset As System.Data.DataSet, arc_size As Size) As System.Data.DataSet
        Dim dataUnderSpread As New System.Data.DataSet
        Dim maxRowIncluded As Int16 = 24
        Dim rowIndex As Int16 = 0

        ' The row limit matches TrimSpreadForARC: 24 rows, or 11 when the control is under 300
        ' pixels high.
        If arc_size.Height < 300 Then maxRowIncluded = 11

        dataUnderSpread = incoming_dataset.Copy

        If dataUnderSpread.Tables("DragDrop") IsNot Nothing Then
            rowIndex = dataUnderSpread.Tables("DragDrop").Rows.Count - 1
            ' Rows are deleted from the end so the indices still to be visited don't shift. For
            ' example, 30 rows at height 400 lose indices 29 down to 24, which leaves 24 rows.
            Do While rowIndex > maxRowIncluded - 1
                dataUnderSpread.Tables("DragDrop").Rows(rowIndex).Delete()
                rowIndex -= 1
            Loop
            ' AcceptChanges drops the rows marked as deleted, so the returned table holds only the
            ' kept rows.
            dataUnderSpread.Tables("DragDrop").AcceptChanges()
        End If

        Return dataUnderSpread
    End Function

    ''' <summary>
    ''' Builds a new spread with one sheet instead of changing the source. Rows are capped at 24, or
    ''' 11 for a control under 300 pixels high, and at most 5 columns are kept.
    ''' </summary>
    Public Function TrimSpreadForARC(fps_spread As FarPoint.Win.Spread.FpSpread, arc_size As Size) As FarPoint.Win.Spread.FpSpread
        Dim newSpread As New FarPoint.Win.Spread.FpSpread
        Dim incomingSheet As FarPoint.Win.Spread.SheetView = fps_spread.ActiveSheet
        Dim newSheet As New FarPoint.Win.Spread.SheetView
        Dim copyRowIndex As Integer = 0
        Dim baseLinePresent As Boolean = False
        Dim desiredAmountOfRows As Integer = incomingSheet.Rows.Count
        Dim desiredAmountOfColumns As Int16
        Dim baseLineColIndex As Integer = 0
        Dim copyColIndex As Integer = 0

        If desiredAmountOfRows > 24 Then desiredAmountOfRows = 24

        'if arc is less than 1 inch, then only include the first 11 rows.
        If desiredAmountOfRows > 11 And arc_size.Height < 300 Then desiredAmountOfRows = 11

        newSpread.Name = fps_spread.Name

        newSpread.Sheets.Add(newSheet)
        newSheet.RowCount = desiredAmountOfRows
        newSheet.ColumnCount = incomingSheet.Columns.Count

        ' With more than 5 columns, the start index is set so that the trailing loop copies only
        ' the last columns. With 5 or fewer, it stays 0 and every column is copied in order.
        If incomingSheet.Columns.Count > 5 Then
            baseLineColIndex = incomingSheet.Columns.Count - 5
            newSheet.ColumnCount = 5
        End If

        Do While copyRowIndex <= desiredAmountOfRows - 1
            newSheet.Rows(copyRowIndex).VerticalAlignment = incomingSheet.Rows(copyRowIndex).VerticalAlignment
            newSheet.Rows(copyRowIndex).HorizontalAlignment = incomingSheet.Rows(copyRowIndex).HorizontalAlignment
            newSheet.Rows(copyRowIndex).Visible = incomingSheet.Rows(copyRowIndex).Visible
            newSheet.Rows(copyRowIndex).Height = incomingSheet.Rows(copyRowIndex).Height
            newSheet.Rows(copyRowIndex).Tag = incomingSheet.Rows(copyRowIndex).Tag

            copyRowIndex += 1
        Loop

        CopyColumnToSheet(incomingSheet, newSheet, 0, copyColIndex, desiredAmountOfRows)
        baseLineColIndex += 1
        copyColIndex += 1

        ' When the cell at row 4, column 1 reads "baseline" (case ignored), column 1 is kept and
        ' one fewer trailing column follows. For example, 10 columns copy 0,6,7,8,9 without a
        ' baseline and 0,1,7,8,9 with one.
        If incomingSheet.Cells(4, 1).Text.ToLower = "baseline" Then
            CopyColumnToSheet(incomingSheet, newSheet, 1, copyColIndex, desiredAmountOfRows)
            baseLineColIndex += 1
            copyColIndex += 1

        End If

        Do While baseLineColIndex < incomingSheet.Columns.Count
            CopyColumnToSheet(incomingSheet, newSheet, baseLineColIndex, copyColIndex, desiredAmountOfRows)
            baseLineColIndex += 1
            copyColIndex += 1
        Loop

        ' CopyColumnToSheet inserts columns in front of the blank ones set up earlier. Cutting the
        ' count to the number copied removes those blanks.
        newSheet.ColumnCount = copyColIndex

        Return newSpread
    End Function

    ''' <summary>
    ''' Inserts one new column at copy_col_index and copies its width, visibility and alignment. It
    ''' then copies cell type, spans, colors, border, tag, text, value and alignment for the first
    ''' row_count rows.
    ''' </summary>
    Public Sub CopyColumnToSheet(original_sheetview As FarPoint.Win.Spread.SheetView, ByRef copy_sheetview As FarPoint.Win.Spread.SheetView, original_col_index As Integer, copy_col_index As Integer, row_count As Integer)
        Dim copyRowIndex As Integer

        copy_sheetview.Columns.Add(copy_col_index, 1)

        copy_sheetview.Columns.Item(copy_col_index).Visible = original_sheetview.Columns.Item(original_col_index).Visible
        copy_sheetview.Columns.Item(copy_col_index).VerticalAlignment = original_sheetview.Columns.Item(original_col_index).VerticalAlignment
        copy_sheetview.Columns.Item(copy_col_index).HorizontalAlignment = original_sheetview.Columns.Item(original_col_index).HorizontalAlignment
        copy_sheetview.Columns.Item(copy_col_index).Width = original_sheetview.Columns.Item(original_col_index).Width

        copyRowIndex = 0
        Do While copyRowIndex <= row_count - 1
            copy_sheetview.Cells(copyRowIndex, copy_col_index).CellType = original_sheetview.Cells(copyRowIndex, original_col_index).CellType
            copy_sheetview.Cells(copyRowIndex, copy_col_index).ColumnSpan = original_sheetview.Cells(copyRowIndex, original_col_index).ColumnSpan
            copy_sheetview.Cells(copyRowIndex, copy_col_index).RowSpan = original_sheetview.Cells(copyRowIndex, original_col_index).RowSpan
            copy_sheetview.Cells(copyRowIndex, copy_col_index).BackColor = original_sheetview.Cells(copyRowIndex, original_col_index).BackColor
            copy_sheetview.Cells(copyRowIndex, copy_col_index).Border = original_sheetview.Cells(copyRowIndex, original_col_index).Border
            copy_sheetview.Cells(copyRowIndex, copy_col_index).ForeColor = original_sheetview.Cells(copyRowIndex, original_col_index).ForeColor
            copy_sheetview.Cells(copyRowIndex, copy_col_index).Tag = original_sheetview.Cells(copyRowIndex, original_col_index).Tag
            copy_sheetview.Cells(copyRowIndex, copy_col_index).Text = original_sheetview.Cells(copyRowIndex, original_col_index).Text
            ' Value is set after Text, so the copied value decides what the cell finally holds.
            copy_sheetview.Cells(copyRowIndex, copy_col_index).Value = original_sheetview.Cells(copyRowIndex, original_col_index).Value
            copy_sheetview.Cells(copyRowIndex, copy_col_index).HorizontalAlignment = original_sheetview.Cells(copyRowIndex, original_col_index).HorizontalAlignment
            copy_sheetview.Cells(copyRowIndex, copy_col_index).VerticalAlignment = original_sheetview.Cells(copyRowIndex, original_col_index).VerticalAlignment
            copyRowIndex += 1
        Loop
    End Sub

    ''' <summary>
    ''' Works the same way as TrimDataForARC with a fixed limit: rows past index 10 in a "DragDrop"
    ''' table of the copy are deleted, which keeps at most 11.
    ''' </summary>
    Public Function TrimDataForSmallARC(incoming_dataset As System.Data.DataSet) As System.Data.DataSet
        Dim dataUnderSpread As New System.Data.DataSet
        Dim rowIndex As Int16 = 0

        dataUnderSpread = incoming_dataset.Copy

        If dataUnderSpread.Tables("DragDrop") IsNot Nothing Then
            rowIndex = dataUnderSpread.Tables("DragDrop").Rows.Count - 1
            Do While rowIndex > 10
                dataUnderSpread.Tables("DragDrop").Rows(rowIndex).Delete()
                rowIndex -= 1
            Loop
            dataUnderSpread.Tables("DragDrop").AcceptChanges()
        End If

        Return dataUnderSpread
    End Function

    ''' <summary>
    ''' Copies every column but only the first 11 rows, or fewer if the source has fewer. Errors are
    ''' rethrown to the caller.
    ''' </summary>
    Public Function TrimSpreadForSmallARC(fps_spread As FarPoint.Win.Spread.FpSpread) As FarPoint.Win.Spread.FpSpread
        Try
            Dim newSpread As New FarPoint.Win.Spread.FpSpread
            Dim incomingSheet As FarPoint.Win.Spread.SheetView
            Dim newSheet As New FarPoint.Win.Spread.SheetView
            Dim rowIndex As Int32
            Dim colIndex As Int32
            Dim desiredAmountOfRows As Integer = 11
            Dim desiredAmountOfColumns As Integer

            incomingSheet = fps_spread.ActiveSheet

            If incomingSheet.RowCount < 11 Then desiredAmountOfRows = incomingSheet.RowCount

            desiredAmountOfColumns = incomingSheet.Columns.Count - 1
            If desiredAmountOfColumns > 3 Then desiredAmountOfColumns = 3

            newSpread.Name = fps_spread.Name

            newSpread.Sheets.Add(newSheet)

            ' The new sheet keeps the source's full row count, so rows past the eleventh exist in
            ' it but get no copied content.
            newSheet.RowCount = incomingSheet.RowCount

            rowIndex = 0
            Do While rowIndex <= desiredAmountOfRows - 1
                newSheet.Rows(rowIndex).VerticalAlignment = incomingSheet.Rows(rowIndex).VerticalAlignment
                newSheet.Rows(rowIndex).HorizontalAlignment = incomingSheet.Rows(rowIndex).HorizontalAlignment
                newSheet.Rows(rowIndex).Visible = incomingSheet.Rows(rowIndex).Visible
                newSheet.Rows(rowIndex).Height = incomingSheet.Rows(rowIndex).Height
                newSheet.Rows(rowIndex).Tag = incomingSheet.Rows(rowIndex).Tag

                rowIndex += 1
            Loop

            colIndex = 0
            Do While colIndex <= incomingSheet.Columns.Count - 1
                newSheet.Columns.Add(colIndex, 1)

                newSheet.Columns.Item(colIndex).Visible = incomingSheet.Columns.Item(colIndex).Visible
                newSheet.Columns.Item(colIndex).VerticalAlignment = incomingSheet.Columns.Item(colIndex).VerticalAlignment
                newSheet.Columns.Item(colIndex).HorizontalAlignment = incomingSheet.Columns.Item(colIndex).HorizontalAlignment
                newSheet.Columns.Item(colIndex).Width = incomingSheet.Columns.Item(colIndex).Width

                rowIndex = 0
                Do While rowIndex <= desiredAmountOfRows - 1
                    newSheet.Cells(rowIndex, colIndex).CellType = incomingSheet.Cells(rowIndex, colIndex).CellType
                    newSheet.Cells(rowIndex, colIndex).ColumnSpan = incomingSheet.Cells(rowIndex, colIndex).ColumnSpan
                    newSheet.Cells(rowIndex, colIndex).RowSpan = incomingSheet.Cells(rowIndex, colIndex).RowSpan
                    newSheet.Cells(rowIndex, colIndex).BackColor = incomingSheet.Cells(rowIndex, colIndex).BackColor
                    newSheet.Cells(rowIndex, colIndex).Border = incomingSheet.Cells(rowIndex, colIndex).Border
                    newSheet.Cells(rowIndex, colIndex).ForeColor = incomingSheet.Cells(rowIndex, colIndex).ForeColor
                    newSheet.Cells(rowIndex, colIndex).Tag = incomingSheet.Cells(rowIndex, colIndex).Tag
                    newSheet.Cells(rowIndex, colIndex).Text = incomingSheet.Cells(rowIndex, colIndex).Text
                    newSheet.Cells(rowIndex, colIndex).Value = incomingSheet.Cells(rowIndex, colIndex).Value
                    newSheet.Cells(rowIndex, colIndex).HorizontalAlignment = incomingSheet.Cells(rowIndex, colIndex).HorizontalAlignment
                    newSheet.Cells(rowIndex, colIndex).VerticalAlignment = incomingSheet.Cells(rowIndex, colIndex).VerticalAlignment
                    rowIndex += 1
                Loop

                colIndex += 1
            Loop

            ' The message is shown after the copy, and only when the source had more than 11 rows.
            If incomingSheet.RowCount > 11 Then MessageBox.Show(MultiLang.Translate("Reduced the number of rows to 11 to fit in selected template."), MultiLang.Translate("Row Overload"), MessageBoxButtons.OK)

            Return newSpread
        Catch ex As Exception
            Throw ex
        End Try

    End Function
#End Region

#Region "Pictures"
    ''' <summary>
    ''' The control is looked up by the section and control names recorded for the context menu. The
    ''' designer form is told to update even when no control was found.
    ''' </summary>
    Sub MICPicture_Click(sender As Object, e As EventArgs)
        Dim pc As ARControl
        pc = CType(Report.Sections(_contextMenuSectionName).Controls(_contextMenuControlName), ARControl)
        If pc IsNot Nothing Then
            InsertPicture(CType(pc, Shape))
        End If

        Dim des As DesignerForm
        des = ParentForm
        des.UpdateDesigner(pc)
        des = Nothing

    End Sub

    ''' <summary>
    ''' Loads a user-chosen image file into the picture that belongs to the given shape border. Only
    ''' Detail sections and header sections get a picture; any other section type returns without
    ''' doing anything.
    ''' </summary>
    Public Sub InsertPicture(ByVal arc_shape As Shape)
        Dim PN As GrapeCity.ActiveReports.SectionReportModel.Picture
        Dim TB As GrapeCity.ActiveReports.SectionReportModel.RichTextBox = Nothing

        'Only allow for retrieve of picture from shape borders
        Select Case CType(arc_shape.Parent.type, SectionType)
            Case SectionType.Detail
                ' As in MIPaste_Click, Mid from position 13 strips the 12-character "ShapeBorder_"
                ' prefix. Detail groups name the picture by that suffix alone and also have a note
                ' box.
                PN = arc_shape.Parent.controls(Mid(arc_shape.Name, "ShapeBorder_ ".Length))
                TB = arc_shape.Parent.controls("RichTextBox_" + Mid(arc_shape.Name, "ShapeBorder_ ".Length))
            ' The range covers every section type whose enum value lies between ReportHeader and
            ' PageHeader. There, the picture carries a "Picture_" prefix, and no note box is
            ' looked up.
            Case SectionType.ReportHeader To SectionType.PageHeader
                PN = arc_shape.Parent.controls("Picture_" + Mid(arc_shape.Name, "ShapeBorder_ ".Length))
            Case Else
                Exit Sub
        End Select

        If PN Is Nothing Then Exit Sub

        Dim ofd As New OpenFileDialog

        ofd.CheckFileExists = True
        ofd.RestoreDirectory = True
        ofd.Filter =
            "Image files (*.png;*.jpg;*.gif;*.bmp;*.emf;*.exif;*.ico;*.tif;*.wmf)|*.png;*.jpg;*.gif;*.bmp;*.emf;*.exif;*.ico;*.tif;*.wmf|" +
            "All files (*.*)|*.*"

        Try
            If ofd.ShowDialog = DialogResult.OK Then
                Dim bmp As Bitmap
                Dim bin() As Byte
                ' The selection is checked only after the dialog closes, so a missing destination
                ' is reported after the user has picked a file.
                If Selection Is Nothing Then Throw New Exception(MultiLang.Translate("Error: No Destination Selected"))
                If Me.Selection.Count = 0 Then Throw New Exception(MultiLang.Translate("Error: No Destination Selected"))

                bmp = New Bitmap(ofd.FileName)

                ' The bitmap is shown in the picture, and the bytes General.imagetoPNGBinary
                ' returns for it are kept in the picture's Tag.
                bin = General.imagetoPNGBinary(Of Bitmap)(bmp)

                PN.Image = bmp
                PN.Tag = bin

                If TB IsNot Nothing Then
                    Dim parent As DesignerForm = Me.ParentForm
                    parent.setRTFFont(TB)
                    parent = Nothing
                    ' The note box gets the designer's font, then a bold "Comment:" label with the
                    ' chosen file's full path.
                    FormatTextboxWithHtmlString(TB, FormatTextWithBoldedHtml(ofd.FileName.ToString(), MultiLang.Translate("Comment: "), 0))
                End If

                ' Only "[Nothing]" or "[Text]" is upgraded; any other tag on the shape is left as
                ' it is.
                If arc_shape.Tag = "[Nothing]" Or arc_shape.Tag = "[Text]" Then arc_shape.Tag = "[ImageWithNote]"

                PN.BringToFront()
            End If
        Catch ex As IO.IOException
            ' File read errors get their own message naming the file; any other error shows its
            ' own message.
            MsgBox(MultiLang.Translate("Error reading image from file ") & ofd.FileName)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

End Class
End Namespace
