''' <summary>
''' Draws an alarm-area box on a chart by passing the extents to DrawAlarmAreaBox on chartingRef,
''' which is called late-bound. A negative near extent is clamped to zero first, and a negative far
''' extent is adjusted or causes the method to exit. Exceptions from the drawing call are reported
''' through Debug.DisplayError and not rethrown.
''' </summary>
Public Class AlarmBox
    Public Shared Sub Draw(ByRef chartingRef As Object, ByRef chart As C1.Win.C1Chart.C1Chart, ByVal zoneName As String, ByVal color As Color, ByVal upperExtent As Double, ByVal lowerExtent As Double, ByVal farExtent As Double, ByVal nearExtent As Double, Optional ByRef axisToUse As C1.Win.C1Chart.Axis = Nothing)
        'method to draw a box around an area of the chart that 
        'we need to point out to the user.

        If nearExtent < 0 Then
            nearExtent = 0
        End If

        If farExtent < 0 Then
            ' Division binds before addition, so with near 4 and far -2 this gives 4 + (-1) = 3,
            ' and the far extent becomes 3. With near 0, the result is -1, so the method exits and
            ' nothing is drawn.
            Dim tempVal = nearExtent + farExtent / 2
            Dim diffVal = Math.Abs(Math.Abs(nearExtent) - Math.Abs(farExtent)) / 2
            Dim newfarVal = tempVal + diffVal
            If tempVal < 0 Then
                Exit Sub
            Else
                farExtent = tempVal
            End If
        End If
        Try

            chartingRef.DrawAlarmAreaBox(chart, zoneName, color, upperExtent, lowerExtent, farExtent, nearExtent, axisToUse)
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try
    End Sub

End Class
