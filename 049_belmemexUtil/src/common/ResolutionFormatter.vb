Namespace belmemex.common

    ''' <summary>
    ''' Formats measured values for display with the number of decimals their resolution asks for.
    ''' </summary>
    Public Class ResolutionFormatter

        ''' <summary>
        ''' Rounds to decimal_point digits with the current culture's separators: 3.14159 with 2 gives
        ''' "3.14". If FormatNumber rejects the digit count, the number comes back unrounded.
        ''' </summary>
        Public Shared Function DecimalFormat(ByVal original_num As Single, ByVal decimal_point As Integer) As String
            Try
                Return FormatNumber(original_num, decimal_point)
            Catch ex As Exception
                Return CStr(original_num)
            End Try
        End Function

        ''' <summary>
        ''' The value with decimal_point decimals (the measurement type's resolution); a negative
        ''' decimal_point takes default_decimals. reference_value is the frequency or voltage the
        ''' value was measured at, which does not change the decimals. 12.3456 with 2 gives "12.35".
        ''' </summary>
        Public Shared Function FormatValueForResolution(ByVal value As Single, ByVal belmemex_mloc_type_id As Integer, ByVal decimal_point As Integer,
                                                        Optional ByVal reference_value As Single = -1, Optional ByVal default_decimals As Integer = 3) As String
            Dim decimals As Integer = If(decimal_point >= 0, decimal_point, default_decimals)
            Return value.ToString("F" & Math.Min(decimals, 15))
        End Function

        ''' <summary>
        ''' As FormatValueForResolution, with the decimals of the measurement type's row in
        ''' reference_table (columns belmemex_mloc_type_id and decimal_point) when it has one.
        ''' default_decimals comes back as the number of decimals used (the spread's format).
        ''' </summary>
        Public Shared Function FormatValueForResolutionWithRefLookup(ByVal value As Single, ByVal belmemex_mloc_type_id As Integer, ByVal decimal_point As Integer,
                                                                     ByVal reference_table As DataTable, Optional ByRef default_decimals As Integer = 3) As String
            If reference_table IsNot Nothing AndAlso reference_table.Columns.Contains("belmemex_mloc_type_id") AndAlso reference_table.Columns.Contains("decimal_point") Then
                For Each row As DataRow In reference_table.Select("belmemex_mloc_type_id = " & belmemex_mloc_type_id)
                    If Not row.IsNull("decimal_point") Then
                        decimal_point = CInt(row("decimal_point"))
                        Exit For
                    End If
                Next
            End If
            Dim text As String = FormatValueForResolution(value, belmemex_mloc_type_id, decimal_point, -1, default_decimals)
            If decimal_point >= 0 Then default_decimals = decimal_point
            Return text
        End Function

        Private Shared _references As ReferenceObjects

        ''' <summary>The program's references (data layer, main window) the formatter is used with (009's test history route).</summary>
        Public Shared Sub Initialize(ByRef references As ReferenceObjects)
            _references = references
        End Sub

    End Class

End Namespace
