Namespace Tester

    ''' <summary>
    ''' The application modes as the tester start-up (TesterInitializerFactory) names them, with the
    ''' values of belmemex.util.AppMode they stand for.
    ''' </summary>
    Public Enum AppMode
        STAND_ALONE = Global.belmemex.util.AppMode.StandAlone
        FIELD = Global.belmemex.util.AppMode.FieldTesterNetwork
        PRACTICE = Global.belmemex.util.AppMode.FieldTesterLocal
        INTERNAL = Global.belmemex.util.AppMode.NetworkDesktop
        RFS_TESTER_MODE = Global.belmemex.util.AppMode.StationaryTester
    End Enum

End Namespace
