' Maps a test voltage to the resistance floor at or below which the reading counts as too low.
Option Explicit On
Public Module LowLimitResistanceValues


    Public Function LowLimitForVoltage(ByVal voltage As Integer) As Single

        ' Bands include their upper bound: 1000 gives 0.7 and 1001 gives 2.75. Zero and negative
        ' voltages give 0.2. Above 5000 nothing is assigned, so the function returns 0.
        If voltage <= 5000 And voltage > 2500 Then
            LowLimitForVoltage = 5.5
        ElseIf voltage <= 2500 And voltage > 1000 Then
            LowLimitForVoltage = 2.75
        ElseIf voltage <= 1000 And voltage > 500 Then
            LowLimitForVoltage = 0.7
        ElseIf voltage <= 500 And voltage > 250 Then
            LowLimitForVoltage = 0.35
        ElseIf voltage <= 250 Then
            LowLimitForVoltage = 0.2
        Else
            'Internal voltage out of bounds
        End If

    End Function

End Module
