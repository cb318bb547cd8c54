' Routes account-management requests from a host to the windows that handle them. The host first
' hands over its references through the setters, then calls methodInterface with a loose argument
' array or internalMethodInterface with a typed accountInterfaceObject. The typed method builds
' fresh agent, group, site and account helpers on every call. All of them share one
' ReferenceObjects made from the owning window, and the agent and site helpers also share the
' selection state ASI. It picks a helper by the request name, while refresh requests go straight
' to the first registered Site Navigator window.
Option Explicit On
Imports AccountManager.belmemex.accountmanager.GroupInterface
Imports AccountManager.belmemex.accountmanager.SiteInterface
Imports AccountManager.belmemex.accountmanager.AccountInterface
Imports belmemex.util

Namespace belmemex.accountmanager
    Public Class AccountManager : Inherits clsAccountManagerUtil

        Public WriteOnly Property setLocation() As String
            Set(ByVal Value As String)
                assemblyLocation = Value
            End Set
        End Property
        Public Sub setpdoRef(ByRef pdo_obj As Object)
            ' The agent refresh below and AgentInterface.createDefaultAdminAgent read this back as
            ' clsAccountManagerUtil.pdo, so it must be set before either request runs.
            pdo = pdo_obj
        End Sub
        Public Sub setUiRef(ByRef UI_obj As Windows.Forms.Form)
            ' GetReferenceObject builds ReferenceObjects from this window on every dispatch, so it
            ' has to be set before internalMethodInterface is first called.
            ui = UI_obj
        End Sub
        Public WriteOnly Property setReportRef As Object
            Set(ByVal value As Object)
                report = value
            End Set
        End Property
        Private Function GetReferenceObject() As ReferenceObjects
            Dim ref As New ReferenceObjects
            ' A new ReferenceObjects is made from the current ui on each request, so a later
            ' setUiRef takes effect from the next request on.
            ref = ReferenceObjects.CreateReferenceObject(ui)
            Return ref
        End Function
        '-----------------------------------------------------------------------------------------------------------------------------
        '    Function Title:       methodInterface()    MAIN INTERFACE METHOD
        '    Function Purpose:     Baseline method interface for calling functions in this DLL
        '    Arguments:            (string) interface_name - Function name contained within this DLL (specify appropriate one or 
        '                                                    create whatever you need).
        '                          (Ref object[]) incoming_account_interface_object - Incoming object for interface methods to 
        '                                                                             parse 
        '    Returns:              None
        '-----------------------------------------------------------------------------------------------------------------------------
        Public Sub methodInterface(ByVal interface_name As String, ByRef incoming_account_interface_object As Object())
            Dim account_parameters As New accountInterfaceObject
            ' Only "refresh" gets a parameter object, and here it is matched exactly and
            ' case-sensitively. Every other name passes Nothing on, so only handlers that ignore
            ' the object, such as showaccountmanager or createagentwizard, are served through this
            ' entry.
            Select Case interface_name
                Case "refresh"
                    ' Element 0 must exist and convert to String. agentID, agentGroupID and
                    ' siteCode are left unset, so a refresh sent from here carries only its kind.
                    account_parameters.refreshInterfaceName = CType(incoming_account_interface_object(0), String)
                Case Else
                    account_parameters = Nothing
            End Select
            Call internalMethodInterface(interface_name, account_parameters)
        End Sub
        ''' <summary>
        ''' Alternative internal method interface that passes a .NET object.  This provides strong typing. 
        ''' </summary>
        ''' <param name="interface_name">The method name to execute</param>
        ''' <param name="incoming_account_interface_object">Custom object for internal specific method interface functionality</param>
        ''' <remarks></remarks>
        Public Sub internalMethodInterface(ByVal interface_name As String, ByRef incoming_account_interface_object As accountInterfaceObject)
            ' All four helpers are built before the name is examined, even though at most one of
            ' them is used.
            Dim acct_interface As New AccountInterface
            Dim refs As ReferenceObjects = GetReferenceObject()
            Dim agent_interface As New AgentInterface(refs, ASI)
            Dim group_interface As New GroupInterface(refs)
            Dim site_interface As New SiteInterface(refs, ASI)
            ' With the trim and the lower-casing below, " EditSite " selects the editsite branch.
            ' A name that matches no Case falls through silently.
            interface_name = interface_name.Trim()

            Select Case interface_name.ToLower()
                Case "initialize" 'Not used currently.
                Case "showaccountmanager"
                    acct_interface.showAccountManager()
                Case "createdefaultadminagent"
                    agent_interface.createDefaultAdminAgent()
                Case "createagentwizard"
                    ' Only Nothing counts as "no site selected"; an empty sSiteCode passes this
                    ' check.
                    If ASI.sSiteCode Is Nothing Then
                        MessageBox.Show(MultiLang.Translate("Please select a site from the Site Navigator."), MultiLang.Translate("Site Selection Error"), MessageBoxButtons.OK)
                        Exit Sub
                    End If
                    agent_interface.createAgentWizard()
                Case "createnewenterprise"
                    acct_interface.createNewEnterprise()
                Case "createsitewizard"
                    group_interface.createSiteWizard(incoming_account_interface_object)
                Case "editsite"
                    site_interface.editsite(incoming_account_interface_object)
                Case "formwindowsaccountmanager"
                    ' This is the same site requirement as createagentwizard, checked before the
                    ' Windows import form opens.
                    If ASI.sSiteCode Is Nothing Then
                        MessageBox.Show(MultiLang.Translate("Please select a site from the Site Navigator."), MultiLang.Translate("Site Selection Error"), MessageBoxButtons.OK)
                        Exit Sub
                    End If
                    agent_interface.importWindowsAgentForm(incoming_account_interface_object)
                Case "editpdmaagent"
                    agent_interface.editpdmaAgent(incoming_account_interface_object)
                Case "editpdmaagent_sites"
                    agent_interface.editpdmaagent_sites(incoming_account_interface_object)
                Case "editpdmaagent_groups"
                    agent_interface.editpdmaagent_groups(incoming_account_interface_object)
                Case "editpdmaagent_password"
                    agent_interface.editpdmaagent_password(incoming_account_interface_object)
                Case "editpdmaagent_status"
                    agent_interface.editpdmaagent_status(incoming_account_interface_object)
                Case "copypdmaagent_createnew"
                    agent_interface.copypdmaagent_createnew(incoming_account_interface_object)
                Case "creategroupwizard"
                    Dim enterprise_group As Boolean = False
                    If ASI.sSiteCode Is Nothing Then
                        ' With a site selected, an ordinary group is made. With none, And
                        ' evaluates both sides: hasGlobalAdmin True with a logged-in role code of
                        ' "2" is refused, while role "0" or hasGlobalAdmin False gives an
                        ' enterprise group. So where no global administrator exists, any agent
                        ' reaches the enterprise wizard.
                        If ASI.hasGlobalAdmin And ASI.loggedInAgent.agent_role_type_code <> 0 Then
                            MessageBox.Show(MultiLang.Translate("A Global Administrator is required to create Enterprise Groups."), MultiLang.Translate("Status"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        Else
                            enterprise_group = True
                        End If
                    End If
                    Call group_interface.createGroupWizard(enterprise_group)
                Case "editgroup_details"
                    Call group_interface.editGroup_details(incoming_account_interface_object)
                Case "editenterprisegroup_details"
                    Call group_interface.editEnterpriseGroup_details(incoming_account_interface_object)
                Case "createenterprisegroupwizard"
                    ' This entry always asks for an enterprise group and applies neither the site
                    ' check nor the administrator check that creategroupwizard uses.
                    Call group_interface.createGroupWizard(True)
                Case "editgroup_sites"
                    Call group_interface.editGroup_sites(incoming_account_interface_object)
                Case "copygroup_createnew"
                    Call group_interface.copyGroup_createnew(incoming_account_interface_object)
                Case "editgroup_rights"
                    Call group_interface.editGroup_rights(incoming_account_interface_object)
                Case "editgroup_list"
                    Call group_interface.editGroup_list(incoming_account_interface_object)
                Case "showsystemactivity"
                    Call acct_interface.showSystemActivity(incoming_account_interface_object)
                Case "showwatchlistmanagment"
                    Call group_interface.showwatchlistmanagment(incoming_account_interface_object)
                Case "refresh_data"
                    ' Only the first registered navigator is refreshed; with none registered, the
                    ' user is told to open the Site Navigator instead.
                    If Not (clsFormRef.frmListManager Is Nothing) Then
                        If clsFormRef.frmListManager.Count > 0 Then
                            clsFormRef.frmListManager.Item(0).formRefresh()
                        Else
                            MessageBox.Show(MultiLang.Translate("Please open the Site Navigator."), MultiLang.Translate("Site Refresh Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    End If
                Case "refresh"
                    ' Both the incoming object and its refreshInterfaceName must be non-Nothing
                    ' here, and an unrecognised refresh kind does nothing.
                    Select Case incoming_account_interface_object.refreshInterfaceName.ToLower()
                        Case "agent"
                            If clsFormRef.frmListManager.Count > 0 Then
                                ' The shared agent dataset is reloaded before the navigator
                                ' redraws, so the redraw shows current data.
                                clsListManagerInformation.BelmeMexAgentList_DataSet = clsAccountManagerUtil.pdo.getBELMEMEXAgentList
                                clsFormRef.frmListManager.Item(0).AgentRefresh(incoming_account_interface_object.agentID)
                            End If
                        Case "group"
                            ' Unlike the agent branch, no shared dataset is reloaded before the
                            ' group redraw.
                            If clsFormRef.frmListManager.Count > 0 Then
                                clsFormRef.frmListManager.Item(0).GroupRefresh(incoming_account_interface_object.agentGroupID)
                            End If
                        Case "site"
                            If clsFormRef.frmListManager.Count > 0 Then
                                ' In Visual Basic a Nothing string equals "", so both Nothing and
                                ' an empty siteCode reach the parameterless SiteRefresh, while a
                                ' code such as "S01" refreshes only that site.
                                If incoming_account_interface_object.siteCode <> "" Then
                                    clsFormRef.frmListManager.Item(0).SiteRefresh(incoming_account_interface_object.siteCode)
                                Else
                                    clsFormRef.frmListManager.Item(0).SiteRefresh()
                                End If
                            End If
                    End Select
                Case "pdmaserversettingsmanager"
                    ' Unlike the other branches, this one hands the per-request ReferenceObjects
                    ' straight to the helper.
                    acct_interface.initserversettingsmanager(refs)
            End Select
        End Sub
    End Class
End Namespace
