Imports System.Globalization

Namespace belmemex.util

    ''' <summary>The date, number, binary and code conversions of the program.</summary>
    Partial Public Class General

        ''' <summary>The two forms of the program's date/time text.</summary>
        Public Enum BELMEMEX_GlobalDateTimeFormatEnum
            ''' <summary>yyyy-MM-dd HH:mm:ss</summary>
            GlobalStandard = 0
            ''' <summary>yyyyMMdd HH:mm:ss (not 1, the value of BelmemexDateTimeFormatEnum.GMT: a GMT time in the standard form)</summary>
            GlobalNoSlashes = 2
        End Enum

        Private Shared ReadOnly _random As New Random

        Private Shared Function ParseDate(ByVal value As Object) As DateTime
            If TypeOf value Is DateTime Then Return DirectCast(value, DateTime)
            Dim text = value.ToString.Trim
            Dim result As DateTime
            Dim formats() = {"yyyy-MM-dd HH:mm:ss.FFFFFFFFF", "yyyy-MM-dd HH:mm:ss", "yyyyMMdd HH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ssK", "yyyy-MM-dd"}
            If DateTime.TryParseExact(text, formats, CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then Return result
            ' A test date carries the test type in its fraction (".<9 digits>"): read the date part.
            If text.Length > 19 AndAlso DateTime.TryParseExact(text.Substring(0, 19), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then Return result
            Return DateTime.Parse(text, CultureInfo.CurrentCulture)
        End Function

        ''' <summary>A date (or its text in any culture) in the program's standard text form.</summary>
        Public Shared Function convertTestDateTimeStandardFormat(ByVal date_value As Object, Optional ByVal format As BELMEMEX_GlobalDateTimeFormatEnum = BELMEMEX_GlobalDateTimeFormatEnum.GlobalStandard) As String
            Dim value = ParseDate(date_value)
            If format = BELMEMEX_GlobalDateTimeFormatEnum.GlobalNoSlashes Then
                Return value.ToString("yyyyMMdd HH:mm:ss", CultureInfo.InvariantCulture)
            End If
            Return value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' The stored test time of a date: "yyyy-MM-dd HH:mm:ss", and for a test type above 0 its id in
        ''' the fraction, padded to nine digits, so tests of one second still get distinct keys
        ''' (type 14 at 2020-01-02 03:04:05 gives "2020-01-02 03:04:05.000000014").
        ''' </summary>
        Public Shared Function convertTestDateTime(ByVal test_date_time As Object, Optional ByVal test_type_id As Integer = 0) As String
            Dim text = ParseDate(test_date_time).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            If test_type_id > 0 Then text &= "." & test_type_id.ToString("000000000", CultureInfo.InvariantCulture)
            Return text
        End Function

        ''' <summary>A stored test time text (with or without the test type in its fraction) as a Date.</summary>
        Public Shared Function parseTestDateTime(ByVal test_date_time As Object) As DateTime
            Return ParseDate(test_date_time)
        End Function

        ''' <summary>Now in GMT, in the standard text form.</summary>
        Public Shared Function GetNowGMT() As String
            Return DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        Public Shared Function getCurrentGMTFormat() As String
            Return GetNowGMT()
        End Function

        Public Shared Function ConvertFahrenheitToCelsius(ByVal fahrenheit As Double) As Double
            Return (fahrenheit - 32.0) * 5.0 / 9.0
        End Function

        Public Shared Function ConvertCelsiusToFahrenheit(ByVal celsius As Double) As Double
            Return celsius * 9.0 / 5.0 + 32.0
        End Function

        ''' <summary>The number in upper-case hexadecimal, left-padded with zeros to width digits.</summary>
        Public Shared Function convertDecimalToHex(ByVal value As Object, ByVal width As Integer) As String
            Return Convert.ToInt64(value).ToString("X").PadLeft(width, "0"c)
        End Function

        ''' <summary>The site code of an enterprise and a site (or tester serial): both in 8 hex digits.</summary>
        Public Shared Function generateSiteCode(ByVal enterprise_id As Object, ByVal site_id As Object) As String
            Return convertDecimalToHex(enterprise_id, 8) & convertDecimalToHex(site_id, 8)
        End Function

        ''' <summary>A random whole number from 1 to max_value.</summary>
        Public Shared Function Random_number(ByVal max_value As Integer) As Integer
            SyncLock _random
                Return _random.Next(1, max_value + 1)
            End SyncLock
        End Function

        ''' <summary>"r,g,b" as a Win32 colour integer (red in the low byte, as ColorTranslator.FromWin32 reads it); 0 when unreadable.</summary>
        Public Shared Function convertRGBStringToInteger(ByVal rgb As String) As Integer
            Try
                Dim parts = rgb.Split(","c)
                Return Drawing.ColorTranslator.ToWin32(Drawing.Color.FromArgb(CInt(parts(0)), CInt(parts(1)), CInt(parts(2))))
            Catch ex As Exception
                Return 0
            End Try
        End Function

        ''' <summary>Replaces the byte arrays of the column with their Base64 text.</summary>
        Public Shared Sub convertBinarytoBase64(ByRef ds As DataSet, ByVal column_name As String)
            ConvertColumn(ds, column_name, Function(value) If(TypeOf value Is Byte(), Convert.ToBase64String(DirectCast(value, Byte())), value))
        End Sub

        ''' <summary>Replaces the Single arrays of the column with the Base64 text of their IEEE bytes.</summary>
        Public Shared Sub convertSinglestoBase64(ByRef ds As DataSet, ByVal column_name As String)
            ConvertColumn(ds, column_name,
                          Function(value)
                              If Not TypeOf value Is Single() Then Return value
                              Dim singles = DirectCast(value, Single())
                              Dim bytes(singles.Length * 4 - 1) As Byte
                              Buffer.BlockCopy(singles, 0, bytes, 0, bytes.Length)
                              Return Convert.ToBase64String(bytes)
                          End Function)
        End Sub

        Private Shared Sub ConvertColumn(ByVal ds As DataSet, ByVal column_name As String, ByVal convert_value As Func(Of Object, Object))
            If ds Is Nothing Then Exit Sub
            For Each table As DataTable In ds.Tables
                If Not table.Columns.Contains(column_name) Then Continue For
                Dim column = table.Columns(column_name)
                Dim values As New List(Of Object)
                For Each row As DataRow In table.Rows
                    values.Add(If(row.RowState = DataRowState.Deleted, Nothing, convert_value(row(column))))
                Next
                If column.DataType IsNot GetType(String) AndAlso values.Exists(Function(v) TypeOf v Is String) Then
                    Dim ordinal = column.Ordinal
                    table.Columns.Remove(column)
                    column = table.Columns.Add(column_name, GetType(String))
                    column.SetOrdinal(ordinal)
                End If
                For i As Integer = 0 To table.Rows.Count - 1
                    If table.Rows(i).RowState <> DataRowState.Deleted Then table.Rows(i)(column) = If(values(i), DBNull.Value)
                Next
            Next
        End Sub

        ''' <summary>IEEE single-precision bytes (little-endian) as Singles.</summary>
        Public Shared Sub BinarytoIEEE(ByVal bytes() As Byte, ByRef values() As Single)
            ReDim values(bytes.Length \ 4 - 1)
            Buffer.BlockCopy(bytes, 0, values, 0, values.Length * 4)
        End Sub

        ''' <summary>Everything left in the stream, from its start.</summary>
        Public Shared Function streamtoBinary(ByVal stream As Stream) As Byte()
            If stream.CanSeek Then stream.Position = 0
            Using ms As New MemoryStream
                stream.CopyTo(ms)
                Return ms.ToArray
            End Using
        End Function

        Public Shared Function filetoBinary(ByVal file_path As String) As Byte()
            Return File.ReadAllBytes(file_path)
        End Function

    End Class

End Namespace
