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
    End Enum

End Namespace
