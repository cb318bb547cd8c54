Namespace belmemex.util

    ''' <summary>
    ''' Agent rights by the right_id their user_right_def rows carry (AgentRights.checkRights).
    ''' Only the rights the code checks by name are listed. The numbers are not given anywhere in
    ''' the code or its data: they are this library's, and a rights table must use the same ones.
    ''' </summary>
    Public Enum agentRightsEnum
        User_write = 1
        EditAsset = 2
        CreateAsset = 20
        performTest = 21
        AA_WARNING_SETTINGS = 22
        CanSave = 23
        EAC_TS_CHANNEL = 24
        EAC_TS_CHANNEL_RUN_TESTS = 25
        LimitedAdmin = 26
        MODEL_ASSIGN = 27
        MODEL_DIRECT_ASSIGN = 28
        MotorESI = 29
        acnode_group_insert = 30
        asset_duplicate = 31
        asset_maint = 32
        baseline = 33
        cLO = 34
        changeOptions = 35
        createWatchlist = 36
        delete = 37
        manageAsset = 38
        newAsset = 39
        procstruct_layout = 40
        setcc = 41
        testSetup = 42
        testSetupEdit = 43
        writeasset = 44
    End Enum

End Namespace
