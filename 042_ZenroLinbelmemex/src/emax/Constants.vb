Namespace emax
''' <summary>
''' Values the Emax calculations compare with: the dB plot mode of a spectrum (the value of
''' ActiveTestData's dBPlot) and the wave type an in-rush RMS calculation runs on.
''' </summary>
Public NotInheritable Class Constants
    Public Const DB_UNIT As Short = 2

    ''' <summary>
    ''' The power type of an in-rush RMS calculation; 1, three-phase currents, is the default the
    ''' in-rush calculations take.
    ''' </summary>
    Public Enum PowerWave As Short
        THREE_PHASE_AMPS = 1
    End Enum
End Class
End Namespace
