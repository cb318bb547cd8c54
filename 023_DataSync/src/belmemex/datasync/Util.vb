Namespace belmemex.datasync

    ''' <summary>
    ''' Helpers of the DataSync classes (imported as DataSync.belmemex.datasync.Util).
    ''' </summary>
    Public Module Util

        ''' <summary>
        ''' Compares two MCEGold version strings ("1040.0.0") part by part as numbers: -1 when a is older than b, 0 when
        ''' they are the same, 1 when a is newer. A missing part counts as 0.
        ''' </summary>
        Public Function compareMCEGoldVersions(ByVal a As String, ByVal b As String) As Integer
            Dim parts_a() As String = a.Trim.Split("."c)
            Dim parts_b() As String = b.Trim.Split("."c)
            For i As Integer = 0 To Math.Max(parts_a.Length, parts_b.Length) - 1
                Dim x As Long = If(i < parts_a.Length AndAlso parts_a(i) <> "", CLng(parts_a(i)), 0)
                Dim y As Long = If(i < parts_b.Length AndAlso parts_b(i) <> "", CLng(parts_b(i)), 0)
                If x < y Then Return -1
                If x > y Then Return 1
            Next
            Return 0
        End Function

    End Module

End Namespace
