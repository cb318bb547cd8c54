Namespace belmemex.util

    ''' <summary>
    ''' Agent rights by the right_id their user_right_def rows carry (AgentRights.checkRights).
    ''' Only the rights the code checks by name are listed. The numbers are not given anywhere in
    ''' the code or its data: they are this library's, and a rights table must use the same ones.
    ''' </summary>
    Public Enum agentRightsEnum
        User_write = 1
        EditAsset = 2
        rightsteststarting = 3
        UserCanComposeAssetMsg = 4
        composeMsgs = 5
        MessageCreate = 6
        MessageDelete = 7
        AssetScheduleManage = 8
        AssetScheduleUpdate = 9
        agentAssetUpdate = 10
        CreateStandardData = 20
        PerformTests = 21
        CreateAsset = 40
        performTest = 41
        AA_WARNING_SETTINGS = 42
        CanSave = 43
        EAC_TS_CHANNEL = 44
        EAC_TS_CHANNEL_RUN_TESTS = 45
        LimitedAdmin = 46
        MODEL_ASSIGN = 47
        MODEL_DIRECT_ASSIGN = 48
        MotorESI = 49
        acnode_group_insert = 50
        asset_duplicate = 51
        asset_maint = 52
        baseline = 53
        cLO = 54
        changeOptions = 55
        createWatchlist = 56
        delete = 57
        manageAsset = 58
        newAsset = 59
        procstruct_layout = 60
        setcc = 61
        testSetup = 62
        testSetupEdit = 63
        writeasset = 64
        EditInvestigation = 65
        AgentComponent = 66
    End Enum

End Namespace
