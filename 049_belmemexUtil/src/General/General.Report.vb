Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO

Namespace belmemex.util

    ''' <summary>
    ''' Helpers of the report component (021): sizes and ratios of report slots, row sets and columns
    ''' taken from tables, text appended to a rich-text box, the location path of an asset.
    ''' </summary>
    Partial Public Class General

        ''' <summary>Appends text in the given font to the box's rich text, with a line break when asked.</summary>
        Public Shared Sub FormatWindowsRTF_AppendString(ByVal rtb As RichTextBox, ByVal font_name As String, ByVal font_size As Single,
                                                        ByVal is_bold As Boolean, ByVal text As String, ByVal new_line As Boolean)
            Dim start As Integer = rtb.TextLength
            rtb.AppendText(If(text, "") & If(new_line, vbCrLf, ""))
            rtb.Select(start, rtb.TextLength - start)
            rtb.SelectionFont = New Font(font_name, font_size, If(is_bold, FontStyle.Bold, FontStyle.Regular))
            rtb.Select(rtb.TextLength, 0)
        End Sub

        ''' <summary>One row for each distinct combination of the given columns (the first row met of each).</summary>
        Public Shared Function getSampleRowset(ByVal table As DataTable, ByVal columns() As String) As DataRowCollection
            If table Is Nothing Then Return New DataTable().Rows
            ' Whole rows: the callers read other columns of the sample (its asset, its section) too.
            Dim samples As DataTable = table.Clone
            Dim seen As New HashSet(Of String)
            For Each row As DataRow In table.Rows
                If row.RowState = DataRowState.Deleted Then Continue For
                Dim key As New System.Text.StringBuilder
                For Each column In columns
                    key.Append(row(column).ToString).Append(ChrW(1))
                Next
                If seen.Add(key.ToString) Then samples.ImportRow(row)
            Next
            Return samples.Rows
        End Function

        ''' <summary>A table of the distinct values of the given columns, in the order first met.</summary>
        Public Shared Function SelectDistinct_fromDatatable(ByVal table As DataTable, ByVal columns() As String) As DataTable
            If table Is Nothing Then Return New DataTable()
            Return table.DefaultView.ToTable(True, columns)
        End Function

        ''' <summary>The values of one column, as an array.</summary>
        Public Shared Function columnToArray(ByVal table As DataTable, ByVal column_name As String) As Object()
            Dim values As New List(Of Object)
            For Each row As DataRow In table.Rows
                values.Add(row(column_name))
            Next
            Return values.ToArray()
        End Function

        ''' <summary>How much a width must shrink to fit another (first / second), 1 when the second is 0.</summary>
        Public Shared Function getRatio(ByVal first As Single, ByVal second As Single) As Single
            If second = 0 Then Return 1
            Return first / second
        End Function

        ''' <summary>How much a size must shrink to fit a slot: the greater of the width and height ratios.</summary>
        Public Shared Function getRatio(ByVal actual As Size, ByVal slot As Size) As Single
            Return greaterOf(getRatio(CSng(actual.Width), slot.Width), getRatio(CSng(actual.Height), slot.Height))
        End Function

        Public Shared Function greaterOf(ByVal first As Single, ByVal second As Single) As Single
            Return If(first > second, first, second)
        End Function

        ''' <summary>The size divided by the ratio.</summary>
        Public Shared Function setRatio(ByVal ratio As Single, ByVal size As Size) As Size
            If ratio = 0 Then Return size
            Return New Size(CInt(size.Width / ratio), CInt(size.Height / ratio))
        End Function

        ''' <summary>The image as PNG bytes.</summary>
        Public Shared Function imagetoPNGBinary(Of T As Image)(ByVal image As T) As Byte()
            Using stream As New MemoryStream()
                image.Save(stream, ImageFormat.Png)
                Return stream.ToArray()
            End Using
        End Function

        ''' <summary>
        ''' The location of an asset: the names of the segments and sites above it, from the asset up to the
        ''' agent's top site, joined by "\" ("string"), or the list of those names.
        ''' </summary>
        Public Shared Function findassetpathfrom(ByVal asset_uuid As String, ByVal top_name As String, ByVal site_segment_dataset As DataSet,
                                                 ByVal site_asset_dataset As DataSet, ByVal return_type As String) As Object
            Dim names As New List(Of String)
            Dim current As String = asset_uuid
            Dim seen As New HashSet(Of String)
            While Not String.IsNullOrEmpty(current) AndAlso seen.Add(current)
                Dim parent As String = Nothing
                For Each ds As DataSet In New DataSet() {site_asset_dataset, site_segment_dataset}
                    If Not isValidDataset(ds) Then Continue For
                    For Each table As DataTable In ds.Tables
                        Dim key As String = If(table.Columns.Contains("asset_UUID") AndAlso current = asset_uuid, "asset_UUID",
                                            If(table.Columns.Contains("child_uuid"), "child_uuid", Nothing))
                        If key Is Nothing OrElse Not table.Columns.Contains("parent_uuid") Then Continue For
                        For Each row As DataRow In table.Select(key & " = '" & current.Replace("'", "''") & "'")
                            parent = row("parent_uuid").ToString
                            If table.Columns.Contains("parent_name") Then names.Insert(0, row("parent_name").ToString)
                            Exit For
                        Next
                        If parent IsNot Nothing Then Exit For
                    Next
                    If parent IsNot Nothing Then Exit For
                Next
                current = parent
            End While
            If Not String.IsNullOrEmpty(top_name) AndAlso (names.Count = 0 OrElse names(0) <> top_name) Then names.Insert(0, top_name)
            If return_type = "string" Then Return String.Join("\", names)
            Return names
        End Function
    End Class

End Namespace
