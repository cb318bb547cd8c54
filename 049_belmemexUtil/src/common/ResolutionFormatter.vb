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

    End Class

End Namespace
