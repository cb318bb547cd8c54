Namespace belmemex.util

    ''' <summary>An agent's role (ag_role_type_code): 0 is the global administrator.</summary>
    Public Enum UserRoleType
        GlobalAdmin = 0
    End Enum

End Namespace
