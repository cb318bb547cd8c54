Namespace belmemex.util

    ''' <summary>The zone an agent's time-zone preference (an object with TimeZone: UseLocal, tzName) stands for.</summary>
    Public Class TimeZoneHelper

        Public Shared Function GetSelectedTimeZone(ByVal ui As Object) As TimeZoneInfo
            Try
                If ui.TimeZone.UseLocal Then Return TimeZoneInfo.Local
                Return BelmemexTimeZoneInformation.FindSystemTimeZoneById(ui.TimeZone.tzName)
            Catch ex As Exception
                Debug.WriteLine("GetSelectedTimeZone: " & ex.Message)
                Return TimeZoneInfo.Local
            End Try
        End Function

    End Class

End Namespace
