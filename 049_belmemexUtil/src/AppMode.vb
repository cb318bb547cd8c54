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

        ' The EMAX windows' modes (019): viewing a loaded or historic test, data history, manual
        ' cursor entry, bump test, an offline report run; and the field tester working locally.
        FTLocal = FieldTesterLocal
        LoadVIEW = 40
        Load = LoadVIEW
        ViewHistoric = 41
        view_mode = ViewHistoric
        DataHistory = 42
        Cursor_Defect_ManualEntry = 43
        Bump = 44
        TestRoutine_Connected_via_SQL_ReportDef_Offline_Report_via_XML = 45

        ' log-on modes stored in agent_info.logon_mode
        belmemex = 30
        ccom = 31
        pdmp = 32

        ' data modes: a test saved as the asset's baseline, a view opened from a report
        Baseline = 50
        REPORT = 51
        ' modes the Message Center and asset manager test (no licence gives them)
        offline = 40
        AssetManagement = 41
        Administrator = 42
        lifeCycle = 43
        msg_inbox = 44
        SentTrash = 45
        plain_no_asset_no_segment_no_site = 46
        ' The client of a network database keeps its own local copy (the field tester's local mode).
        Client = 3
        StationTester = 6

        ' Data and screen modes the asset manager compares against: numbers of their own.
        UPDATE = 60
        Pending = 61
        Plnedit = 62
        Edit = 63
        readwrite = 64
        PENDING_EDIT = 65
        DAQ_DataExplorer = 66
        Asset_Select = 67
        Admin = 68
        [readOnly] = 69
        projectEditing = 70
        isSearching = 71
        USER_MODE = 72
        SUPER_USER_MODE = 73
        SERVICE_AGENT_MODE = 74
        Review = 75
        Forwarding_StationTester = 77
        Forwarding = 78
        testing = 79
        maintain = 81
        equipment = 82
        ep_Def_Table = 83
        demo = 84
        curveSelection = 85
        adminPlus = 86
        WebMode = 87
        View = 88
        TREND = 89
        SERVICE_MANAGER_MODE = 90
        ReportMode = 91
        MonitorMode = 92
        History = 94
        EditMode = 95
        ERM = 96
        Advanced = 97
        ASSET_MANAGER = 98
        APPMODE_USERASSETVIEW = 99
        ADMIN_MODE = 100

        ' The configuration tool's names (011) for the licence modes: its local database (1 stand alone, 2 field
        ' tester), the network ones without a local database (4, 6), the page modes of its server connection page,
        ' and the licence kinds of its features key.
        Desktop = 1
        Manager = 1
        Localdb = 1
        DÉJÀ_VU = 1
        MobileFieldTester = 2
        Tablet = 2
        FTdb = 2
        Standard_Database_Mode = 2
        DIAGNOSTIC = 2
        Tablet_Viewer = 3
        DesktopNetwork = 4
        Clouddb = 4
        Read_Only_Mode = 4
        SANDBOX = 4
        MobileDesktopNetwork = 6
        Classic_Client_Mode = 6
        OEM = 6
        Live_Mode = 0
        Invalid = -1
        ' Its own modes: the local database pages (also DualMode), the database update's db_info check, the
        ' KIMSS licence, the connection page's development modes.
        doubleLocalDBEE = 103
        DualMode = 103
        DBInfoOpen = 104
        KIMSS = 105
        Bypassed_Dev_Mode = 106
        External_Dev_Mode = 107
        ' DataSync's (023) data modes: working without the network database, rows written by an import or a duplicated
        ' asset, pending edits, results keyed by GUID, the standard mode. No licence gives them.
        Disconnected = 108
        Import = 109
        Duplicate = 110
        pendingEdit = 111
        GUIDResults = 112
        Standard = 113
        ' The installer's (008) key modes: the EAC controller's, the profilers' (an evaluation key gives kProfiler),
        ' the evaluation and trial licences; and the hand-held field testers, whose components have no model.
        leadOffGauge = 114
        iProfiler = 115
        kProfiler = 116
        EvaluationMode = 117
        TrialMode = 118
        HD = HandHeldNetwork
        SHD = HandHeldLocal
    End Enum

End Namespace
