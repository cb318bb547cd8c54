Namespace belmemex.util

    ''' <summary>
    ''' Access levels as right_ids for AgentRights.checkRights. Read-write is the agent's write
    ''' right (agentRightsEnum.User_write).
    ''' </summary>
    Public Enum AccessRights
        readWrite = agentRightsEnum.User_write
    End Enum

End Namespace
