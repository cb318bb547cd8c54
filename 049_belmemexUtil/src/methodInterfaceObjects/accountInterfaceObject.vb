Namespace belmemex.util

    ''' <summary>
    ''' What the account manager's commands are handed (component "AccountManager", internalMethodInterface): the list
    ''' to refresh, the agent, group and site the command is about, the account type of an import, and the selected
    ''' rows.
    ''' </summary>
    Public Class accountInterfaceObject
        Public refreshInterfaceName As String
        Public agentID As String
        Public agentGroupID As String
        Public siteCode As String
        Public siteID As String
        Public formManagerAccountType As String
        Public interfaceDataSet As DataSet
    End Class

End Namespace
