Namespace belmemex.util

    ''' <summary>
    ''' Agent rights by the right_id their user_right_def rows carry (AgentRights.checkRights).
    ''' Only the rights the code checks by name are listed. The numbers are not given anywhere in
    ''' the code or its data: they are this library's, and a rights table must use the same ones.
    ''' </summary>
    Public Enum agentRightsEnum
        User_write = 1
        EditAsset = 2
        UserCanComposeAssetMsg = 3
        composeMsgs = 4
        MessageCreate = 5
        MessageDelete = 6
        AssetScheduleManage = 7
        AssetScheduleUpdate = 8
        agentAssetUpdate = 9
    End Enum

End Namespace
