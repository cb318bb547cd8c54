' Holds the signed-in agent's identity as text fields that start empty rather than Nothing.
Namespace belmemex.util.selection

    ''' <summary>The signed-in agent (user).</summary>
    Public Class Agent
        Public agent_uuid As String = ""
        ''' <summary>
        ''' AgentRights.initialize passes this site, with agent_uuid, to the data layer to load the
        ''' agent's group rows.
        ''' </summary>
        Public agent_org_site As String = ""
        Public agent_name As String = ""
        Public logon As String = ""
        Public user_tag_ident As String = ""
        Public eac_uuid As String = ""
        Public agent_creation_orig As String = ""
        Public agent_role_type_code As String = ""
        Public agent_role_db_id As String = ""
    End Class

End Namespace
