' Two fixed answer sets for IHardwareCapabilities. MSeriesHardwareCapabilities returns True from
' SupportsSixChannelInrush, IsMtapCapable, IsModularSeries and SupportsExtendedEngineeringLog, and
' PreMSeriesHardwareCapabilities returns False from each of them. Neither class reads any state,
' so the choice of class alone decides every answer.
Namespace emax.tester
    Public Class MSeriesHardwareCapabilities
        Implements IHardwareCapabilities

        Public Function SupportsSixChannelInrush() As Boolean Implements IHardwareCapabilities.SupportsSixChannelInrush
            Return True
        End Function

        Public Function IsMtapCapable() As Boolean Implements IHardwareCapabilities.IsMtapCapable
            Return True
        End Function

        ''' <summary>
        ''' Both classes return False here, so UsesDaqCard cannot tell the two apart, and only the
        ''' other four members differ.
        ''' </summary>
        Public Function UsesDaqCard() As Boolean Implements IHardwareCapabilities.UsesDaqCard
            Return False
        End Function

        Public Function IsModularSeries() As Boolean Implements IHardwareCapabilities.IsModularSeries
            Return True
        End Function

        Public Function SupportsExtendedEngineeringLog() As Boolean Implements IHardwareCapabilities.SupportsExtendedEngineeringLog
            Return True
        End Function
    End Class

    Public Class PreMSeriesHardwareCapabilities
        Implements IHardwareCapabilities

        Public Function SupportsSixChannelInrush() As Boolean Implements IHardwareCapabilities.SupportsSixChannelInrush
            Return False
        End Function

        Public Function IsModularSeries() As Boolean Implements IHardwareCapabilities.IsModularSeries
            Return False
        End Function

        Public Function IsMtapCapable() As Boolean Implements IHardwareCapabilities.IsMtapCapable
            Return False
        End Function

        Public Function SupportsExtendedEngineeringLog() As Boolean Implements IHardwareCapabilities.SupportsExtendedEngineeringLog
            Return False
        End Function

        Public Function UsesDaqCard() As Boolean Implements IHardwareCapabilities.UsesDaqCard
            ' Debug output is the only side effect in either class, and it appears on each call.
            Debug.WriteLine("Returning that DAQ card is not supported --- Emax.hardwareCapabilities")
            Return False
        End Function
    End Class
End Namespace
