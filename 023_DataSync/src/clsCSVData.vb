' Reads delimited text into a single "csv" table and writes it back with the same Separator and
' TextQualifier. LoadCSV builds the columns from the first line, and SaveAsCSV quotes a value only
' when Quote finds that it needs it.
Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' A CSV file (the Megger MIT1020 export) as a data set of one table: read with its separator and text qualifier, the
''' first line giving the column names when it is a header; written back the same way.
''' </summary>
Public Class clsCSVData

    Public Property Separator As String = ","
    Public Property TextQualifier As String = """"
    Public Property CSVDataSet As New DataSet

    Public Sub LoadCSV(ByVal file_path As String, ByVal has_header As Boolean)
        Dim table As New DataTable("csv")
        Using parser As New TextFieldParser(file_path)
            parser.TextFieldType = FieldType.Delimited
            parser.SetDelimiters(Separator)
            ' Only quote handling is switched on or off here; the qualifier's character itself is
            ' not passed to the parser.
            parser.HasFieldsEnclosedInQuotes = TextQualifier <> ""
            Dim first As Boolean = True
            While Not parser.EndOfData
                Dim fields() As String = parser.ReadFields()
                If first Then
                    For i = 0 To fields.Length - 1
                        ' Names are trimmed, and a blank or repeated name falls back to its
                        ' position. For example, "A,,A" gives A, Column2, Column3.
                        table.Columns.Add(If(has_header AndAlso fields(i).Trim <> "" AndAlso Not table.Columns.Contains(fields(i).Trim), fields(i).Trim, "Column" & (i + 1)))
                    Next
                    first = False
                    ' A header line is never a data row; without a header the first line sets the
                    ' columns and is also kept as data.
                    If has_header Then Continue While
                End If
                ' A row longer than those before it adds columns, while a shorter row leaves its
                ' remaining cells empty.
                While table.Columns.Count < fields.Length
                    table.Columns.Add("Column" & (table.Columns.Count + 1))
                End While
                table.Rows.Add(fields)
            End While
        End Using
        ' A new set replaces the old one, so tables from an earlier load do not linger.
        CSVDataSet = New DataSet
        CSVDataSet.Tables.Add(table)
    End Sub

    Public Sub SaveAsCSV(ByVal file_path As String)
        Dim table As DataTable = CSVDataSet.Tables(0)
        Dim text As New StringBuilder
        ' A header line is always written, so a file loaded without one is saved with Column1,
        ' Column2 and so on.
        text.AppendLine(String.Join(Separator, table.Columns.Cast(Of DataColumn)().Select(Function(c) Quote(c.ColumnName))))
        For Each row As DataRow In table.Rows
            text.AppendLine(String.Join(Separator, row.ItemArray.Select(Function(v) Quote(If(v Is DBNull.Value, "", v.ToString)))))
        Next
        File.WriteAllText(file_path, text.ToString)
    End Sub

    Private Function Quote(ByVal value As String) As String
        ' With separator "," the value a,b is written as "a,b", and a qualifier inside a value is
        ' doubled. An empty qualifier writes every value as it is.
        If TextQualifier = "" OrElse Not (value.Contains(Separator) OrElse value.Contains(TextQualifier) OrElse value.Contains(vbLf)) Then Return value
        Return TextQualifier & value.Replace(TextQualifier, TextQualifier & TextQualifier) & TextQualifier
    End Function

End Class
