Namespace belmemex.util

    ''' <summary>
    ''' The application mode. The licence file (MCEGold.dss, table appmode, column mode), the
    ''' connection file (mcegold.dbc) and the login dialog store it as its number, so the numbers
    ''' are part of those files: 1 stand alone, 2 field tester network, 3 field tester local,
    ''' 4 network desktop, 6 stationary tester (a licence of 2 also allows 3, one of 6 also 4).
    ''' The parts name the same modes three ways (login strategies, the older hand-held names and
    ''' the tester/technician names the main window tests), so those names share a number.
    ''' Names used for other purposes (log-on modes, data modes) have numbers of their own.
    ''' </summary>
    Public Enum AppMode
        NONE = 0
        live = 0

        StandAlone = 1
        Local = 1
        Tester = 1
        STAND_ALONE_LOCAL = 1
        AppMode_Stand_Alone = 1

        FieldTesterNetwork = 2
        HandHeldNetwork = 2
        Technician = 2
        FIELD_TESTER_NETWORK = 2

        FieldTesterLocal = 3
        HandHeldLocal = 3
        Analyst = 3
        FIELD_TESTER_LOCAL = 3

        NetworkDesktop = 4
        FieldAnalyst = 4
        MasterTechnician = 4
        Network = 4

        ETC = 5

        StationaryTester = 6
        FieldTester = 6
        Workstation = 6

        Testmode_Workstation_Standalone = 7
        SITE_SERVER = 8

        AccountManager = 10
        AssetManagerMode = 11
        escan = 12
        pdacom = 13
        server_op_setup = 14
        session_install = 15
        MCEGoldLocal = 16
        MCEGoldWebServices = 17
        ReplicationMode = 18
        DataPlot = 19
        Emax = 20
        Developer = 21

        ' log-on modes stored in agent_info.logon_mode
        belmemex = 30
        ccom = 31
        pdmp = 32
    End Enum

End Namespace
