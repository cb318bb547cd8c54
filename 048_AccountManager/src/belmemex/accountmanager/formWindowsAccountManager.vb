' Imports Windows domain accounts as new agent records. formInitialize loads the existing agent
' list, fills the group combo box and looks up the display name of the import role type. The
' search button queries the current Active Directory domain, either for users or for the members
' of groups, and lists only logons not already among the loaded agents. The import button passes
' each checked entry to createBelmeMexAgent, which chains four pdo calls: create, edit, create
' agent, create role. It then optionally adds group and site membership, removes the imported
' entries and refreshes the account manager. The _isProcessRunning flag ties the search, cancel,
' close and import handlers together while an import runs.
Imports System.IO
Imports belmemex.util
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement

Namespace belmemex.accountmanager
''' <summary>
''' Form for the import workflow; its working state is kept in the private fields declared at the
''' end of the class.
''' </summary>
Public Class formWindowsAccountManager
    Inherits clsAccountManagerUtil
    
    ''' <summary>
    ''' Must be assigned before formInitialize, because setAccountTypeName filters role types by
    ''' this code and the agent and role rows built later store the same code; when it is never set
    ''' the default "2" is used.
    ''' </summary>
    Public WriteOnly Property setImportAccountType() As String
        Set(ByVal value As String)
            _importAccountType = value
        End Set
    End Property
    
    ''' <summary>
    ''' The agent list is loaded first so later searches can exclude existing logons; each of the
    ''' three steps catches its own errors, so the form still opens when a lookup fails.
    ''' </summary>
    Public Sub formInitialize()
        setBelmemexAgentListDataset()
        buildComboBoxList()
        setAccountTypeName()
    End Sub
    
    Private Sub setAccountTypeName()
        Try
            
            Dim agentRoleTypeDS As DataSet = pdo.getAgentRoleTypeList(_BELMEMEX_SITE_CODE)
            ' The code is quoted as a string literal in the DataTable filter, e.g.
            ' ag_role_type_code='2'.
            Dim filterString As String = "ag_role_type_code='" & _importAccountType & "'"
            Dim rowFilter() As DataRow = agentRoleTypeDS.Tables(0).Select(filterString)
            ' When no role type matches, rowFilter(0) throws, the empty catch swallows it, and
            ' _importAccountTypeName keeps its earlier value ("User" by default), which
            ' fillAgentRoleTemplate later writes as the role name.
            _importAccountTypeName = rowFilter(0).Item("role_name").ToString
            
            Me.Text = "Import Windows Accounts [" & _importAccountTypeName & "]"
            
            ' Lets the window handle pending messages so the new title is painted at once.
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub
    
    Private Sub buildComboBoxList()
        Try
            Dim group_ds As DataSet = pdo.getAgentGroupList("", "1")
            
            ' Cleared first so repeated calls do not duplicate entries.
            assignToGroupCB.Items.Clear()
            
            For Each rowA As DataRow In group_ds.Tables(0).Rows
                ' The combo shows NAME through groupCBItem.toString, while GROUP_ID is what
                ' importBtn_Click passes to assignAgentToGlobalGroupAndSites.
                Dim groupItem As New groupCBItem
                groupItem.NAME = rowA.Item("name").ToString
                groupItem.GROUP_ID = rowA.Item("agent_group_id").ToString
                assignToGroupCB.Items.Add(groupItem)
            Next
        Catch ex As Exception
        End Try
    End Sub
    
    Private Sub setBelmemexAgentListDataset()
        Try
            _belmemexAgentListDS = pdo.getBelmeMexAgentListMinimalInfo
        Catch ex As Exception
            ' With Nothing here, loadWindowsAgentList skips its duplicate check and lists every
            ' account found.
            _belmemexAgentListDS = Nothing
        End Try
    End Sub
    
    Private Sub searchDomainBtn_Click(sender As Object, e As EventArgs) Handles searchDomainBtn.Click
        ' Searching clears accountsCLB, which the import loop indexes by position, so it is
        ' refused while an import runs.
        If _isProcessRunning = True Then
            MessageBox.Show(MultiLang.Translate("Imports are currently running. Please try again later"), MultiLang.Translate("Process Running"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        
        ' 0 searches users and 1 searches groups; the values match the Select Case branches in
        ' loadWindowsAgentList.
        Dim selSearchType As Integer = 0
        
        If (groupSearchRB.Checked = True) Then selSearchType = 1
        
        loadWindowsAgentList(domainSearchTB.Text, selSearchType)
    End Sub
    
    ''' <summary>
    ''' Fills accountsCLB from the current domain. User mode lists matching users. Group mode lists
    ''' every user member of each matching group and appends the group name. Users whose logon
    ''' already exists in _belmemexAgentListDS are left out in both modes.
    ''' </summary>
    Private Sub loadWindowsAgentList(ByVal search_text As String, ByVal search_type As Integer)
        accountsCLB.Items.Clear()
        
        Try
            ' GetCurrentDomain throws when the session is not a domain session; the catch at the
            ' end recognises that case by its message text.
            Dim currentDomain As System.DirectoryServices.ActiveDirectory.Domain = System.DirectoryServices.ActiveDirectory.Domain.GetCurrentDomain()
            Dim ctx As PrincipalContext = New PrincipalContext(ContextType.Domain, currentDomain.Name)
            Dim searcher As Object = Nothing
            
            Select Case search_type
                Case 0 'user
                    Dim userPrinciple As New UserPrincipal(ctx)
                    ' The trailing * makes a prefix match, so "smi" finds names starting with
                    ' "smi"; leaving the text empty sets no filter and finds any user, up to the
                    ' size limit.
                    If search_text <> "" Then userPrinciple.Name = search_text & "*" 'search only if something was entered in the component text
                    
                    searcher = New PrincipalSearcher(userPrinciple) 'there are other ways to set the searcher
                Case 1 'group
                    Dim grpPrinciple As New GroupPrincipal(ctx)
                    
                    If search_text <> "" Then grpPrinciple.Name = search_text & "*" 'search only if something was entered in the component text
                    
                    searcher = New PrincipalSearcher(grpPrinciple) 'there are other ways to set the searcher
            End Select
            
            Dim underlyingSearcher As DirectorySearcher = searcher.GetUnderlyingSearcher
            ' The limit applies to the principals the search returns. In group mode that means
            ' groups, not members, so one matching group can still add many entries.
            underlyingSearcher.SizeLimit = _maxResults
            
            ' searcher is declared As Object, so FindAll and GetUnderlyingSearcher are bound late,
            ' at run time.
            For Each uapObj As Object In searcher.FindAll
                Dim validAgent As Boolean = True
                
                Select Case search_type
                    Case 0 'user
                        Dim directoryEntry As DirectoryEntry = uapObj.GetUnderlyingObject
                        
                        'check to see if the user has already been created.
                        If _belmemexAgentListDS Is Nothing = False Then
                            ' Apostrophes are doubled so a logon such as O'Brien becomes
                            ' logon='O''Brien' and does not break the filter expression.
                            Dim rows() As DataRow = _belmemexAgentListDS.Tables(0).Select("logon='" & Replace(CStr(directoryEntry.Properties("samAccountName").Value), "'", "''") & "'")
                            
                            If rows.Length > 0 Then
                                validAgent = False
                            End If
                        End If
                        
                        If validAgent = True Then
                            Dim listViewItem As New listViewItemObj
                            listViewItem.USER_NAME = directoryEntry.Properties("samAccountName").Value
                            listViewItem.FIRST_NAME = ""
                            
                            ' givenName and sn are copied only when present and stay empty
                            ' otherwise; FillBELMEMEXAgentTemplate later replaces an empty name
                            ' with the logon.
                            If directoryEntry.Properties("givenName").Value Is Nothing = False Then
                                listViewItem.FIRST_NAME = directoryEntry.Properties("givenName").Value
                            End If
                            
                            listViewItem.LAST_NAME = ""
                            
                            If directoryEntry.Properties("sn").Value Is Nothing = False Then
                                listViewItem.LAST_NAME = directoryEntry.Properties("sn").Value
                            End If
                            
                            ' This directory GUID is the input that buildAgentDataValue hashes
                            ' into the agent's data_value.
                            listViewItem.GUID = directoryEntry.Guid.ToString
                            
                            accountsCLB.Items.Add(listViewItem)
                        End If
                    Case 1 'group
                        searcher = New PrincipalSearcher(New GroupPrincipal(ctx))
                        Dim groupObj As GroupPrincipal = uapObj
                        
                        ' GetMembers(True) also returns members of nested groups; only principals
                        ' whose structural class is "user" are listed. A user found through two
                        ' groups is listed once per group.
                        For Each groupMember As Principal In groupObj.GetMembers(True)
                            If groupMember.StructuralObjectClass = "user" Then
                                ' Reset for each member so that one member's rejection does not
                                ' carry over to the next.
                                validAgent = True
                                
                                'check to see if the user has already been created.
                                If _belmemexAgentListDS Is Nothing = False Then
                                    Dim rows() As DataRow = _belmemexAgentListDS.Tables(0).Select("logon='" & Replace(groupMember.SamAccountName, "'", "''") & "'")
                                    
                                    If rows.Length > 0 Then
                                        validAgent = False
                                    End If
                                End If
                                
                                If validAgent = True Then
                                    Dim listViewItem As New listViewItemObj
                                    
                                    ' The display name is split at spaces, so "Ana Maria Lopez"
                                    ' gives first name "Ana" and last name "Maria" and drops
                                    ' "Lopez"; a one-word name leaves the last name empty.
                                    Dim nameObjs() As String = groupMember.Name.Split(" "c)
                                    Dim lname As String = ""
                                    Dim fname As String = ""
                                    
                                    If nameObjs.Length > 0 Then fname = nameObjs(0)
                                    If nameObjs.Length > 1 Then lname = nameObjs(1)
                                    
                                    listViewItem.USER_NAME = groupMember.SamAccountName
                                    listViewItem.FIRST_NAME = fname
                                    listViewItem.LAST_NAME = lname
                                    listViewItem.GUID = groupMember.Guid.ToString
                                    listViewItem.GROUP_NAME = groupObj.Name
                                    
                                    accountsCLB.Items.Add(listViewItem)
                                End If
                            End If
                        Next
                End Select
            Next
            
        Catch e As Exception
            ' Only this domain error produces a message; any other exception ends the search
            ' quietly and keeps the entries already added.
            If e.Message.ToLower.Contains("current security context is not associated with an active directory domain or forest") = True Then
                MessageBox.Show(MultiLang.TranslateFormat("This device is logged into the local account instead of a domain account.{0}Importing Accounts requires access to the domain.", Environment.NewLine), MultiLang.Translate("Domain Missing"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Try
        
        ' Sorting orders the entries by their toString text; importBtn_Click reads items through
        ' CheckedIndices of this same sorted list.
        accountsCLB.Sorted = True
    End Sub
    
    ''' <summary>
    ''' Creates the belmemex agent
    ''' </summary>
    ''' <param name="logon_name">the name of the user to create the agent with</param>
    ''' <param name="first_name">The first name of the agent being created</param>
    ''' <param name="last_name">The last name of the agent being created</param>
    ''' <param name="user_guid">the guid from active directory of the user</param>
    ''' <param name="return_new_agent_uuid">Returns the new agent uuid if the process is successful</param>
    ''' <returns>Boolean</returns>
    Private Function createBelmeMexAgent(ByVal logon_name As String, ByVal first_name As String, ByVal last_name As String, ByVal user_guid As String, ByRef return_new_agent_uuid As String) As Boolean
        ' Returns True only when all four pdo steps succeed; return_new_agent_uuid receives the
        ' uuid as soon as the first step succeeds.
        Dim agentSuccessful As Boolean = False
        
        Try
            ' Starts as the empty GUID text, so the caller gets a defined value on every failure
            ' path.
            return_new_agent_uuid = System.Guid.Empty.ToString()
            Dim new_belmemexAgentDS As DataSet = New DataSet
            Dim new_agentDS As DataSet = New DataSet
            
            new_belmemexAgentDS = FillBELMEMEXAgentTemplate(logon_name, first_name, last_name)
            
            ' new_agentDS is passed in empty; the uuid is then read from the first column of its
            ' first row.
            If pdo.createBelmeMexAgent(new_belmemexAgentDS, new_agentDS, , ui.activeSelection.site.site_code) = True Then
                ' Accepting changes here marks the new row Unchanged, so the values set next leave
                ' it Modified rather than Added when it goes to editBelmeMexAgent.
                new_belmemexAgentDS.AcceptChanges()
                
                'belmemex agent creation was successful.. fill the agentDS and set the data_value with the windows user info
                Dim agent_uuid As String = new_agentDS.Tables(0).Rows(0).Item(0).ToString
                return_new_agent_uuid = agent_uuid
                
                'data_value field will hold user information for the user
                new_belmemexAgentDS.Tables(0).Rows(0).Item("agent_uuid") = agent_uuid
                ' The hash settings come from the new agent_uuid (see buildAgentDataValue), so
                ' data_value can only be built after pdo.createBelmeMexAgent returns the uuid. That
                ' is why the agent is created first and edited afterwards.
                new_belmemexAgentDS.Tables(0).Rows(0).Item("data_value") = buildAgentDataValue(agent_uuid, user_guid)
                
                ' Only a failure of this edit step shows a message. Failures of createAgent or
                ' createAgentRole just leave the result False, and this method does nothing to
                ' undo the steps that already succeeded.
                If pdo.editBelmeMexAgent(new_belmemexAgentDS, True, ui.activeSelection.site.site_code) = True Then
                    'build agent dataset
                    new_belmemexAgentDS = FillAgentTemplate(agent_uuid, logon_name)
                    If pdo.createAgent(new_belmemexAgentDS, , , ui.activeSelection.site.site_code) = True Then
                        'build agent role dataset
                        new_belmemexAgentDS = fillAgentRoleTemplate(agent_uuid)
                        If pdo.createAgentRole(new_belmemexAgentDS, ui.activeSelection.site.site_code) = True Then
                            agentSuccessful = True
                        End If
                    End If
                Else
                    MessageBox.Show(MultiLang.Translate("Account information could not be updated"), MultiLang.Translate("Account Status"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' Any exception in the chain is reported with its message and the method returns
            ' False.
            MessageBox.Show(MultiLang.TranslateFormat("An error occurred while trying to create an agent - {0}", ex.Message), MultiLang.Translate("Account Status"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            agentSuccessful = False
        End Try
        
        Return agentSuccessful
    End Function
    
    ''' <summary>
    ''' This builds an agent role for the specified agent_uuid and populates the dataset
    ''' </summary>
    ''' <param name="agent_uuid">The uuid to assign to the agent</param>
    ''' <returns>DataSet with the agent_role to use for updating when returned</returns>
    Private Function fillAgentRoleTemplate(ByVal agent_uuid As String) As DataSet
        ' Builds one role row that ties agent_uuid to the imported role type, using both its code
        ' and its looked-up name; returns Nothing when the template cannot be used.
        Dim agent_role_DS As New DataSet
        
        Try
            agent_role_DS = pdo.getAgentRoleTemplate
            
            If agent_role_DS Is Nothing = False Then
                ' The table is looked up by name; if the template lacks it, an exception is thrown
                ' and Nothing is returned.
                Dim dRow As DataRow = agent_role_DS.Tables("q_belmemex_agent_role_list").NewRow
                dRow.Item("org_agent_site") = ASI.sSiteCode
                dRow.Item("agent_uuid") = agent_uuid
                
                dRow.Item("ag_role_db_site") = _BELMEMEX_SITE_CODE
                dRow.Item("ag_role_db_id") = "0"
                dRow.Item("ag_role_type_code") = _importAccountType
                dRow.Item("name") = _importAccountTypeName
                
                dRow.Item("rstat_type_code") = "1"
                
                agent_role_DS.Tables("q_belmemex_agent_role_list").Rows.Add(dRow)
                ' After AcceptChanges the new row's state is Unchanged, not Added;
                ' FillAgentTemplate does not do this for its row.
                agent_role_DS.AcceptChanges()
            End If
        Catch ex As Exception
            agent_role_DS = Nothing
        End Try
        
        Return agent_role_DS
    End Function
    
    ''' <summary>
    ''' This builds an agent with the specified agent_uuid and populates the dataset
    ''' </summary>
    ''' <param name="agent_uuid">The uuid to assign to the agent</param>
    ''' <returns>DataSet with the agent to use for updating when returned</returns>
    Private Function FillAgentTemplate(ByVal agent_uuid As String, ByVal logon_name As String) As DataSet
        ' Builds one agent row for agent_uuid, named after the logon; returns Nothing on any
        ' error.
        Dim agent_DS As New DataSet
        
        Try
            agent_DS = pdo.getAgentTemplate()
            
            If agent_DS Is Nothing = False Then
                Dim dRow As DataRow = agent_DS.Tables("q_belmemex_agent_list").NewRow
                dRow.Item("org_agent_site") = ASI.sSiteCode
                dRow.Item("agent_uuid") = agent_uuid
                
                ' The agent's db site comes from the _MIMOSA_SITE_CODE field with id "1", while
                ' the role row uses _BELMEMEX_SITE_CODE with id "0".
                dRow.Item("agent_db_site") = _MIMOSA_SITE_CODE
                dRow.Item("agent_db_id") = "1"
                dRow.Item("name") = logon_name
                
                dRow.Item("rstat_type_code") = "1" 'new agent for the system
                dRow.Item("lc_status") = "1" 'initial agent creation
                dRow.Item("agent_type_code") = "3" 'application created agent
                
                ' This row is left in the Added state.
                agent_DS.Tables("q_belmemex_agent_list").Rows.Add(dRow)
            End If
        Catch ex As Exception
            agent_DS = Nothing
        End Try
        
        Return agent_DS
    End Function
    
    ''' <summary>
    ''' This builds an agent with the windows default agent values for the corresponding agent tables
    ''' </summary>
    ''' <returns>DataSet that includes the default information for the agent to be created</returns>
    Private Function FillBELMEMEXAgentTemplate(ByVal logon_name As String, ByVal first_name As String, ByVal last_name As String) As DataSet
        ' Builds the first row that createBelmeMexAgent submits. Its default role fields come from
        ' this class's fields and from the import type.
        Dim belmemexAgent_DS As New DataSet
        
        Try
            belmemexAgent_DS = pdo.getBelmeMexAgentTemplate
            Dim dRow As DataRow = belmemexAgent_DS.Tables("q_belmemex_belmemex_agent").NewRow
            
            ' A blank or whitespace-only name falls back to the logon, so logon "jdoe" with no
            ' given name and no surname gets first and last name "jdoe"; a non-blank name is
            ' stored untrimmed.
            If first_name.Trim.Length > 0 Then
                dRow.Item("first_name") = first_name
            Else
                dRow.Item("first_name") = logon_name
            End If
            
            If last_name.Trim.Length > 0 Then
                dRow.Item("last_name") = last_name
            Else
                dRow.Item("last_name") = logon_name
            End If
            
            dRow.Item("logon") = logon_name
            dRow.Item("alias") = logon_name
            dRow.Item("agent_creation_orig") = 1
            dRow.Item("rstat_type_code") = 1
            
            dRow.Item("default_ag_role_db_site") = _defaultAgentRoleDBSite
            dRow.Item("default_ag_role_db_id") = _defaultAgentRoleDBID
            dRow.Item("default_ag_role_type_code") = _importAccountType
            
            dRow.Item("status") = 1
            
            belmemexAgent_DS.Tables("q_belmemex_belmemex_agent").Rows.Add(dRow)
        Catch ex As Exception
            belmemexAgent_DS = Nothing
        End Try
        
        Return belmemexAgent_DS
    End Function
    
    ''' <summary>
    ''' Produces the XML stored in data_value. The hash settings are fetched per agent_uuid, a salt
    ''' is generated and the Windows GUID is hashed with it. The result has the form
    ''' &lt;data_info&gt;&lt;windows_user_info&gt;&lt;index_s&gt;salt&lt;/index_s&gt;&lt;index_h&gt;hash&lt;/index_h&gt;&lt;/windows_user_info&gt;&lt;/data_info&gt;.
    ''' </summary>
    Private Function buildAgentDataValue(ByVal agent_uuid As String, ByVal windows_agent_guid As String) As String
        Dim return_string As String
        Try
            Dim iterations As Integer
            Dim hash_type_code As Integer
            Dim salt_size As Integer
            
            intetgratedHash.getHashVariables(agent_uuid, iterations, hash_type_code, salt_size)
            ' The salt generator is given the iteration count fetched for this agent.
            Dim random_salt As String = intetgratedHash.GenerateSalt(iterations)
            Dim new_password As String = intetgratedHash.HashPassword(windows_agent_guid, random_salt, hash_type_code, salt_size)
            
            ' The DataSet and table names become the XML element names that GetXml writes.
            Dim data_info_ds As DataSet = New DataSet("data_info")
            
            Dim data_info_dt As DataTable = New DataTable("windows_user_info")
            data_info_dt.Columns.Add("index_s")
            data_info_dt.Columns.Add("index_h")
            data_info_ds.Tables.Add(data_info_dt)
            data_info_ds.AcceptChanges()
            
            Dim newRow As DataRow = data_info_ds.Tables("windows_user_info").NewRow()
            newRow.Item("index_s") = random_salt
            newRow.Item("index_h") = new_password
            data_info_ds.Tables("windows_user_info").Rows.Add(newRow)
            
            return_string = data_info_ds.GetXml
            
        Catch ex As Exception
            ' On any error the result is an empty string; createBelmeMexAgent still writes it into
            ' data_value and continues.
            return_string = ""
        End Try
        
        Return return_string
    End Function
    
    Private Sub cancelBtn_Click(sender As Object, e As EventArgs) Handles cancelBtn.Click
        ' Closing is also blocked by the FormClosing handler; this check adds a message for the
        ' user.
        If _isProcessRunning = True Then
            MessageBox.Show(MultiLang.Translate("Imports are currently running. Please try again later"), MultiLang.Translate("Process Running"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        
        Me.Close()
    End Sub
    
    Private Sub importBtn_Click(sender As Object, e As EventArgs) Handles importBtn.Click
        If accountsCLB.CheckedItems.Count = 0 Then
            MessageBox.Show(MultiLang.Translate("Please select an account to import"), MultiLang.Translate("Select Account"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        
        ' The flag and the disabled controls keep the list and group choice fixed, because
        ' DoEvents inside the loop lets clicks through while items are being read by index.
        _isProcessRunning = True
        
        accountsCLB.Enabled = False
        cancelBtn.Enabled = False
        importBtn.Enabled = False
        assignToGroupCB.Enabled = False
        
        Dim count As Integer = 0
        
        Dim indexesToRemove As New List(Of Integer)
        
        ' Entries are only read here; removing them is deferred until after the loop so the
        ' checked indices stay valid.
        For Each accIndex As Integer In accountsCLB.CheckedIndices
            Try
                Dim listViewItem As listViewItemObj = accountsCLB.Items(accIndex)
                
                ' For example, "Importing 1 of 3 - jdoe".
                statusLabel.Text = MultiLang.TranslateFormat("Importing {0} of {1} - {2}", count + 1, accountsCLB.CheckedItems.Count, listViewItem.USER_NAME)
                
                Windows.Forms.Application.DoEvents()
                
                Dim newAuthUuid As String = ""
                
                ' Each entry has its own Try, so one failure does not stop the rest. A failed
                ' entry stays in the list, and so does one whose agent was created but whose group
                ' assignment then threw.
                If createBelmeMexAgent(listViewItem.USER_NAME, listViewItem.FIRST_NAME, listViewItem.LAST_NAME, listViewItem.GUID, newAuthUuid) = True Then
                    ' Group and site membership is added only when a group is selected in the
                    ' combo box.
                    If assignToGroupCB.SelectedIndex >= 0 Then
                        Dim groupItem As groupCBItem = assignToGroupCB.SelectedItem
                        assignAgentToGlobalGroupAndSites(newAuthUuid, groupItem.GROUP_ID)
                    End If
                    
                    indexesToRemove.Add(accIndex)
                End If
            Catch ex As Exception
            End Try
            
            Windows.Forms.Application.DoEvents()
            
            count = count + 1
        Next
        
        ' Removal runs from the last collected index down, because CheckedIndices is ascending.
        ' With indices 2 and 5, removing 5 first keeps 2 pointing at the right entry, while
        ' removing 2 first would shift the other entry to 4.
        For i As Integer = indexesToRemove.Count - 1 To 0 Step -1
            accountsCLB.Items.RemoveAt(indexesToRemove(i))
            Windows.Forms.Application.DoEvents()
        Next
        
        accountsCLB.Enabled = True
        cancelBtn.Enabled = True
        importBtn.Enabled = True
        assignToGroupCB.Enabled = True
        
        _isProcessRunning = False
        
        ' Runs after the flag is cleared so the refreshed view reflects the new agents.
        refreshAccountManager()
    End Sub
    
    ''' <summary>
    ''' Adds one group membership row, then one site row per site matching the enterprise id and
    ''' st_type_code '2'. All site rows go to pdo in a single call, and the return values of both
    ''' create calls are ignored.
    ''' </summary>
    Private Sub assignAgentToGlobalGroupAndSites(ByVal agent_uuid As String, ByVal global_group_id As String)
        Dim aogDS As DataSet = pdo.getAgentOnGroupTemplate
        Dim aogRow As DataRow = aogDS.Tables(0).NewRow
        
        aogRow.Item("agent_uuid") = agent_uuid
        aogRow.Item("agent_group_id") = global_group_id
        
        aogDS.Tables(0).Rows.Add(aogRow)
        
        pdo.createAgentOnGroup(aogDS, ui.activeSelection.site.site_code)
        
        Dim aosDS As DataSet = pdo.getAgentOnSiteTemplate
        Dim sitesDS As DataSet = pdo.getSitesList
        
        For Each sitesDSRow As DataRow In sitesDS.Tables(0).Select("enterprise_id='" & getEnterpriseID() & "' and st_type_code='2'")
            ' aogRow is reused here to hold the site rows of aosDS.
            aogRow = aosDS.Tables(0).NewRow
            
            aogRow.Item("agent_uuid") = agent_uuid
            aogRow.Item("site_code") = sitesDSRow.Item("site_code")
            
            aosDS.Tables(0).Rows.Add(aogRow)
        Next
        
        pdo.createAgentOnSite(aosDS, ui.activeSelection.site.site_code)
    End Sub
    
    ''' <summary>
    ''' Reads the id from the first row of table enterprise_info in the encoded XML file in the
    ''' startup folder; any failure gives an empty string.
    ''' </summary>
    Private Function getEnterpriseID() As String
        getEnterpriseID = ""
        
        Try
            Dim dss As New MemoryStream
            
            If General.getEncodedXMLFile(System.IO.Path.Combine(Application.StartupPath, "MCEGold.dss"), dss) = True Then
                Dim dataSet As New DataSet
                dataSet.ReadXml(dss)
                dss.Close()
                
                getEnterpriseID = dataSet.Tables("enterprise_info").Rows(0).Item("id").ToString
            End If
        Catch e As Exception
            getEnterpriseID = ""
        End Try
    End Function
    
    ''' <summary>
    ''' Asks a new AccountManager to refresh its "agent" interface so the imported agents show up
    ''' there.
    ''' </summary>
    Private Sub refreshAccountManager()
        Dim Account As New AccountManager
        
        Dim piiObj As New accountInterfaceObject
        
        piiObj.refreshInterfaceName = "agent"
        
        Account.internalMethodInterface("refresh", piiObj)
    End Sub
    
    Private Sub formWindowsAccountManager_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Blocks closing by any means while an import is running.
        e.Cancel = _isProcessRunning
    End Sub
    
    ''' <summary>
    ''' Sets every entry to the state of the select-all box, checking or unchecking all of them.
    ''' </summary>
    Private Sub selectAllCB_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles selectAllCB.CheckedChanged
        For rIndex As Integer = 0 To accountsCLB.Items.Count - 1
            accountsCLB.SetItemChecked(rIndex, selectAllCB.Checked)
        Next
    End Sub
    
    ''' <summary>
    ''' One entry of the accounts list; the fields are filled by loadWindowsAgentList and read back
    ''' by importBtn_Click.
    ''' </summary>
    Public Class listViewItemObj
        Public USER_NAME As String
        Public FIRST_NAME As String
        Public LAST_NAME As String
        Public GUID As String
        Public GROUP_NAME As String = ""
        
        ''' <summary>
        ''' Display text, and therefore also the sort key; e.g. "jdoe [John Doe] - Sales", with the
        ''' group suffix only in group mode.
        ''' </summary>
        Public Overrides Function toString() As String
            toString = USER_NAME & " [" & FIRST_NAME & " " & LAST_NAME & "]"
            
            If GROUP_NAME <> "" Then toString = toString & " - " & GROUP_NAME
        End Function
    End Class
    
    Public Class groupCBItem
        Public NAME As String
        Public GROUP_ID As String
        
        Public Overrides Function toString() As String
            toString = NAME
        End Function
    End Class
    
    Public Class clsFormId
        Public NoIdentification As Byte
    End Class
    Public formid As New clsFormId
    
    ''' <summary>
    ''' Snapshot taken once in formInitialize and not reloaded after imports; imported accounts are
    ''' kept out of the list by removing them instead.
    ''' </summary>
    Private _belmemexAgentListDS As DataSet
    Private _BELMEMEX_SITE_CODE As String = "000003F0066FD34F"
    Private _MIMOSA_SITE_CODE As String = "0000000000000000"
    Private _defaultAgentRoleDBSite As String = "107991887"
    Private _defaultAgentRoleDBID As Integer = 0
    
    ''' <summary>
    ''' True only while importBtn_Click runs; checked by the search, cancel and closing handlers.
    ''' </summary>
    Private _isProcessRunning As Boolean = False
    Private _importAccountType As String = "2" 'Default "User"
    Private _importAccountTypeName As String = "User"
    ''' <summary>
    ''' SizeLimit for each directory search.
    ''' </summary>
    Private _maxResults As Integer = 10
End Class
End Namespace
