' Tells whether the current agent counts as a global administrator, using a PDO object and active
' selection that callers must set first.
Imports belmemex.util.selection

Namespace belmemex.ui
Public Class toolbarInstallations

    Private _pdo As Object
    Private _activeSelection As ActiveSelection

    Public Sub pdo(ByRef PDO As Object)
        _pdo = PDO
    End Sub

    Public WriteOnly Property activeSelection() As ActiveSelection
        Set(ByVal value As ActiveSelection)
            _activeSelection = value
        End Set
    End Property

    ''' <summary>
    ''' If no agent holds a role with type code 0 and db id 0, everyone counts as admin; otherwise
    ''' only an agent with such a row does. Any failure, such as an unset PDO, gives False.
    ''' </summary>
    Public Function checkGlobalAdminStatus() As Boolean
        Dim isAdmin As Boolean = True

        Try
            Dim myAgentRoles As DataSet = _pdo.getFullAgentRoleList()
            Dim myView As DataRow() = myAgentRoles.Tables("q_belmemex_agent_role_list").Select("ag_role_type_code='0' and ag_role_db_id='0'")
            If (myView.Length > 0) Then
                myView = myAgentRoles.Tables("q_belmemex_agent_role_list").Select("ag_role_type_code='0' and ag_role_db_id='0' and agent_uuid='" & Replace(_activeSelection.agent.agent_uuid, "'", "''") & "'")
                If myView.Length = 0 Then
                    isAdmin = False
                End If
            End If
        Catch ex As Exception
            isAdmin = False
        End Try

        checkGlobalAdminStatus = isAdmin

    End Function
End Class
End Namespace
