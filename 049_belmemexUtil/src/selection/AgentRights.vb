Namespace belmemex.util.selection

    ''' <summary>
    ''' The rights of the signed-in agent, from the groups the agent belongs to. Each group row
    ''' (data layer getAgentOnGroupList) carries its rights as a dataset XML with table
    ''' user_right_def (right_id, isAllowed "1"/"true"). A right is granted when any group of the
    ''' agent (at the given site, when a site is given and the rows name one) allows it.
    ''' </summary>
    Public Class AgentRights

        ''' <summary>The rights checked by name (AgentRights.Rights.X), with the numbers of agentRightsEnum.</summary>
        Public Enum Rights
            MODELS_CREATE = 60
            MODELS_ASSIGNASSETS = 61
        End Enum

        Private _enterpriseId As String = ""
        Private _activeSelection As ActiveSelection
        Private _pdo As Object
        Private _groups As DataTable

        Public Sub setEnterpriseId(ByVal enterprise_id As String)
            _enterpriseId = If(enterprise_id, "")
        End Sub

        Public Sub setActiveSelectionRef(ByVal active_selection As ActiveSelection)
            _activeSelection = active_selection
        End Sub

        Public Sub setpdoRef(ByVal pdo As Object)
            _pdo = pdo
        End Sub

        ''' <summary>Loads the agent's group rows through the data layer.</summary>
        Public Function initialize() As Boolean
            _groups = Nothing
            If _pdo Is Nothing OrElse _activeSelection Is Nothing OrElse _activeSelection.agent Is Nothing Then Return False
            Try
                Dim ds As DataSet = _pdo.getAgentOnGroupList("", _activeSelection.agent.agent_org_site, _activeSelection.agent.agent_uuid)
                If General.isValidDataset(ds) Then _groups = ds.Tables(0)
            Catch ex As Exception
                Debug.DisplayError(ex, "AgentRights.initialize")
            End Try
            Return _groups IsNot Nothing
        End Function


        Public Function checkRights(ByVal right_id As Integer, Optional ByVal site_code As String = "") As Boolean
            If _groups Is Nothing OrElse Not _groups.Columns.Contains("rights") Then Return False
            For Each row As DataRow In _groups.Rows
                If row.RowState = DataRowState.Deleted OrElse row.IsNull("rights") Then Continue For
                If site_code <> "" AndAlso _groups.Columns.Contains("site_code") AndAlso Not row.IsNull("site_code") Then
                    If Not String.Equals(row("site_code").ToString, site_code, StringComparison.OrdinalIgnoreCase) Then Continue For
                End If
                If GroupAllows(row("rights").ToString, right_id) Then Return True
            Next
            Return False
        End Function

        Private Shared Function GroupAllows(ByVal rights_xml As String, ByVal right_id As Integer) As Boolean
            If rights_xml.Trim = "" Then Return False
            Try
                Dim rights As New DataSet
                rights.ReadXml(New StringReader(rights_xml))
                If Not rights.Tables.Contains("user_right_def") Then Return False
                For Each right_row As DataRow In rights.Tables("user_right_def").Rows
                    If right_row("right_id").ToString.Trim = right_id.ToString Then
                        Dim allowed = right_row("isAllowed").ToString.Trim.ToLower
                        If allowed = "1" OrElse allowed = "true" Then Return True
                    End If
                Next
            Catch ex As Exception
                Debug.DisplayError(ex, "AgentRights: unreadable rights")
            End Try
            Return False
        End Function

        ''' <summary>
        ''' An empty rights set in the form a group's rights are kept in (the XML checkRights reads): table user_right_def
        ''' with right_id and isAllowed. The group rights window fills it and stores its XML as the group's rights.
        ''' </summary>
        Public Function GetGroupRightsDataset() As DataSet
            Dim rights As New DataSet("rights")
            Dim table = rights.Tables.Add("user_right_def")
            table.Columns.Add("right_id")
            table.Columns.Add("isAllowed")
            Return rights
        End Function

    End Class

End Namespace
