''' <summary>
''' The agents not in a group (getBelmeMexAgentNotInGroup) through the data layer as the main program loads it, over
''' the stand-in: its count_only count against the rows the list returns, with an agent in several groups and agents
''' in none.
''' </summary>
<Collection("pdl")>
Public Class AgentGroupTests
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    <Fact>
    Public Sub AgentNotInGroupCount_IsTheNumberOfListedRows()
        Dim agents As String() = {Guid.NewGuid().ToString(), Guid.NewGuid().ToString(), Guid.NewGuid().ToString()}
        For Each agent_uuid As String In agents
            _f.Exec("INSERT INTO agent (agent_uuid, name) VALUES ('" & agent_uuid & "', 'Agent')")
            _f.Exec("INSERT INTO belmemex_agent (agent_uuid, logon) VALUES ('" & agent_uuid & "', 'agent')")
        Next
        ' The first agent is in three groups; the other two are in none.
        For Each group_id As Integer In {1, 2, 3}
            _f.Exec("INSERT INTO agent_on_group (agent_group_id, agent_uuid, org_agent_site) VALUES (" & group_id & ", '" & agents(0) & "', 'S300')")
        Next

        Dim listed As DataSet = _f.Pdl.getBelmeMexAgentNotInGroup("")
        Dim row_count As String = ""
        _f.Pdl.getBelmeMexAgentNotInGroup("", True, row_count)
        Assert.Equal(listed.Tables(0).Rows.Count, CInt(row_count))
    End Sub
End Class
