Namespace belmemex.simplified

    ''' <summary>
    ''' What the simplified (shop) mode keeps for the session: the station tester's voltage and
    ''' temperature and whether they are used. The main window holds it (SimplifiedModeData);
    ''' the shop settings dialog edits it in place.
    ''' </summary>
    Public Class SimplifiedData

        Public Property StationTesterVoltage As Integer
        Public Property StationTesterTemperature As Single
        Public Property UseStationSettings As Boolean

    End Class

End Namespace
