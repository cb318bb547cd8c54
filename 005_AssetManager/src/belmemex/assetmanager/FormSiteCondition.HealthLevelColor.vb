Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormSiteCondition

    ''' <summary>
    ''' The colour of a health level (health_level_type.lc_color_code through the data layer's
    ''' getHealthLevel: a Win32 colour number, or "r,g,b"); grey when the level has none.
    ''' </summary>
    Private Function getHealthLevelColorAsColor(ByVal pdo As Object, ByVal health_level As Integer) As Color
        Try
            Dim levels As DataSet = pdo.getHealthLevel()
            For Each row As DataRow In levels.Tables(0).Rows
                If row("health_lev_type_code").ToString <> health_level.ToString OrElse IsDBNull(row("lc_color_code")) Then Continue For
                Dim code As String = row("lc_color_code").ToString
                If code.Contains(",") Then
                    Dim rgb = code.Split(","c)
                    Return Color.FromArgb(CInt(rgb(0)), CInt(rgb(1)), CInt(rgb(2)))
                End If
                Return ColorTranslator.FromWin32(CInt(code))
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "getHealthLevelColorAsColor")
        End Try
        Return Color.Gray
    End Function

End Class
End Namespace
