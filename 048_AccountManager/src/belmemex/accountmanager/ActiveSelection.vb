' Holds the selection and shared state that the account-management helpers consult. One
' ActiveSelection carries the selected agent, the logged-in agent, the chosen site and group, and
' per-selection datasets, and AccountManager passes it to the agent and site helpers.
' clsListManagerInformation and clsFormRef keep Shared datasets and lists of open windows, so
' every instance and helper sees the same copies.
Imports AccountManager.belmemex.accountmanager
Imports System.Windows.Forms
Imports belmemex.util
Imports System.DirectoryServices.AccountManagement
Imports System.DirectoryServices
Imports System.Net.NetworkInformation
Namespace belmemex.accountmanager
    Public Class ActiveSelection
        ''' <summary>
        ''' Both classes have only Shared members, so these instances carry no state of their own
        ''' and reach the same process-wide lists.
        ''' </summary>
        Public formRef As New clsFormRef
        Public ListManagerInfo As New clsListManagerInformation

        ''' <summary>
        ''' The current account selected in Agent Manager
        ''' </summary>
        ''' <remarks></remarks>
        Public agent As New Agent
        ''' <summary>
        ''' The logged in user account running Agent Manager
        ''' </summary>
        ''' <remarks></remarks>
        Public loggedInAgent As New Agent
        ''' <summary>
        ''' While no site is selected, a False value lets any logged-in agent start the enterprise
        ''' group wizard.
        ''' </summary>
        Public hasGlobalAdmin As Boolean = False
        Public sEditSites() As String
        ''' <summary>
        ''' Nothing means no site is selected, and the wizard entry points test for Nothing rather
        ''' than for an empty string.
        ''' </summary>
        Public sSiteCode As String
        Public sGroupID As String
        Public dsSiteList As DataSet
        Public dsAgentGroupOnSiteList As DataSet
        Public dsAgentOnGroupList As DataSet
    End Class
    Public Class clsListManagerInformation
        ''' <summary>
        ''' The agent refresh replaces this dataset from pdo before the navigator redraws.
        ''' </summary>
        Public Shared BelmeMexAgentList_DataSet As DataSet
        Public Shared BelmeMexAgentList_DataSetUpdated As String
        Public Shared AgentGroupList_DataSet As DataSet
        Public Shared AgentGroupList_DataSetUpdated As String
        Public Shared SiteList_DataSet As DataSet
        Public Shared SiteList_DatasetUpdated As String
    End Class
    Public Class clsFormRef
        ''' <summary>
        ''' Only element 0 is ever refreshed, and it is used as the Site Navigator.
        ''' </summary>
        Public Shared frmListManager As New ArrayList
        ''' <summary>
        ''' editpdmaAgent walks this list as formEditBelmeMexAgent, so any entry of another type
        ''' would make that loop throw an InvalidCastException.
        ''' </summary>
        Public Shared frmEditAgent As New ArrayList
        Public Shared frmEditEnterpriseGroup As New ArrayList
        Public Shared frmEditGroup As New ArrayList
        Public Shared frmEditSite As New ArrayList
    End Class

    Public Class Agent
        Public agent_org_site As String
        Public agent_uuid As String
        Public agent_name As String
        ''' <summary>
        ''' The value is held as text but is compared with the number 0 in the group wizard check,
        ''' where "0" passes as a global administrator.
        ''' </summary>
        Public agent_role_type_code As String
        Public agent_role_db_id As String
    End Class
End Namespace
