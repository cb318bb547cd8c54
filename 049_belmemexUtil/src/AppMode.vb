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

        ' The client of a network database keeps its own local copy (the field tester's local mode).
        Client = 3
        StationTester = 6

        ' Data and screen modes the asset manager compares against: numbers of their own.
        UPDATE = 40
        Pending = 41
        Plnedit = 42
        Edit = 43
        readwrite = 44
        PENDING_EDIT = 45
        DAQ_DataExplorer = 46
        Asset_Select = 47
        Admin = 48
        [readOnly] = 49
        projectEditing = 50
        isSearching = 51
        USER_MODE = 52
        SUPER_USER_MODE = 53
        SERVICE_AGENT_MODE = 54
        Review = 55
        LifeCycle = 56
        Forwarding_StationTester = 57
        Forwarding = 58
        testing = 59
        offline = 60
        maintain = 61
        equipment = 62
        ep_Def_Table = 63
        demo = 64
        curveSelection = 65
        adminPlus = 66
        WebMode = 67
        View = 68
        TREND = 69
        SERVICE_MANAGER_MODE = 70
        ReportMode = 71
        MonitorMode = 72
        LOAD = 73
        History = 74
        EditMode = 75
        ERM = 76
        Advanced = 77
        ASSET_MANAGER = 78
        APPMODE_USERASSETVIEW = 79
        ADMIN_MODE = 80
    End Enum

End Namespace
