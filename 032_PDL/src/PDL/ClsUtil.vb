' Converts between 4-byte IEEE single-precision values and byte arrays, and adds helpers for
' DataTables, files, audit-stamp columns and trailing AND/OR or comma trimming. BinarytoIEEE cuts
' a byte array into groups of four and decodes each through IEEEtoNumber. IEEEtoBinary encodes
' each Single through NumberToieee and packs the results. In both directions byte 0 holds the
' least significant bits and byte 3 holds the sign and the high exponent bits. The DataSet
' overload of setLastUpdateSiteAndGMT gets its stamp values from the Sub overload, then writes
' them into a copy.
Imports PDL
Imports System.IO
Imports belmemex.util.General
Namespace PDL
Public Class ClsUtil

    Public Enum dataType
        charac = 200
        number = 3
        bit = 2
        unknown = 129
    End Enum

#Region "UNITY BYTES ORDER"
    ''' <summary>
    ''' number_array is replaced, so its incoming content is ignored. Bytes after the last full
    ''' group of four are dropped, so 10 bytes give 2 values, and an empty input gives an empty
    ''' result.
    ''' </summary>
    Public Shared Sub BinarytoIEEE(ByVal raw_array() As Byte, ByRef number_array() As Single)

        Dim intLoop As Long
        Dim lngLoop As Long
        Dim bytBytes(3) As Byte

        ' Get array max (4 bytes in each array entry)
        intLoop = (UBound(raw_array) + 1) \ 4

        ' Make result array correct size
        ReDim number_array(intLoop - 1)

        For lngLoop = 0 To intLoop - 1

            ' Extract 4 bytes into byte array
            bytBytes(0) = raw_array(lngLoop * 4)
            bytBytes(1) = raw_array(lngLoop * 4 + 1)
            bytBytes(2) = raw_array(lngLoop * 4 + 2)
            bytBytes(3) = raw_array(lngLoop * 4 + 3)

            ' Convert bytes to single
            number_array(lngLoop) = IEEEtoNumber(bytBytes)

        Next lngLoop

    End Sub


    ''' <summary>
    ''' Decodes the first four bytes, byte 3 being most significant. Example: bytes 0, 0, 128, 63
    ''' give sign +1, exponent (63*256+128) And 32640 \ 128 = 127 and mantissa 0, so the result is 1
    ''' * 2^(127-127) = 1.
    ''' </summary>
    Public Shared Function IEEEtoNumber(ByVal ieee_byte_array() As Byte) As String

        Dim lngTemp_long As Long
        Dim intSign As Integer
        Dim dblExponent As Double
        Dim dblMantissa As Double
        Dim dblYield As Double

        ' --- Get Sign ---

        ' Get third byte
        lngTemp_long = ieee_byte_array(3)

        ' Get bit 8 - 1 = negative number, 0 = positive
        intSign = (lngTemp_long And 128) \ 128
        If intSign <> 0 Then intSign = -1
        If intSign = 0 Then intSign = 1



        ' --- Get Exponent ---

        ' Get bits 7 - 1 (shift byte up by 1 and get lower 7 bits)
        lngTemp_long = ieee_byte_array(3)
        lngTemp_long = lngTemp_long * 256 + ieee_byte_array(2)
        ' 32640 keeps the 8 exponent bits, which span byte 3's low 7 bits and byte 2's top bit;
        ' dividing by 128 shifts them down to the range 0 to 255.
        dblExponent = (lngTemp_long And 32640) \ 128

        ' --- Get Mantissa ---

        ' Place first 3 bytes at end of a long (ignoring first bit of second byte)
        lngTemp_long = ieee_byte_array(2)
        ' The mask 8388607 keeps the low 23 bits and drops byte 2's top bit, which belongs to the
        ' exponent; dividing by 2^23 gives a fraction in [0, 1).
        lngTemp_long = lngTemp_long * 256 + ieee_byte_array(1)
        lngTemp_long = lngTemp_long * 256 + ieee_byte_array(0)

        ' Turn off exponent in mantissa
        dblMantissa = (lngTemp_long And 8388607) / (2 ^ 23)


        ' --- Get the number ---

        If dblExponent = 0 And dblMantissa = 0 Then
            dblYield = 0
        ElseIf dblExponent > 0 And dblExponent < 255 Then
            ' Normal values add the implicit leading 1 and remove the exponent bias of 127.
            dblYield = CSng(intSign * (1 + dblMantissa) * (2 ^ (dblExponent - 127)))
        ElseIf dblExponent = 0 And dblMantissa <> 0 Then ' denormal value
            ' Exponent 0 with a nonzero fraction has no implicit 1 and a fixed scale of 2^-126.
            dblYield = CSng(intSign * dblMantissa * (2 ^ -126))
        ElseIf dblExponent = 255 And dblMantissa = 0 Then ' overflow condition 
            dblYield = intSign * Double.PositiveInfinity
        ElseIf dblExponent = 255 And dblMantissa <> 0 Then ' not a number
            dblYield = Double.NaN
        End If

        Return dblYield

    End Function

    ''' <summary>
    ''' Value i fills bytes 4i to 4i+3, so n values give a 4n-byte array. bytBytes is the scratch
    ''' buffer reused for every value.
    ''' </summary>
    Public Shared Sub IEEEtoBinary(ByVal number_array() As Single, ByRef binary_array() As Byte)

        Dim lngCount As Long
        Dim lngLoop As Long
        Dim bytBytes(3) As Byte
        Dim lngSize As Long

        ' Get array max (4 bytes in each array entry)
        lngCount = UBound(number_array) + 1
        lngSize = (lngCount * (4) - 1)

        ' Make result array correct size
        ReDim binary_array(lngSize)

        For lngLoop = 0 To lngCount - 1

            ' Extract 4 bytes into byte array
            NumberToieee(number_array(lngLoop), bytBytes)

            ' Store bytes
            binary_array(lngLoop * 4) = bytBytes(0)
            binary_array(lngLoop * 4 + 1) = bytBytes(1)
            binary_array(lngLoop * 4 + 2) = bytBytes(2)
            binary_array(lngLoop * 4 + 3) = bytBytes(3)

        Next lngLoop

    End Sub


    ''' <summary>
    ''' ieee_byte_array must already hold at least four elements, because it is written but not
    ''' resized. Zero, NaN and the two infinities take fixed bit patterns, and other values are
    ''' normalised by hand.
    ''' </summary>
    Public Shared Sub NumberToieee(ByVal raw_single As Single, ByRef ieee_byte_array() As Byte)

        Dim intSign As Long
        Dim lngAccumulator As Double
        Dim lngExponent As Long
        Dim lngMantissa As Long
        Dim strHex As String

        If raw_single = 0 Then
            strHex = "00000000"
        ElseIf Single.IsNaN(raw_single) Then
            strHex = "7FC00000"
        ElseIf Single.IsInfinity(raw_single) Then
            strHex = If(raw_single > 0, "7F800000", "FF800000")
        Else
            ' Get value of raw_single and check sign
            lngAccumulator = raw_single
            If lngAccumulator < 0 Then
                intSign = 1
                lngAccumulator = -(lngAccumulator)
            Else
                intSign = 0
            End If

            ' Get exponent
            lngExponent = 127
            ' Doubling or halving until the value lies in [1, 2) counts the power of two onto the
            ' bias 127. Example: 6 becomes 3, then 1.5, so the exponent is 129.
            If lngAccumulator < 1 Then
                Do Until lngAccumulator >= 1
                    lngAccumulator = lngAccumulator * 2
                    lngExponent = lngExponent - 1
                Loop
            Else
                Do Until lngAccumulator < 2
                    lngAccumulator = lngAccumulator / 2
                    lngExponent = lngExponent + 1
                Loop
            End If

            ' Get mantissa
            lngAccumulator = lngAccumulator - 1
            ' Exponent and fraction are packed as one integer. For 6 this gives 129 * 2^23 + 0.5 *
            ' 2^23 = 1086324736, which is hex 40C00000.
            lngMantissa = (lngExponent * (2 ^ 23)) + (lngAccumulator * (2 ^ 23))

            ' Get sign
            If intSign <> 0 Then
                ' Adding -2^31 makes the Long negative. Hex then gives 16 two's-complement digits,
                ' and Right keeps the low 8, whose top bit is the sign, so -6 gives C0C00000.
                lngMantissa = (-2 ^ 31) + lngMantissa
            End If

            ' The hex pairs below are read from the right, so byte 0 takes the last two digits:
            ' 40C00000 gives bytes 00, 00, C0, 40.
            strHex = Right(Hex(lngMantissa), 8)

        End If

        ' unity bytes order
        ieee_byte_array(0) = Val("&h" & Mid(strHex, 7, 2))
        ieee_byte_array(1) = Val("&h" & Mid(strHex, 5, 2))
        ieee_byte_array(2) = Val("&h" & Mid(strHex, 3, 2))
        ieee_byte_array(3) = Val("&h" & Mid(strHex, 1, 2))

    End Sub

#End Region

    ''' <summary>
    ''' Reverses the row order while keeping the caller's DataTable object. The copy is needed
    ''' because writing mirrored rows straight into the original would overwrite rows before they
    ''' are read. Rows A, B, C go into the copy as C, B, A and are then written back. An empty table
    ''' is left as it is.
    ''' </summary>
    Public Shared Sub reverseTable(ByRef incoming_datatable As DataTable)

        Dim return_dt As DataTable
        return_dt = incoming_datatable.Copy()
        Dim total_rows As Integer = incoming_datatable.Rows.Count - 1
        Dim i As Integer
        For i = 0 To total_rows
            return_dt.Rows(i).ItemArray = incoming_datatable.Rows(total_rows - i).ItemArray
        Next
        For i = 0 To total_rows
            incoming_datatable.Rows(i).ItemArray = return_dt.Rows(i).ItemArray
        Next
    End Sub

    ''' <summary>
    ''' FileMode.Open needs the file to exist; a missing file raises an exception that is rethrown
    ''' to the caller.
    ''' </summary>
    Public Shared Function filetoBinary(ByVal file_full_path As String) As Byte()
        Try
            Dim stream As New FileStream(file_full_path, FileMode.Open)
            Return streamtoBinary(stream)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns a stamped copy and leaves incoming_dataset untouched, or returns the input itself
    ''' when isValidDataset rejects it. Only tables that have all three audit columns are changed,
    ''' and every row gets the same three values.
    ''' </summary>
    Public Shared Function setLastUpdateSiteAndGMT(ByVal incoming_dataset As DataSet, Optional ByRef ent_id As Integer = 0, Optional ByRef site_id As Integer = 0, Optional ByRef site_code As String = Nothing) As DataSet

        Dim changed_data_set As DataSet
        Dim dt As DataTable
        Dim row As DataRow
        Dim site_code_string As String = ""
        Dim gmt_time_string As String = ""
        Dim last_upd_db_id As String = ""

        Try
            If isValidDataset(incoming_dataset) = False Then
                Return incoming_dataset
            End If

            changed_data_set = incoming_dataset.Copy()
            setLastUpdateSiteAndGMT(gmt_time_string, site_code_string, last_upd_db_id, ent_id, site_id)

            ' VB compares Nothing as an empty string, so only a non-empty site_code overrides the
            ' computed site string.
            If site_code <> Nothing Then site_code_string = site_code

            For Each dt In changed_data_set.Tables
                If dt.Columns.Contains("gmt_last_updated") And dt.Columns.Contains("last_upd_db_site") And dt.Columns.Contains("last_upd_db_id") Then
                    For Each row In dt.Rows
                        row.Item("gmt_last_updated") = gmt_time_string
                        row.Item("last_upd_db_site") = site_code_string
                        row.Item("last_upd_db_id") = last_upd_db_id
                    Next
                End If
            Next

        Catch ex As Exception
            Throw ex
        End Try

        Return changed_data_set

    End Function

    ''' <summary>
    ''' Fills three output strings: a site identifier, the current UTC time formatted by
    ''' convertTestDateTimeStandardFormat with 0, and an id that is always "1".
    ''' </summary>
    Public Shared Sub setLastUpdateSiteAndGMT(ByRef gmt_last_updated As String, ByRef last_upd_db_site As String, ByRef last_upd_db_id As String, Optional ByRef ent_id As Integer = 0, Optional ByRef site_id As Integer = 0)

        Dim now_datetime As DateTime
        Try

            ' With ent_id 0 a fixed site string is used and site_id is ignored. Otherwise ent_id
            ' and site_id are each passed to convertDecimalToHex with 8 and joined, ent_id first.
            If ent_id = 0 Then
                last_upd_db_site = "000003F0066FD34F"
            Else
                last_upd_db_site = convertDecimalToHex(ent_id, 8) & convertDecimalToHex(site_id, 8)
            End If
            now_datetime = Now.ToUniversalTime()
            gmt_last_updated = convertTestDateTimeStandardFormat(now_datetime, 0)
            last_upd_db_id = CStr(1)

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Public Shared Function removeLastAndORInString(ByVal incoming_string As String) As String

        Dim string_to_r As String = incoming_string
        Try
            ' Matches whitespace, then AND or OR in any case, then optional whitespace at the end,
            ' and replaces it with one space: "a=1 AND b=2 and " becomes "a=1 AND b=2 ". Only the
            ' last keyword is removed, and "a xor" is kept because the keyword must follow
            ' whitespace.
            Dim reg As New Text.RegularExpressions.Regex("\s(?i)(AND|OR)\s*$")
            string_to_r = reg.Replace(incoming_string, " ")
        Catch ex As Exception
            ' Any failure, such as a null input, returns the input unchanged.
            string_to_r = incoming_string

        End Try
        Return string_to_r

    End Function

    Public Shared Function removeLastComma(ByVal incoming_string As String) As String
        Dim string_to_r As String = incoming_string

        Try
            ' The result is trimmed only when a trailing comma is found: " a, b, " gives "a, b",
            ' while " a " comes back as it was.
            If incoming_string.Trim.EndsWith(",") Then
                string_to_r = incoming_string.Trim.Substring(0, incoming_string.Trim.Length - 1)
            End If

        Catch
            ' A null input fails on Trim and ends up here, so Nothing is returned.
            Return incoming_string
        End Try
        Return string_to_r

    End Function

End Class

End Namespace
