Imports AccountManager.belmemex.accountmanager
Imports System.Xml
Imports System.IO
Imports eac
Imports belmemex.util

Namespace belmemex.accountmanager

    Public Class frmListManager
        Inherits clsAccountManagerUtil

        ''' <summary>
        ''' Identifies this window instance. The Closing handler finds the form in
        ''' clsFormRef.frmListManager by ID, and LoadSelectedItem records in selection_type and
        ''' itemid what kind of item the right panel is showing.
        ''' </summary>
        Public formid As New clsFormId
        Public dsBelmeMexAgentList_Updated As String
        ''' <summary>
        ''' While this stays Nothing, selecting a group or enterprise-group item first clears the
        ''' right panel and shows the group-list link label before the group details are added.
        ''' </summary>
        Public dsAgentGroupList_Updated As String
        ''' <summary>
        ''' A one-row data set holding a copy of the shown agent's q_belmemex_belmemex_agent row.
        ''' LoadSelectedItem builds it, and the agent edit, remove and copy actions pass it on as
        ''' their interface data set.
        ''' </summary>
        Private _dspdmaAgentSelection As DataSet
        ''' <summary>
        ''' The group list filtered to the selected group's id. LoadSelectedItem fills it, and the
        ''' group actions read Rows(0) of its first table.
        ''' </summary>
        Private _dsAgentGroupSelection As DataSet
        Private _dsSiteSelection As DataSet
        Private _dsAgentList As DataSet
        Private _dsBelmeMexAgentList As DataSet
        Private _dsAgentGroupOnSiteList As DataSet
        Private _dsSiteList As DataSet
        Private _dsAgentRoleList As DataSet
        Private _dsAgentOnGroupList As DataSet
        ''' <summary>
        ''' The first child of the first top node. loadAgentGroupNodes puts one role node under it
        ''' for each role type, and the refresh methods walk its children.
        ''' </summary>
        Private _accountsManagerNode As TreeNode
        ''' <summary>
        ''' Set to the child whose text is "enterprise groups" when LoadEnterpriseGroupListNode
        ''' finds it.
        ''' </summary>
        Private _groupsManagerNode As TreeNode
        Private _treeNode As TreeNode
        Private _subNode As TreeNode
        ''' <summary>
        ''' Holds the layout entry being read. Loaders copy it into the Tag objects of the nodes
        ''' they create, and some refresh paths overwrite it from an existing child's Tag before
        ''' rebuilding.
        ''' </summary>
        Private _nodeXMLInfo As NodeXMLInfo
        ''' <summary>
        ''' Snapshots of the last topnode, subnode and nodeitems entries read from the layout,
        ''' filled by copyNodeXmlInfo.
        ''' </summary>
        Private _nodeXMLTop As New NodeXMLInfo
        Private _nodeXMLSub As New NodeXMLInfo
        Private _nodeXMLItem As New NodeXMLInfo
        ''' <summary>
        ''' Depth of the subnode being built: BuildTopNode sets it to 0, each subnode start adds 1
        ''' and each subnode end tag takes 1 away.
        ''' </summary>
        Private _nodeLevel As Short
        ''' <summary>
        ''' Per-depth child counters, 1-based, that give the path to the node being built. Trace: a
        ''' topnode sets (0)=1; subnode A raises the level to 1 and sets (1)=1; A's end tag drops
        ''' the level to 0; subnode B sets (1)=2, so B is the second child of Nodes(0); a subnode C
        ''' inside B sets (2)=1 and is added under Nodes(0).Nodes(1).
        ''' </summary>
        Private _currentNode(255) As Integer
        Private _imageList As New ImageList
        ''' <summary>
        ''' Image positions in the tree's image list; they must match the order of _imageListFiles.
        ''' navSite is also used as a child position: on refresh, the sites node is taken to be the
        ''' third child of the first top node.
        ''' </summary>
        Enum navIndex As Integer
            root = 0
            navUser = 1
            navSite = 2
            navGroup = 3
            blank = 4
        End Enum
        ''' <summary>
        ''' The link labels now shown in the bottom panel; createRightPanelLinkLabels disposes them
        ''' before making new ones.
        ''' </summary>
        Private _linkLabelCollection() As LinkLabel
        ''' <summary>
        ''' Context menus are filled once by buildListManagerContextMenus and chosen per node by
        ''' getListManagerContextMenu when a node is right-clicked.
        ''' </summary>
        Private _CM_BelmemexAgentList As New ContextMenu
        Private _CM_AgentGroupList As New ContextMenu
        Private _CM_SiteList As New ContextMenu
        Private _CM_BelmemexAgent As New ContextMenu
        Private _CM_AgentEnterpriseGroup As New ContextMenu
        Private _CM_BelmeMexAgentImportAgents_admins As New ContextMenu
        Private _CM_BelmeMexAgentImportAgents_users As New ContextMenu
        Private _CM_AgentGroup As New ContextMenu
        Private _CM_Site As New ContextMenu
        Private _CM_RootAgentEnterpriseGroup As New ContextMenu
        ''' <summary>
        ''' Stops LoadSiteListNode from rebuilding the site nodes on an ordinary selection once they
        ''' are built; only a refresh call rebuilds them.
        ''' </summary>
        Private _isStesListLoaded As Boolean = False
        ''' <summary>
        ''' Set by setInternalMode when the decoded app_use table marks internal use with "1".
        ''' </summary>
        Private _internalMode As Boolean = False
        ''' <summary>
        ''' Image indexes equal positions in this array only because loadNavImageList adds one image
        ''' per entry in this order. getImageIndexFromImageList also searches this array by file
        ''' name.
        ''' </summary>
        Private _imageListFiles As String() = New String() {"nav_root.ico", "nav_user.ico", "nav_base_site.ico", "nav_group.ico", "blank.ico"} 'listImage index fixed with the enum 'navIndex'

        ''' <summary>
        ''' Only wires the tree events here; data loading, tree building and menu building wait for
        ''' FormInitialize.
        ''' </summary>
        Public Sub New()
            InitializeComponent()
            AddHandler TreeViewManager.AfterSelect, AddressOf TreeViewManager_AfterSelect
            AddHandler TreeViewManager.MouseDown, AddressOf TreeViewManager_MouseDown
        End Sub

        Public ReadOnly Property dsBelmeMexAgentList As DataSet
            Get
                Return clsListManagerInformation.BelmeMexAgentList_DataSet
            End Get
        End Property
        ''' <summary>
        ''' Uses the site list cached on ASI when there is one. Otherwise it fetches from pdo on
        ''' every read without storing the result.
        ''' </summary>
        Public ReadOnly Property dsSitesList As DataSet
            Get
                If ASI.dsSiteList Is Nothing Then
                    Return pdo.getSitesList
                Else
                    Return ASI.dsSiteList
                End If
            End Get
        End Property

        ''' <summary>
        ''' Fetches a fresh group list from pdo on each read.
        ''' </summary>
        Public ReadOnly Property dsAgentGroupList As DataSet
            Get
                Return pdo.getAgentGroupList()
            End Get
        End Property

        Public Function FormInitialize() As Boolean
            ' Builds the instance id from the current time text followed by a Rnd value. The
            ' Closing handler compares these ids to remove this form from clsFormRef.
            formid.ID = Now & CStr(Rnd(Now.Millisecond))
            ' The logged-in agent must be set first: the enterprise-group menu builders read
            ' ASI.loggedInAgent.agent_role_type_code, and the import menus check the role code of
            ' ui.activeselection.agent.
            setLoggedInAgent()
            setInternalMode()
            BuildManagerViewer()
            buildListManagerContextMenus()
            AddHandler PanelRight_Main.Resize, AddressOf PanelRight_MainResized
            AddHandler ButtonClose.Click, AddressOf ButtonClose_Clicked
            ' Lets pending window messages run so the newly built tree paints before the caller
            ' continues.
            Application.DoEvents()
        End Function
        ''' <summary>
        ''' Clears the right panel and the tree, then rebuilds with is_refresh True. This forces the
        ''' agent data sets to reload and makes the loaders fetch fresh group and site data.
        ''' </summary>
        Public Function formRefresh() As Boolean
            PanelRight_Main.Controls.Clear()
            TreeViewManager.Nodes.Clear()
            BuildManagerViewer(True)
        End Function

        ''' <summary>
        ''' Copies the five identity fields of ui.activeselection.agent into ASI.loggedInAgent. Any
        ''' exception is swallowed, and fields not yet copied keep their earlier values.
        ''' </summary>
        Public Sub setLoggedInAgent()

            Try
                ASI.loggedInAgent.agent_org_site = ui.activeselection.agent.agent_org_site
                ASI.loggedInAgent.agent_uuid = ui.activeselection.agent.agent_uuid
                ASI.loggedInAgent.agent_name = ui.activeselection.agent.agent_name
                ASI.loggedInAgent.agent_role_type_code = ui.activeselection.agent.agent_role_type_code
                ASI.loggedInAgent.agent_role_db_id = ui.activeselection.agent.agent_role_db_id
            Catch ex As Exception

            End Try

        End Sub
        Private Function isCurrentUserGlobalAdmin() As Boolean

            ' Role type code "0" is the global-admin level here. The same test decides whether the
            ' import menus get any items.
            If ui.activeselection.agent.agent_role_type_code = "0" Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Loads the agent-on-group rows for one agent into the shared ASI set. When the set
        ''' already exists, the fetch runs only if no row for this agent is present, and the fetched
        ''' rows are appended. When the set does not exist yet, the fetch becomes the set. Either
        ''' way the form keeps its own copy for the detail views.
        ''' </summary>
        Public Sub getAgentOnGroupDataViaAgent(ByVal agent_uuid As String)
            If ASI.dsAgentOnGroupList IsNot Nothing Then
                If ASI.dsAgentOnGroupList.Tables(0).Select("agent_uuid='" & agent_uuid & "'").Length = 0 Then
                    'agent not in table
                    Dim dataToAddToAgentOnGroupList As New DataSet

                    dataToAddToAgentOnGroupList = pdo.getProcessAgentOnGroupList(, , agent_uuid)
                    ' An empty filter selects every fetched row, so all of them are appended to
                    ' the shared table.
                    copySelectionToTable("", dataToAddToAgentOnGroupList.Tables(0), ASI.dsAgentOnGroupList.Tables(0))
                End If

            Else

                ASI.dsAgentOnGroupList = pdo.getProcessAgentOnGroupList(, , agent_uuid)
            End If
            ' A copy is taken so that later merges into ASI.dsAgentOnGroupList do not change the
            ' set handed to the views.
            _dsAgentOnGroupList = ASI.dsAgentOnGroupList.Copy
        End Sub

        ''' <summary>
        ''' Same cache merge as getAgentOnGroupDataViaAgent, keyed on site_code. The site code is
        ''' passed as the first pdo argument instead of the third.
        ''' </summary>
        Public Sub getAgentOnGroupDataViaSite(ByVal site_code As String)
            If ASI.dsAgentOnGroupList IsNot Nothing Then
                If ASI.dsAgentOnGroupList.Tables(0).Select("site_code='" & site_code & "'").Length = 0 Then
                    'site not in table
                    Dim dataToAddToAgentOnGroupList As New DataSet

                    dataToAddToAgentOnGroupList = pdo.getProcessAgentOnGroupList(site_code)
                    copySelectionToTable("", dataToAddToAgentOnGroupList.Tables(0), ASI.dsAgentOnGroupList.Tables(0))
                End If

            Else

                ASI.dsAgentOnGroupList = pdo.getProcessAgentOnGroupList(site_code)
            End If
            _dsAgentOnGroupList = ASI.dsAgentOnGroupList.Copy
        End Sub

        ''' <summary>
        ''' Same cache merge keyed on agent_group_id, which is passed as the fourth pdo argument.
        ''' </summary>
        Public Sub getAgentOnGroupDataViaGroup(ByVal agent_group_id As String)
            If ASI.dsAgentOnGroupList IsNot Nothing Then
                If ASI.dsAgentOnGroupList.Tables(0).Select("agent_group_id='" & agent_group_id & "'").Length = 0 Then
                    'group not in table
                    Dim dataToAddToAgentOnGroupList As New DataSet

                    dataToAddToAgentOnGroupList = pdo.getProcessAgentOnGroupList(, , , agent_group_id)
                    copySelectionToTable("", dataToAddToAgentOnGroupList.Tables(0), ASI.dsAgentOnGroupList.Tables(0))
                End If

            Else
                ASI.dsAgentOnGroupList = pdo.getProcessAgentOnGroupList(, , , agent_group_id)
            End If
            _dsAgentOnGroupList = ASI.dsAgentOnGroupList.Copy
        End Sub

        ''' <summary>
        ''' Builds the tree from the layout file. Reading skips to the TreeView element, then each
        ''' topnode or subnode start adds a node at the path held in _currentNode, and each
        ''' nodeitems element fills the current subnode through nodeitemsInterface. Any exception
        ''' ends the build silently and leaves whatever nodes were already added.
        ''' </summary>
        Private Sub BuildManagerViewer(Optional ByVal is_refresh As Boolean = False)
            Try
                refreshGlobalAgentDataSets(is_refresh)
                loadNavImageList()
                ' The counters are cleared on every build, so a refresh starts its paths from zero
                ' like the first load.
                ReDim _currentNode(255)
                Dim file_name = Path.Combine(assemblyLocation, "Req", "managerlayout.xml")
                Using xmlReader As New XmlTextReader(file_name)
                ' With no resolver, external resources that the layout file references are not
                ' fetched while it is read.
                xmlReader.XmlResolver = Nothing
                xmlReader.WhitespaceHandling = WhitespaceHandling.None ' avoids our dummy whitespace nodes
                ' Reads past the declaration and any other content until the start of TreeView;
                ' nothing before it is used.
                While xmlReader.Read()     '   skip all header and other stuff until
                    If xmlReader.IsStartElement("TreeView") Then            '   we find the start element <TreeView>
                        Exit While
                    End If
                End While
                While xmlReader.Read()
                    ' A fresh NodeXMLInfo for each node read, so the Tags of nodes built earlier
                    ' keep their own objects.
                    _nodeXMLInfo = New NodeXMLInfo
                    Select Case xmlReader.NodeType
                        Case XmlNodeType.Element
                            _nodeXMLInfo.NodeType = xmlReader.Name
                            ' Element names are compared in lower case, so the layout may use any
                            ' casing for topnode, subnode and nodeitems.
                            Select Case xmlReader.Name.ToLower

                                Case "topnode".ToLower
                                    _nodeXMLInfo.Name = getAttributeValueFromReader(xmlReader, "name")
                                    ' Captions pass through MultiLang.Translate, so the node texts
                                    ' later matched by LoadEnterpriseGroupListNode and
                                    ' LoadSiteListNode are translated texts.
                                    _nodeXMLInfo.Caption = MultiLang.Translate(getAttributeValueFromReader(xmlReader, "caption"))
                                    _nodeXMLInfo.Type = getAttributeValueFromReader(xmlReader, "type")
                                    _nodeXMLInfo.ContextMenu = getAttributeValueFromReader(xmlReader, "contextmenu")
                                    _nodeXMLInfo.icon = getAttributeValueFromReader(xmlReader, "icon")
                                    copyNodeXmlInfo(_nodeXMLInfo, _nodeXMLTop)
                                    BuildTopNode()

                                Case "subnode".ToLower
                                    _nodeXMLInfo.Name = getAttributeValueFromReader(xmlReader, "name")
                                    _nodeXMLInfo.Caption = MultiLang.Translate(getAttributeValueFromReader(xmlReader, "caption"))
                                    _nodeXMLInfo.Type = getAttributeValueFromReader(xmlReader, "type")
                                    _nodeXMLInfo.ContextMenu = getAttributeValueFromReader(xmlReader, "contextmenu")
                                    _nodeXMLInfo.icon = getAttributeValueFromReader(xmlReader, "icon")
                                    copyNodeXmlInfo(_nodeXMLInfo, _nodeXMLSub)
                                    BuildSubNode()

                                Case "nodeitems".ToLower
                                    ' For nodeitems the name is translated instead of a caption.
                                    ' The method attribute chooses the loader.
                                    _nodeXMLInfo.Name = MultiLang.Translate(getAttributeValueFromReader(xmlReader, "name"))
                                    _nodeXMLInfo.Type = getAttributeValueFromReader(xmlReader, "type")
                                    _nodeXMLInfo.method = getAttributeValueFromReader(xmlReader, "method")
                                    _nodeXMLInfo.ContextMenu = getAttributeValueFromReader(xmlReader, "contextmenu")

                                    copyNodeXmlInfo(_nodeXMLInfo, _nodeXMLItem)
                                    ' The items fill the subnode most recently built, using its
                                    ' layout entry as the template for the child Tags.
                                    nodeitemsInterface(is_refresh)

                            End Select

                        Case XmlNodeType.EndElement

                            Select Case xmlReader.Name.ToLower
                                ' The end of TreeView stops reading, so any content after it in
                                ' the file is ignored.
                                Case "TreeView".ToLower
                                    Exit While
                                Case "topnode".ToLower
                                Case "subnode".ToLower
                                    ' Only a subnode end moves one level up. A topnode end leaves
                                    ' the depth alone because the next BuildTopNode resets it to
                                    ' 0.
                                    _nodeLevel -= 1

                                Case "nodeitems".ToLower

                            End Select

                    End Select
                End While
                End Using
                'expand the one tree node:
                If TreeViewManager.Nodes.Count = 1 Then
                    ' The single top node is expanded only when the layout produced exactly one.
                    TreeViewManager.Nodes(0).Expand()
                End If

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Reads MCEGold.dss from the startup folder through General.getEncodedXMLFile into a
        ''' memory stream, then loads it as a DataSet. _internalMode becomes True only when the
        ''' first app_use row has internal = "1". A missing file, table or row ends in the empty
        ''' Catch and leaves it False.
        ''' </summary>
        Private Sub setInternalMode()
            Dim ms As New MemoryStream
            Try
                If General.getEncodedXMLFile(Path.Combine(Application.StartupPath.ToString, "MCEGold.dss"), ms) Then
                    Dim ds As New DataSet

                    ds.ReadXml(ms)
                    ms.Close()
                    If ds.Tables("app_use").Rows(0).Item("internal").ToString = "1" Then
                        _internalMode = True

                    End If
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Builds a new 16x16, 32-bit image list and puts it on the tree. For each file name, the
        ''' Icons folder under assemblyLocation is tried first, then the "ui" component's folder,
        ''' then ui.returnDefaultIcon.
        ''' </summary>
        Public Sub loadNavImageList()
            _imageList = New ImageList
            _imageList.ImageSize = New Size(16, 16)
            _imageList.ColorDepth = ColorDepth.Depth32Bit

            For i As Integer = 0 To _imageListFiles.Length - 1
                Try
                    Dim file_path As String = Path.Combine(assemblyLocation, "Icons", _imageListFiles(i))
                    If Not File.Exists(file_path) Then
                        file_path = Path.Combine(ui.getcomponentAssemblyLocation("ui"), _imageListFiles(i))
                        If Not File.Exists(file_path) Then
                            file_path = ui.returnDefaultIcon
                        End If
                    End If
                    ' The icon is read at the list's size and stored as a bitmap. A file that
                    ' fails to load is skipped by the Catch and adds no image.
                    _imageList.Images.Add(New System.Drawing.Icon(file_path, _imageList.ImageSize).ToBitmap)
                Catch ex As Exception

                End Try
            Next
            TreeViewManager.ImageList = _imageList
        End Sub
        ''' <summary>
        ''' Returns the position of file_name in _imageListFiles, compared case-insensitively, or 0
        ''' (the root image) when it is not listed. For example, "NAV_GROUP.ICO" gives 3. The exists
        ''' flag is needed because after a full loop without a match, i equals the array length.
        ''' </summary>
        Public Function getImageIndexFromImageList(ByVal file_name As String) As Integer
            Dim i As Integer
            Dim exists As Boolean = False
            For i = 0 To _imageListFiles.Length - 1
                If file_name.ToLower = _imageListFiles(i).ToLower Then
                    exists = True
                    Exit For
                End If
            Next
            If Not exists Then
                i = 0
            End If
            Return i
        End Function


        ''' <summary>
        ''' Chooses the loader from the method attribute of the nodeitems entry. getAgentList and an
        ''' empty method load nothing here, because agents are loaded when a role node is selected.
        ''' </summary>
        Private Sub nodeitemsInterface(Optional ByVal is_refresh As Boolean = False)
            Try
                Select Case _nodeXMLInfo.method.ToLower
                    Case "getAgentGroupTypeList".ToLower

                        ' Called without is_refresh; the role nodes are always rebuilt from fresh
                        ' pdo data.
                        loadAgentGroupNodes()
                    Case "getAgentList".ToLower

                    Case "getEnterpriseGroupsList".ToLower

                        LoadEnterpriseGroupListNode(is_refresh)

                    Case "getSitesList".ToLower
                        LoadSiteListNode(is_refresh)

                    Case "".ToLower

                End Select
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Keeps the count of top nodes in _currentNode(0) and clears every deeper counter. Trace:
        ''' with one top node already built, (0) goes from 1 to 2, and the new node sits at index 1.
        ''' </summary>
        Private Sub BuildTopNode()
            Try
                Dim tempCurrentNode As Integer = _currentNode(0)
                ReDim _currentNode(255)
                _currentNode(0) = tempCurrentNode
                tempCurrentNode = 0
                _nodeLevel = 0
                _currentNode(_nodeLevel) += 1
                _treeNode = New TreeNode(_nodeXMLInfo.Caption)
                ' getAttributeValueFromReader gives "" for a missing icon, which is not " ", so
                ' this block normally runs. The Tag is set only here, so a node whose icon
                ' attribute is exactly one space carries no NodeXMLInfo.
                If _nodeXMLInfo.icon <> " " Then
                    _treeNode.ImageIndex = getImageIndexFromImageList(_nodeXMLInfo.icon)
                    _treeNode.SelectedImageIndex = _treeNode.ImageIndex
                    _treeNode.Tag = _nodeXMLInfo
                End If


                'add the nodes to the tree 
                TreeViewManager.Nodes.Add(_treeNode)

            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Adds a subnode one level below the last entry. Its parent is found by walking the
        ''' counters from the top node down to the level above.
        ''' </summary>
        Private Sub BuildSubNode()
            Try
                _nodeLevel += 1
                _currentNode(_nodeLevel) += 1
                _subNode = New TreeNode(_nodeXMLInfo.Caption)

                ' The root image is the default and is replaced when the layout gives an icon.
                _subNode.ImageIndex = navIndex.root
                _subNode.SelectedImageIndex = _subNode.ImageIndex

                If _nodeXMLInfo.icon <> " " Then
                    _subNode.ImageIndex = getImageIndexFromImageList(_nodeXMLInfo.icon)
                    _subNode.SelectedImageIndex = _subNode.ImageIndex
                    _subNode.Tag = _nodeXMLInfo
                End If
                ' Walks the path: start from top node _currentNode(0)-1, then take child
                ' _currentNode(i)-1 at each level up to _nodeLevel-1, and add the new node there.
                If _nodeLevel > 1 Then

                    Dim nd As TreeNode = TreeViewManager.Nodes(_currentNode(0) - 1)
                    For i As Int16 = 1 To _nodeLevel - 1
                        nd = nd.Nodes(_currentNode(i) - 1)
                    Next
                    nd.Nodes.Add(_subNode)
                Else
                    TreeViewManager.Nodes(_currentNode(0) - 1).Nodes.Add(_subNode)

                End If

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Loads the agent list, the agent role list and the belmemex agent list, each only when it
        ''' is still Nothing or when force_refresh is set. The agent list is passed through
        ''' filterDeletedAgents each time it is loaded.
        ''' </summary>
        Private Sub refreshGlobalAgentDataSets(ByVal force_refresh As Boolean)
            If _dsAgentList Is Nothing Or force_refresh Then
                _dsAgentList = pdo.getAgentList
                _dsAgentList = filterDeletedAgents(_dsAgentList)
            End If
            If _dsAgentRoleList Is Nothing Or force_refresh Then
                _dsAgentRoleList = pdo.getAgentRoleList("", "")
            End If
            If _dsBelmeMexAgentList Is Nothing Or force_refresh Then
                _dsBelmeMexAgentList = pdo.getBelmeMexAgentList
            End If
        End Sub

        ''' <summary>
        ''' Fills one role node with its agents. The role row on the node's Tag gives the type code
        ''' and db id. Matching rows of the role list give the agent uuids. These select rows of the
        ''' belmemex agent list sorted by last name, SYSTEM/SYSTEM is skipped, and only uuids found
        ''' in the agent list become nodes.
        ''' </summary>
        Private Sub LoadAccounTypeAgentListNode(ByRef acount_type_node As TreeNode, Optional ByVal is_refresh As Boolean = False)
            Try

                refreshGlobalAgentDataSets(is_refresh)
                acount_type_node.Nodes.Clear()
                Application.DoEvents()
                Dim agentNode As TreeNode = Nothing
                Dim agentNodeParent As TreeNode
                Dim agentItemNodeXML As NodeXMLInfo
                Dim agent_GrpNodeXML As NodeXMLInfo = Nothing
                ' On refresh, the first role node that has children gives its first child's Tag to
                ' agent_GrpNodeXML. The first role node's own Tag is then copied into
                ' _nodeXMLInfo, and all role nodes under the accounts node are cleared.
                If is_refresh Then
                    'remember the current xml for this agents node:
                    agentNodeParent = _accountsManagerNode
                    If agentNodeParent.Nodes.Count > 0 Then
                        'remember the agents sub node nodexmlinfo object to rebuild the nodes:
                        For Each nd As TreeNode In agentNodeParent.Nodes
                            If nd.Nodes.Count > 0 Then
                                agent_GrpNodeXML = New NodeXMLInfo()
                                copyNodeXmlInfo(nd.Nodes(0).Tag, agent_GrpNodeXML)
                                Exit For
                            End If
                        Next
                        'set the nodexml for THIS nodeXML to rebuild the nodes:
                        copyNodeXmlInfo(agentNodeParent.Nodes(0).Tag, _nodeXMLInfo)
                        agentNodeParent.Nodes.Clear()
                    Else
                        ' With no role nodes present, the current entry is marked as the agents
                        ' subnode so later code sees it under that name.
                        _nodeXMLInfo.NodeType = "subnode"
                        _nodeXMLInfo.Name = "getAgentsList"

                    End If

                End If

                'now do the agent node list build
                Dim aroleinfo As DataRow = acount_type_node.Tag.DataRow
                ' CInt needs ag_role_type_code and ag_role_db_id to be numeric in the role row;
                ' otherwise the Catch ends the load with the node already cleared.
                Dim current_agent_role_type_code As Integer = CInt(aroleinfo.Item("ag_role_type_code"))
                Dim current_agent_role_db_id As Integer = CInt(aroleinfo.Item("ag_role_db_id"))
                Dim current_agent_role_db_site As String = CStr(aroleinfo.Item("ag_role_db_site"))

                'get all agent roles for current role_db_id and role_db_site
                Dim aroleids As DataRow() = _dsAgentRoleList.Tables("q_belmemex_agent_role_list").Select("ag_role_type_code='" & current_agent_role_type_code & "' AND ag_role_db_id='" & current_agent_role_db_id & "'")

                ' No matching role rows leaves the role node empty but still expanded below.
                If aroleids.Length > 0 Then

                    Dim filter As String = ""
                    For i As Integer = 0 To aroleids.Length - 1
                        ' Builds an OR filter over the uuids. For two rows with uuids u1 and u2 it
                        ' gives "agent_uuid='u1'  or agent_uuid='u2' ".
                        filter &= "agent_uuid='" & aroleids(i)("agent_uuid").ToString & "' "
                        If i < aroleids.Length - 1 Then
                            filter &= " or "
                        End If
                    Next

                    ' Ordered by last_name, so the child nodes appear in surname order.
                    Dim aliases As DataRow() = _dsBelmeMexAgentList.Tables("q_belmemex_belmemex_agent").Select(filter, "last_name ASC")
                    For i As Int16 = 0 To aliases.Length - 1
                        If Not is_refresh Then
                            agentNodeParent = TreeViewManager.Nodes(_currentNode(0) - 1)
                            For t As Integer = 1 To _nodeLevel
                                agentNodeParent = agentNodeParent.Nodes(_currentNode(t) - 1)
                            Next
                        Else
                            agentNodeParent = _accountsManagerNode

                        End If
                        'don't allow to show the system agent
                        If Not (aliases(i).Item("first_name") = "SYSTEM" And aliases(i).Item("last_name") = "SYSTEM") Then
                            'if agent exists
                            If _dsAgentList.Tables("q_belmemex_agent_list").Select("agent_uuid='" & aliases(i).Item("agent_uuid").ToString & "'").Length > 0 Then
                                'agent can access
                                agentItemNodeXML = New NodeXMLInfo
                                ' Marked as a nodeitems entry with method getAgentList, so a
                                ' right-click gives _CM_BelmemexAgent and selecting it shows the
                                ' agent panels.
                                agentItemNodeXML.NodeType = "nodeitems"
                                agentItemNodeXML.method = "getAgentList"
                                agentItemNodeXML.Name = "Agent"

                                ' Node text is "last, first". The row from q_belmemex_belmemex_agent
                                ' rides on the Tag, and LoadSelectedItem reads agent_uuid and
                                ' alias or Name from it.
                                agentNode = New TreeNode(aliases(i).Item("last_name") & ", " & aliases(i).Item("first_name"))
                                ' All agent nodes use the user image regardless of the icon named
                                ' in the layout.
                                agentNode.ImageIndex = navIndex.navUser
                                agentNode.SelectedImageIndex = agentNode.ImageIndex
                                agentItemNodeXML.DataRow = aliases(i)  ''used to retreive the values when expanding the table on selection
                                agentNode.Tag = agentItemNodeXML
                                acount_type_node.Nodes.Add(agentNode)
                            End If
                        End If

                        ' Lets the window repaint while long agent lists are added.
                        Application.DoEvents()
                    Next

                End If

                ' Expands the role node so the new agents are visible at once.
                acount_type_node.ExpandAll()
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Lists enterprise groups (belmemex_agent_group_type_id = 1) by name under the node whose
        ''' text is "enterprise groups". A refresh reads fresh data from pdo; otherwise the cached
        ''' clsListManagerInformation set is used.
        ''' </summary>
        Private Sub LoadEnterpriseGroupListNode(Optional ByVal is_refresh As Boolean = False)
            Try
                Dim enterpriseGroupStatusNode As TreeNode
                Dim egsitemNode As TreeNode
                Dim egsitemNodeXML As NodeXMLInfo
                Dim dsAgentGroupList As New DataSet
                Dim parentNode_isExpanded As Boolean = False

                If is_refresh Then
                    dsAgentGroupList = pdo.getAgentGroupList
                    ' A refresh also stores the fresh list in _dsAgentGroupOnSiteList.
                    _dsAgentGroupOnSiteList = dsAgentGroupList
                Else
                    dsAgentGroupList = clsListManagerInformation.AgentGroupList_DataSet

                End If
                ' Only rows with belmemex_agent_group_type_id = 1 are listed, sorted by name.
                Dim egroupRows As DataRow() = dsAgentGroupList.Tables("q_belmemex_agent_group_list").Select("belmemex_agent_group_type_id=1", "name ASC")
                ' If no child text lower-cases to "enterprise groups", the groups are added under
                ' the first top node itself. A translated caption that reads differently does not
                ' match.
                enterpriseGroupStatusNode = TreeViewManager.Nodes(0)
                'find the enterprise groups main menu:
                Dim n As Int16
                For n = 0 To enterpriseGroupStatusNode.Nodes.Count - 1
                    If enterpriseGroupStatusNode.Nodes(n).Text.ToLower = "enterprise groups" Then
                        enterpriseGroupStatusNode = enterpriseGroupStatusNode.Nodes(n)
                        _groupsManagerNode = enterpriseGroupStatusNode
                        Exit For
                    End If
                Next

                If is_refresh Then '- clean node
                    ' The expanded state is remembered before clearing, so a refresh re-expands
                    ' the list only if it was open; ExpandAll also opens each group node.
                    parentNode_isExpanded = enterpriseGroupStatusNode.IsExpanded
                    enterpriseGroupStatusNode.Nodes.Clear()
                End If
                If egroupRows.Length > 0 Then
                    For n = 0 To egroupRows.Length - 1
                        egsitemNodeXML = New NodeXMLInfo
                        ' Each group node copies the current layout entry, whose method is
                        ' getEnterpriseGroupsList, so selection and context menus treat it as an
                        ' enterprise-group item. DataRow is set separately because copyNodeXmlInfo
                        ' does not copy it.
                        copyNodeXmlInfo(_nodeXMLInfo, egsitemNodeXML)
                        egsitemNode = New TreeNode(CStr(egroupRows(n).Item("name")))
                        egsitemNode.ImageIndex = navIndex.navUser
                        egsitemNode.SelectedImageIndex = egsitemNode.ImageIndex
                        egsitemNodeXML.DataRow = egroupRows(n)
                        egsitemNode.Tag = egsitemNodeXML
                        enterpriseGroupStatusNode.Nodes.Add(egsitemNode)
                    Next
                    If parentNode_isExpanded Then
                        enterpriseGroupStatusNode.ExpandAll()
                    End If
                End If
                egroupRows = Nothing
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Builds the site nodes and, under each site, its type-0 groups. On a normal call this is
        ''' skipped once loaded. On refresh, the group-on-site list is fetched again, and the
        ''' existing site nodes are cleared after their first child's Tag is copied into
        ''' _nodeXMLInfo.
        ''' </summary>
        Private Sub LoadSiteListNode(Optional ByVal is_refresh As Boolean = False)
            If _isStesListLoaded And Not is_refresh Then Exit Sub

            Try
                Dim siteStatusNode As TreeNode
                Dim sitesNode As TreeNode
                Dim sitesNodeXML As NodeXMLInfo
                Dim isGroupForSite As Boolean = False

                Dim dsAgentGroupOnSiteList As DataSet = Nothing
                Dim n As Int16
                ' Cleared before building, so an exception part-way leaves it False and the next
                ' selection tries the build again.
                _isStesListLoaded = False
                ' Runs before the site list is read each time the list is built.
                pdo.updateNonCustomerSiteToInactive()

                'refresh list
                If ASI.dsAgentGroupOnSiteList Is Nothing Or is_refresh Then
                    ' The fetched list is also stored on ASI, which other methods here reuse.
                    dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList()
                    ASI.dsAgentGroupOnSiteList = dsAgentGroupOnSiteList
                Else
                    dsAgentGroupOnSiteList = ASI.dsAgentGroupOnSiteList
                End If

                If Not is_refresh Then
                    ' On first load the sites node is found by its text "sites" under the first
                    ' top node; if none matches, sites are added to the top node itself.
                    siteStatusNode = TreeViewManager.Nodes(0)
                    'find the sites list
                    For n = 0 To siteStatusNode.Nodes.Count - 1
                        If siteStatusNode.Nodes(n).Text.ToLower = "sites" Then
                            siteStatusNode = siteStatusNode.Nodes(n)
                            Exit For
                        End If
                    Next

                Else
                    ' On refresh the sites node is taken by position: child navSite (index 2) of
                    ' the first top node.
                    siteStatusNode = TreeViewManager.Nodes(0).Nodes(navIndex.navSite)

                    If siteStatusNode.Nodes.Count > 0 Then
                        'remember the sites sub node nodexmlinfo object to rebuild the nodes:
                        copyNodeXmlInfo(siteStatusNode.Nodes(0).Tag, _nodeXMLInfo)
                        siteStatusNode.Nodes.Clear()
                    End If
                End If
                ' A copy is kept in _dsSiteList because LoadSelectedItem reads site rows from its
                ' first table when a site is selected.
                _dsSiteList = dsSitesList.Copy()
                ' Lists only sites with rstat_type_code 1 and a non-null lc_virtual_sg, ordered by
                ' user_tag_ident, which is also the node text.
                Dim rows As DataRow() = _dsSiteList.Tables("site").Select("rstat_type_code='1' and not lc_virtual_sg is null", "user_tag_ident ASC")
                For Each row As DataRow In rows

                    Application.DoEvents()
                    sitesNodeXML = New NodeXMLInfo
                    sitesNodeXML.method = "getSitesList"
                    sitesNodeXML.NodeType = "nodeitems"
                    sitesNodeXML.Name = "sites"
                    sitesNode = New TreeNode(CStr(row("user_tag_ident")))
                    sitesNode.ImageIndex = navIndex.navSite
                    sitesNode.SelectedImageIndex = sitesNode.ImageIndex
                    sitesNodeXML.DataRow = row
                    sitesNode.Tag = sitesNodeXML
                    siteStatusNode.Nodes.Add(sitesNode)
                    'now list the groups along with the agents
                    If dsAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").Rows.Count > 0 Then

                        'list the groups only here:
                        Dim grouprows As DataRow() = dsAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").Select("site_code=" & "'" & row("site_code") & "' and belmemex_agent_group_type_id=0", "agent_group_name ASC")
                        ' The groups for this site are the type-0 rows with the same site_code,
                        ' ordered by agent_group_name.
                        For i As Integer = 0 To grouprows.Length - 1
                            Dim sitegroupNodeXML As NodeXMLInfo
                            Dim siteGroupNode As TreeNode
                            Dim grouprow As DataRow = grouprows(i)
                            Application.DoEvents()

                            sitegroupNodeXML = New NodeXMLInfo
                            ' Starts from the current layout entry, then sets method
                            ' getGroupsList, which gives these nodes _CM_AgentGroup and the group
                            ' detail view.
                            copyNodeXmlInfo(_nodeXMLInfo, sitegroupNodeXML)
                            sitegroupNodeXML.Name = "Groups"
                            sitegroupNodeXML.method = "getGroupsList"
                            sitegroupNodeXML.icon = "nav_group.ico"
                            sitegroupNodeXML.NodeType = "nodeitems"

                            siteGroupNode = New TreeNode(CStr(grouprow("agent_group_name")))
                            siteGroupNode.ImageIndex = navIndex.navGroup
                            siteGroupNode.SelectedImageIndex = siteGroupNode.ImageIndex
                            sitegroupNodeXML.DataRow = grouprow  ''used to retreive the values when expanding the table on selection
                            siteGroupNode.Tag = sitegroupNodeXML
                            sitesNode.Nodes.Add(siteGroupNode)
                            isGroupForSite = True

                            Application.DoEvents()
                        Next
                    End If
                    isGroupForSite = False
                    n += 1

                    Application.DoEvents()
                Next
                ' Marks the list as built only after every site has been added.
                _isStesListLoaded = True
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Copies the seven layout fields. DataRow is not copied, so each target keeps its own row,
        ''' or none.
        ''' </summary>
        Private Sub copyNodeXmlInfo(ByVal FromNode As NodeXMLInfo, ByVal ToNode As NodeXMLInfo)
            ToNode.Caption = FromNode.Caption
            ToNode.ContextMenu = FromNode.ContextMenu
            ToNode.icon = FromNode.icon
            ToNode.method = FromNode.method
            ToNode.Name = FromNode.Name
            ToNode.NodeType = FromNode.NodeType
            ToNode.Type = FromNode.Type
        End Sub

        ''' <summary>
        ''' On a right-click over a node's bounds, the node is selected, which raises AfterSelect
        ''' and loads the right panel, and then its context menu is set on the tree. A click over no
        ''' node removes the menu. A click beside a node's text leaves the previous menu in place.
        ''' </summary>
        Private Sub TreeViewManager_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
            Try
                Dim treeview As TreeView = CType(sender, TreeView)
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    Dim ptD As New Point(e.X, e.Y)
                    ' getnodeat is called late-bound on sender, which is the tree the handler was
                    ' wired to.
                    Dim tnD As TreeNode = sender.getnodeat(ptD)
                    If Not tnD Is Nothing Then
                        If tnD.Bounds.Contains(ptD) Then
                            treeview.SelectedNode = tnD
                            Dim cm As ContextMenu = getListManagerContextMenu(treeview.SelectedNode)
                            treeview.ContextMenu = cm
                        End If
                    Else
                        treeview.ContextMenu = Nothing

                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Maps a node's Tag to a menu: top nodes get none, subnodes by Name, item nodes by method.
        ''' Anything unmatched gets Nothing, so the tree shows no menu.
        ''' </summary>
        Private Function getListManagerContextMenu(ByVal tree_node As TreeNode) As ContextMenu
            Dim nodeXML As NodeXMLInfo = CType(tree_node.Tag, NodeXMLInfo)

            Select Case nodeXML.NodeType.ToLower
                Case "topnode"
                    Return Nothing
                Case "subnode"
                    Select Case nodeXML.Name.ToLower
                        Case "getAgentsList".ToLower
                            Return _CM_BelmemexAgentList
                        Case "getEnterpriseGroupsList".ToLower
                            Return _CM_AgentEnterpriseGroup
                        Case "getGroupsList".ToLower
                            Return _CM_AgentGroupList
                        Case "getSitesList".ToLower
                            Return _CM_SiteList
                        Case "getRootEnterpriseGroups".ToLower
                            Return _CM_RootAgentEnterpriseGroup
                        Case "getGroupAgentList".ToLower 'user role type list
                            ' Reads the third column of the role-type row by position. "1" gives
                            ' the admin import menu, "2" the users import menu, and any other
                            ' value falls through to Nothing.
                            If nodeXML.DataRow(2).ToString = "1" Then
                                Return _CM_BelmeMexAgentImportAgents_admins
                            ElseIf nodeXML.DataRow(2).ToString = "2" Then 'regular users
                                Return _CM_BelmeMexAgentImportAgents_users
                            End If


                    End Select
                Case "nodeitems"
                    Select Case nodeXML.method.ToLower
                        Case "getAgentList".ToLower
                            Return _CM_BelmemexAgent
                        Case "getEnterpriseGroupsList".ToLower
                            Return _CM_AgentEnterpriseGroup
                        Case "getGroupsList".ToLower
                            Return _CM_AgentGroup
                        Case "getSitesList".ToLower
                            Return _CM_Site

                    End Select
            End Select
            Return Nothing
        End Function
        ''' <summary>
        ''' Each builder adds items to its own menu. Calling this more than once would add the items
        ''' again.
        ''' </summary>
        Private Sub buildListManagerContextMenus()
            buildContextMenu_pdmaagent()
            buildContextMenu_pdmaagentslist()
            buildContextMenu_rootagententerprisegroups()
            buildContextMenu_agentgroup()
            buildContextMenu_agentEnterprisegroups()
            buildContextMenu_agentgroupslist()
            buildContextMenu_site()
            buildContextMenu_siteslist()
            buildContextMenu_importwindowsagentslist()
        End Sub
        ''' <summary>
        ''' The import menus get their items only for a global admin, otherwise they stay empty. The
        ''' tag suffixes _1 and _2 are later split off and passed as the account type.
        ''' </summary>
        Private Sub buildContextMenu_importwindowsagentslist()
            Try
                If isCurrentUserGlobalAdmin() Then
                    With _CM_BelmeMexAgentImportAgents_admins.MenuItems
                        .Add(New MenuItem(MultiLang.Translate("Import Accounts"), AddressOf handleContextMenu) With {.Tag = "formwindowsaccountmanager_1"})
                    End With
                    With _CM_BelmeMexAgentImportAgents_users.MenuItems
                        .Add(New MenuItem(MultiLang.Translate("Import Accounts"), AddressOf handleContextMenu) With {.Tag = "formwindowsaccountmanager_2"})
                    End With
                End If
            Catch ex As Exception
            End Try
        End Sub
        Private Sub buildContextMenu_pdmaagentslist()
            Try
                With _CM_BelmemexAgentList.MenuItems
                    .Add(New MenuItem(MultiLang.Translate("Edit Accounts"), AddressOf handleContextMenu) With {.Tag = "editpdmaagentlist"})
                End With
            Catch ex As Exception
            End Try
        End Sub
        Private Sub buildContextMenu_agentgroupslist()
            Try
                With _CM_AgentGroupList.MenuItems
                    .Add(New MenuItem(MultiLang.Translate("Edit Groups"), AddressOf handleContextMenu) With {.Tag = "editagentgrouplist"})
                End With
            Catch ex As Exception
            End Try
        End Sub
        Private Sub buildContextMenu_rootagententerprisegroups()
            Try
                ' CDbl throws on an empty or non-numeric role code; the Catch then leaves this
                ' menu empty.
                If CDbl(ASI.loggedInAgent.agent_role_type_code) = 0 Then
                    With _CM_RootAgentEnterpriseGroup.MenuItems
                        .Add(New MenuItem(MultiLang.Translate("Edit Enterprise Groups"), AddressOf handleContextMenu) With {.Tag = "editagentgrouplist"})
                    End With
                End If
            Catch ex As Exception
            End Try
        End Sub
        Private Sub buildContextMenu_agentEnterprisegroups()
            Try
                If CDbl(ASI.loggedInAgent.agent_role_type_code) = 0 Then
                    With _CM_AgentEnterpriseGroup.MenuItems
                        .Add(New MenuItem(MultiLang.Translate("Edit Group"), AddressOf handleContextMenu) With {.Tag = "editagententerprisegroup"})
                        .Add(New MenuItem(MultiLang.Translate("Remove Group"), AddressOf handleContextMenu) With {.Tag = "removeagententerprisegroup"})
                    End With
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Builds an Edit submenu with five actions and a Remove item. Every leaf is routed through
        ''' handleContextMenu by its Tag.
        ''' </summary>
        Private Sub buildContextMenu_pdmaagent()
            Try
                Dim item(1) As MenuItem
                item(0) = (New MenuItem(MultiLang.Translate("Edit")))
                Dim subitems(4) As MenuItem
                subitems(0) = New MenuItem(MultiLang.Translate("Account"), AddressOf handleContextMenu) With {.Tag = "editpdmaagent"}
                subitems(1) = New MenuItem(MultiLang.Translate("Sites"), AddressOf handleContextMenu) With {.Tag = "editpdmaagentsites"}
                subitems(2) = New MenuItem(MultiLang.Translate("Groups"), AddressOf handleContextMenu) With {.Tag = "editpdmaagentgroups"}
                subitems(3) = New MenuItem(MultiLang.Translate("Password"), AddressOf handleContextMenu) With {.Tag = "editpdmaagentpassword"}
                subitems(4) = New MenuItem(MultiLang.Translate("Status"), AddressOf handleContextMenu) With {.Tag = "editpdmaagentstatus"}
                item(0).MenuItems.Add(subitems(0))
                item(0).MenuItems.Add(subitems(1))
                item(0).MenuItems.Add(subitems(2))
                item(0).MenuItems.Add(subitems(3))
                item(0).MenuItems.Add(subitems(4))
                item(1) = New MenuItem(MultiLang.Translate("Remove"), AddressOf handleContextMenu) With {.Tag = "removepdmaagent"}
                With _CM_BelmemexAgent.MenuItems
                    .Add(item(0))
                    .Add(item(1))
                End With
            Catch ex As Exception
            End Try
        End Sub

        Private Sub buildContextMenu_agentgroup()
            Try
                Dim subitems(2) As MenuItem
                subitems(0) = New MenuItem(MultiLang.Translate("Edit This Group"), AddressOf handleContextMenu) With {.Tag = "editagentgroup"}
                subitems(1) = New MenuItem(MultiLang.Translate("Copy"), AddressOf handleContextMenu) With {.Tag = "copygroupnew"}
                subitems(2) = New MenuItem(MultiLang.Translate("Remove"), AddressOf handleContextMenu) With {.Tag = "removeagentgroup"}
                With _CM_AgentGroup.MenuItems
                    .Add(subitems(0))
                    .Add(subitems(1))
                    .Add(subitems(2))
                End With
            Catch ex As Exception
            End Try
        End Sub

        Private Sub buildContextMenu_siteslist()
            Try
                With _CM_SiteList.MenuItems
                    .Add(New MenuItem(MultiLang.Translate("Edit This Site"), AddressOf handleContextMenu) With {.Tag = "editsiteslist"})
                End With
            Catch ex As Exception
            End Try
        End Sub

        Private Sub buildContextMenu_site()
            Try
                Dim subitems(1) As MenuItem
                subitems(0) = New MenuItem(MultiLang.Translate("Edit This Site"), AddressOf handleContextMenu) With {.Tag = "editsite"}
                ' This Remove item calls selectedAction_removeSite directly, so it does not pass
                ' through handleselectaction, and its caption is not translated.
                subitems(1) = (New MenuItem("Remove", New EventHandler(AddressOf selectedAction_removeSite)))
                With _CM_Site.MenuItems
                    .Add(subitems(0))
                    .Add(subitems(1))
                End With
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Passes the clicked MenuItem's Tag, read late-bound, to handleselectaction; the Catch
        ''' hides any failure.
        ''' </summary>
        Private Sub handleContextMenu(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try
                handleselectaction(sender.tag)
            Catch ex As Exception

            End Try
        End Sub
        Private Sub TreeViewManager_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
            Try
                LoadSelectedItem()
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Replaces the shown agent with a new, empty Agent.
        ''' </summary>
        Public Sub clearASISelection()
            ASI.agent = New Agent
        End Sub
        ''' <summary>
        ''' Resets the selection state, then fills the right panel according to the selected node's
        ''' Tag: top nodes clear the panel, subnodes show list summaries or load a role's agents,
        ''' and item nodes show agent, group or site details. It returns True when a view was loaded
        ''' and False for top nodes; any exception is caught and also gives False.
        ''' </summary>
        Public Function LoadSelectedItem() As Boolean
            Dim formSpreadViews As New formSpreadViewsControl

            ' The form is registered only when the list is empty, so only the first window to load
            ' a selection is added here.
            If clsFormRef.frmListManager.Count = 0 Then
                clsFormRef.frmListManager.Add(Me)
            End If
            ' A node without a NodeXMLInfo Tag leaves nodeType as Nothing; the Select below then
            ' throws and the method returns False.
            Dim nodeType As NodeXMLInfo = CType(Me.TreeViewManager.SelectedNode.Tag, NodeXMLInfo)
            Try
                formid.selection_type = clsFormId.selectiontypes.none
                formid.itemid = ""

                clearASISelection()
                ui.ActiveSelection.site.site_code = ""
                ui.ActiveSelection.site.site_name = ""
                ui.ActiveSelection.nodeType = ""
                'go to a selectiontype here
                'DEFAULT - CLEAR SELECTIONS:
                Select Case nodeType.NodeType.ToLower
                    Case "topnode"
                        clearASISelection()
                        PanelRight_Main.Controls.Clear()
                        PanelRight_BottomLinks.Visible = False
                        Return False

                    Case "subnode"
                        PanelRight_Main.Controls.Clear()
                        PanelRight_BottomLinks.Visible = False
                        PanelRight_BottomLinks.Visible = False
                        Select Case nodeType.Name.ToLower
                            Case "getGroupAgentList".ToLower
                                ' Selecting a role node loads its agents now, through
                                ' LoadAccounTypeAgentListNode, instead of at tree build time.
                                Dim trunk As TreeNode = TreeViewManager.SelectedNode
                                LoadAccounTypeAgentListNode(trunk)
                                TreeViewManager.SelectedNode = trunk
                            Case "getGroupsList".ToLower
                                If dsBelmeMexAgentList_Updated = clsListManagerInformation.BelmeMexAgentList_DataSetUpdated Then

                                End If
                                formSpreadViews = Nothing
                                formSpreadViews = New formSpreadViewsControl()
                                ' Shows the group summary grid, docked at the top of the right
                                ' panel, with the group-list link label below.
                                formSpreadViews.getGroupsSummary()
                                formSpreadViews.PanelMainControl.AutoScroll = False
                                PanelRight_Main.Controls.Add(formSpreadViews.PanelMainControl)
                                formSpreadViews.PanelMainControl.Dock = DockStyle.Top
                                PanelRight_Main.AutoScroll = True
                                buildlinklabel_groupslist()

                                formSpreadViews = Nothing
                                formid.selection_type = clsFormId.selectiontypes.Group_list
                                formid.itemid = ""

                            Case "getSitesList".ToLower
                                ' Builds the site nodes on the first selection of the sites node;
                                ' after that this call returns at once.
                                LoadSiteListNode()
                                If dsBelmeMexAgentList_Updated = clsListManagerInformation.BelmeMexAgentList_DataSetUpdated Then

                                End If
                                formSpreadViews = Nothing
                                formSpreadViews = New formSpreadViewsControl()
                                formSpreadViews.getSitesSummary()
                                formSpreadViews.PanelMainControl.AutoScroll = False
                                PanelRight_Main.Controls.Add(formSpreadViews.PanelMainControl)
                                formSpreadViews.PanelMainControl.Dock = DockStyle.Top
                                PanelRight_Main.AutoScroll = True
                                buildlinklabel_siteslist()

                                formSpreadViews = Nothing
                                formid.selection_type = clsFormId.selectiontypes.Site_list
                                formid.itemid = ""

                        End Select
                    Case "nodeitems"
                        Select Case nodeType.method.ToLower
                            Case "getAgentList".ToLower

                                If dsBelmeMexAgentList_Updated = clsListManagerInformation.BelmeMexAgentList_DataSetUpdated Then

                                End If

                                PanelRight_Main.Controls.Clear()
                                ' An agent node without a DataRow leaves the panel empty.
                                If nodeType.DataRow IsNot Nothing Then
                                    getAgentOnGroupDataViaAgent(nodeType.DataRow("agent_uuid").ToString)
                                    If _dsBelmeMexAgentList Is Nothing Then
                                        _dsBelmeMexAgentList = pdo.getBelmeMexAgentList
                                    End If
                                    ' The parent role node's row supplies the role db id and type
                                    ' code copied into ASI.agent.
                                    Dim agent_role_info As DataRow = TreeViewManager.SelectedNode.Parent.Tag.datarow
                                    clsAccountManagerUtil.ASI.agent.agent_uuid = nodeType.DataRow("agent_uuid").ToString
                                    ' The agent row may have an alias column; without it the Name
                                    ' column is used.
                                    If nodeType.DataRow.Table.Columns.Contains("alias") Then
                                        clsAccountManagerUtil.ASI.agent.agent_name = CStr(nodeType.DataRow("alias"))
                                    Else
                                        clsAccountManagerUtil.ASI.agent.agent_name = CStr(nodeType.DataRow("Name"))
                                    End If
                                    clsAccountManagerUtil.ASI.agent.agent_role_db_id = CStr(agent_role_info.Item("ag_role_db_id"))
                                    clsAccountManagerUtil.ASI.agent.agent_role_type_code = CStr(agent_role_info.Item("ag_role_type_code"))

                                    formSpreadViews = Nothing
                                    ' Three grid panels are added in turn, for details, status and
                                    ' information, each docked to the top of the right panel.
                                    formSpreadViews = New formSpreadViewsControl(_dsBelmeMexAgentList)
                                    formSpreadViews.dsAgentGroup = clsListManagerInformation.AgentGroupList_DataSet
                                    formSpreadViews.getAgentDetails(nodeType)
                                    formSpreadViews.PanelMainControl.AutoScroll = False
                                    PanelRight_Main.Controls.Add(formSpreadViews.PanelMainControl)
                                    formSpreadViews.PanelMainControl.Dock = DockStyle.Top

                                    formSpreadViews = Nothing
                                    formSpreadViews = New formSpreadViewsControl(_dsBelmeMexAgentList)
                                    formSpreadViews.getAgentStatus(nodeType)
                                    formSpreadViews.PanelMainControl.AutoScroll = False
                                    PanelRight_Main.Controls.Add(formSpreadViews.PanelMainControl)
                                    formSpreadViews.PanelMainControl.Dock = DockStyle.Top

                                    formSpreadViews = Nothing
                                    formSpreadViews = New formSpreadViewsControl(_dsBelmeMexAgentList)
                                    formSpreadViews.getAgentInformation(nodeType, _dsAgentRoleList)
                                    formSpreadViews.PanelMainControl.AutoScroll = False
                                    PanelRight_Main.Controls.Add(formSpreadViews.PanelMainControl)
                                    formSpreadViews.PanelMainControl.Dock = DockStyle.Top
                                    PanelRight_Main.AutoScroll = True
                                    buildlinklabel_pdmaagent()

                                    formSpreadViews = Nothing
                                    formid.selection_type = clsFormId.selectiontypes.Agent_item
                                    formid.itemid = ASI.agent.agent_uuid

                                    ' Builds a one-row data set holding a copy of this agent's
                                    ' row, which the edit, remove and copy actions pass on.
                                    ' Assumes the agent is present in _dsBelmeMexAgentList.
                                    Dim getAliasRows As DataRow() = _dsBelmeMexAgentList.Tables("q_belmemex_belmemex_agent").Select("agent_uuid='" & nodeType.DataRow("agent_uuid").ToString & "'")
                                    ' Clone copies only the schema, and ImportRow adds a copy of
                                    ' the first matching row. When no row matches, getAliasRows(0)
                                    ' throws and the earlier selection set is kept.
                                    Dim tbl As DataTable = _dsBelmeMexAgentList.Tables("q_belmemex_belmemex_agent").Clone()
                                    tbl.ImportRow(getAliasRows(0)) 'adds a copy of the row to the new table
                                    _dspdmaAgentSelection = New DataSet
                                    _dspdmaAgentSelection.Tables.Add(tbl)
                                End If

                            Case "getGroupsList".ToLower, "getEnterpriseGroupsList".ToLower
                                If dsAgentGroupList_Updated Is Nothing Then
                                    'groups list maintenance object not showing so
                                    PanelRight_Main.Controls.Clear()
                                    buildlinklabel_groupslist()
                                End If
                                If dsBelmeMexAgentList_Updated = clsListManagerInformation.BelmeMexAgentList_DataSetUpdated Then

                                End If

                                ' Fetches the group by id. Its first row supplies ASI.sGroupID and
                                ' the key for the agent-on-group merge.
                                _dsAgentGroupSelection = pdo.getAgentGroupList(nodeType.DataRow("agent_group_id").ToString)
                                clsAccountManagerUtil.ASI.sGroupID = CStr(_dsAgentGroupSelection.Tables("q_belmemex_agent_group_list").Rows(0).Item("agent_group_id"))
                                getAgentOnGroupDataViaGroup(_dsAgentGroupSelection.Tables("q_belmemex_agent_group_list").Rows(0).Item("agent_group_id").ToString)
                                PanelRight_Main.Controls.Clear()
                                formSpreadViews = Nothing
                                formSpreadViews = New formSpreadViewsControl
                                ' Plain groups get the group details and the Edit/Remove Group
                                ' link labels. Enterprise groups get the enterprise details and no
                                ' link labels.
                                If nodeType.method.ToLower = "getGroupsList".ToLower Then
                                    formSpreadViews.getGroupDetails(nodeType, _dsAgentGroupSelection, _dsAgentOnGroupList)
                                Else
                                    formSpreadViews.getEnterpriseGroupDetails(nodeType, _dsAgentGroupSelection, _dsAgentOnGroupList)
                                End If
                                formSpreadViews.PanelMainControl.AutoScroll = False
                                PanelRight_Main.Controls.Add(formSpreadViews.PanelMainControl)
                                formSpreadViews.PanelMainControl.Dock = DockStyle.Top

                                formSpreadViews = Nothing
                                formSpreadViews = New formSpreadViewsControl
                                formSpreadViews.getGroupInformation(nodeType, _dsAgentGroupSelection)
                                formSpreadViews.PanelMainControl.AutoScroll = False
                                PanelRight_Main.Controls.Add(formSpreadViews.PanelMainControl)
                                formSpreadViews.PanelMainControl.Dock = DockStyle.Top
                                If nodeType.method.ToLower = "getGroupsList".ToLower Then
                                    buildlinklabel_group()
                                End If
                                formid.selection_type = clsFormId.selectiontypes.Group_item
                                formid.itemid = ASI.sGroupID
                            Case "getSitesList".ToLower
                                If dsBelmeMexAgentList_Updated = clsListManagerInformation.BelmeMexAgentList_DataSetUpdated Then

                                End If
                                ' The site's row is taken from _dsSiteList, which LoadSiteListNode
                                ' fills, by matching site_code.
                                Dim getSiteRows As DataRow() = _dsSiteList.Tables(0).Select("site_code='" & nodeType.DataRow("site_code") & "'")
                                PanelRight_Main.Controls.Clear()
                                ASI.sSiteCode = CStr((nodeType.DataRow("site_code")))
                                ' The site is published to ui.ActiveSelection with nodeType
                                ' "site"; for other nodes these were cleared at the top of this
                                ' method.
                                ui.ActiveSelection.site.site_code = nodeType.DataRow("site_code")
                                ui.ActiveSelection.site.site_name = nodeType.DataRow("user_tag_ident")
                                ui.ActiveSelection.nodeType = "site"

                                formSpreadViews = Nothing
                                formSpreadViews = New formSpreadViewsControl
                                getAgentOnGroupDataViaSite(nodeType.DataRow("site_code"))
                                formSpreadViews.getSiteDetails(getSiteRows, _dsAgentOnGroupList)
                                formSpreadViews.PanelMainControl.AutoScroll = False
                                PanelRight_Main.Controls.Add(formSpreadViews.PanelMainControl)
                                formSpreadViews.PanelMainControl.Dock = DockStyle.Top

                                formSpreadViews = Nothing
                                formSpreadViews = New formSpreadViewsControl
                                formSpreadViews.getSiteInformation(getSiteRows)
                                formSpreadViews.PanelMainControl.AutoScroll = False
                                PanelRight_Main.Controls.Add(formSpreadViews.PanelMainControl)
                                formSpreadViews.PanelMainControl.Dock = DockStyle.Top
                                buildlinklabel_site()

                                formSpreadViews = Nothing
                                formid.selection_type = clsFormId.selectiontypes.Site_item
                                formid.itemid = ASI.sSiteCode

                        End Select

                End Select
                ' Each selection widens PanelRight by one pixel, which starts a layout pass for
                ' the panels just added.
                PanelRight.Width = PanelRight.Width + 1
                PanelRight_Main.AutoScroll = True
                Return True
            Catch

            End Try
        End Function

        ''' <summary>
        ''' Rebuilds the role nodes under the accounts node: one subnode for each role type of one
        ''' fixed ag_role_db_site, with the role-type row on its Tag. Role lists come fresh from
        ''' pdo, and the role list also replaces _dsAgentRoleList.
        ''' </summary>
        Private Sub loadAgentGroupNodes()
            Try

                Dim role_type_data_set As DataSet = pdo.getAgentRoleTypeList
                ' This local shadows the field of the same name, so Me. is needed to store its
                ' copy in the field.
                Dim _dsAgentRoleList As DataSet = pdo.getAgentRoleList("", "")  'role_type must > 0 or <> ''
                Me._dsAgentRoleList = _dsAgentRoleList.Copy
                Dim filterstring As String = "ag_role_db_site='000003F0066FD34F'"

                ' Any role row with type code 0 and db id 0 sets ASI.hasGlobalAdmin. Without one,
                ' role type 0 is filtered out, so no global-admin node is shown.
                Dim my_numeric_global_agents = _dsAgentRoleList.Tables("q_belmemex_agent_role_list").Select("ag_role_type_code='0' and ag_role_db_id='0'")
                If my_numeric_global_agents.Length > 0 Then
                    ASI.hasGlobalAdmin = True
                Else
                    filterstring &= " and ag_role_type_code<>0"
                End If

                ''_dsAgentRoleList is the list of roles represented by enterprises
                'repeats for the number of enterprises:
                Dim accountsObject As NodeXMLInfo

                ' The accounts node is taken by position as the first child of the first top node;
                ' its existing children are removed.
                _accountsManagerNode = TreeViewManager.Nodes(0).Nodes(0)
                _accountsManagerNode.Nodes.Clear()

                ' The filter is evaluated again on each pass, so p indexes the same ordered result
                ' each time.
                For p As Integer = 0 To role_type_data_set.Tables("q_belmemex_agent_role_type_list").Select(filterstring).Length - 1
                    Dim trow As DataRow = role_type_data_set.Tables("q_belmemex_agent_role_type_list").Select(filterstring)(p)
                    Application.DoEvents()

                    accountsObject = New NodeXMLInfo
                    copyNodeXmlInfo(_nodeXMLInfo, accountsObject)
                    ' Role nodes are subnodes named getGroupAgentList, which makes selecting them
                    ' load agents and gives them an import menu chosen by DataRow(2).
                    accountsObject.Name = "getGroupAgentList"
                    accountsObject.NodeType = "subnode"
                    accountsObject.DataRow = trow

                    Dim rolenodeTreeNode As TreeNode
                    rolenodeTreeNode = New TreeNode(MultiLang.Translate(CStr(trow("role_name"))))
                    rolenodeTreeNode.ImageIndex = navIndex.navGroup
                    rolenodeTreeNode.SelectedImageIndex = rolenodeTreeNode.ImageIndex
                    rolenodeTreeNode.Tag = accountsObject
                    _accountsManagerNode.Nodes.Add(rolenodeTreeNode)
                    Application.DoEvents()
                Next
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Closing raises the Closing handler, which removes this form from clsFormRef before the
        ''' dispose.
        ''' </summary>
        Private Sub ButtonClose_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Me.Close()
            MyBase.Dispose()
        End Sub

        ''' <summary>
        ''' Sizes the grids in the right panel to one shared width. Each child panel's first control
        ''' is treated as the grid. Its width is 40, plus the panel and grid offsets, plus the
        ''' row-header columns, plus every column except the last, plus the smaller of the last
        ''' column's width and its preferred width. Expanded child views are measured the same way.
        ''' The widest result wins, and the panel width is used when that is wider.
        ''' </summary>
        Private Sub PanelRight_MainResized(ByVal sender As Object, ByVal e As EventArgs)

            Dim computed_data_width As Integer = Me.PanelRight_Main.Width
            Dim scroll_bar_required As Boolean
            Dim spreadContainerPanel As Control
            Dim containerWidth As Integer
            Dim childWidth As Integer

            For Each spreadContainerPanel In sender.controls
                Dim col As FarPoint.Win.Spread.Column
                Dim rowh As FarPoint.Win.Spread.Row
                Dim spreadWidth As Integer = 0
                Dim containerHeader As Panel = spreadContainerPanel
                Dim fpSpread As FarPoint.Win.Spread.FpSpread = spreadContainerPanel.Controls(0)
                Dim sheetview As FarPoint.Win.Spread.SheetView = fpSpread.ActiveSheet
                ' Worked numbers: panel Left 0, padding 5, grid Left 0 and one 30-wide row header
                ' give 40+0+5+0+30 = 75. Columns 100 and 80, plus a last column of width 120 with
                ' preferred width 60, bring the total to 75+100+80+60 = 315.
                spreadWidth = 40
                spreadWidth += containerHeader.Left
                spreadWidth += containerHeader.DockPadding.Left
                spreadWidth += fpSpread.Left

                If sheetview.RowHeaderColumnCount > 0 And sheetview.RowHeaderVisible Then
                    For Each col In sheetview.RowHeader.Columns
                        spreadWidth += col.Width
                    Next
                End If

                Dim spreadMaxWidth As Integer = spreadWidth
                For Each col In sheetview.Columns
                    If col.Index <> sheetview.Columns.Count - 1 Then
                        spreadMaxWidth += col.Width
                    Else
                        Dim preferredWidth As Integer = sheetview.Columns(col.Index).GetPreferredWidth
                        ' The last column adds whichever of its width or preferred width is
                        ' smaller.
                        If preferredWidth > col.Width Then
                            spreadMaxWidth += col.Width
                        Else
                            spreadMaxWidth += preferredWidth
                        End If
                    End If
                Next


                ' containerWidth is not reset between panels, so it becomes the maximum across all
                ' of them.
                If containerWidth < spreadMaxWidth Then
                    containerWidth = spreadMaxWidth
                End If

                For Each rowh In sheetview.Rows
                    If fpSpread.HasChildren Then
                        ' Only rows tagged "IsRowExpanded=True" count. Their child view's columns
                        ' are added to the same base width; when the child view is Nothing,
                        ' childWidth keeps its previous value.
                        If sheetview.Rows(rowh.Index).Tag = "IsRowExpanded=True" Then
                            Dim cv As FarPoint.Win.Spread.SheetView = sheetview.GetChildView(rowh.Index, 0)
                            If cv IsNot Nothing Then
                                childWidth = spreadWidth
                                For Each col In cv.Columns
                                    childWidth += col.Width
                                Next
                            End If
                            If containerWidth < childWidth Then
                                containerWidth = childWidth
                            End If
                        End If
                    End If
                Next

                ' When the widest grid is wider than the panel, a horizontal scroll is needed.
                ' Otherwise every grid is widened to the panel's width.
                If containerWidth > computed_data_width Then
                    scroll_bar_required = True
                Else
                    containerWidth = computed_data_width
                End If

            Next

            Dim ctrl As Control

            For Each ctrl In sender.controls
                ' Every child panel's first control gets the shared width.
                ctrl.Controls(0).Width = containerWidth

            Next
            Dim autoscroll_min_size As Size
            ' With the earlier numbers (315) and a panel 300 wide, the minimum scroll width
            ' becomes 316. A width of 0 removes the horizontal minimum while keeping the current
            ' height.
            If scroll_bar_required Then
                autoscroll_min_size = New Size(containerWidth + 1, Me.PanelRight_Main.AutoScrollMinSize.Height)
            Else
                autoscroll_min_size = New Size(0, Me.PanelRight_Main.AutoScrollMinSize.Height)

            End If
            Me.PanelRight_Main.AutoScrollMinSize = autoscroll_min_size

        End Sub

        ''' <summary>
        ''' Replaces the bottom-panel links. The old labels are disposed, which also takes them off
        ''' the panel. The new labels are placed at left 40 and top 20 + 20*i, so the tops are 20,
        ''' 40 and so on. The panel height becomes the last label's top plus 40, for example 80 for
        ''' two labels. An empty array makes the height line throw, and the panel is not shown.
        ''' </summary>
        Private Sub createRightPanelLinkLabels(ByVal link_label_setup_array() As LinkLabelSetup)
            Try
                Dim i As Short
                Dim lw As Integer
                Dim lt As Integer
                Dim link_setup As LinkLabelSetup
                Dim link_label As LinkLabel
                If Not _linkLabelCollection Is Nothing Then
                    For Each link_label In _linkLabelCollection
                        link_label.Dispose()
                    Next
                End If
                ' Sized to match the setup array, so index i lines up with each new label.
                ReDim _linkLabelCollection(link_label_setup_array.GetUpperBound(0))
                lw = 40
                lt = 20
                i = 0
                For Each link_setup In link_label_setup_array
                    link_label = createLinkLabel(link_setup.text, link_setup.tag, Nothing, CStr(lt + (lt * i)), CStr(lw))
                    PanelRight_BottomLinks.Controls.Add(link_label)
                    _linkLabelCollection(i) = link_label
                    i = i + 1
                Next
                addRightPanelLinkLabelsEventhandler()
                PanelRight_BottomLinks.Height = _linkLabelCollection(i - 1).Top + 40
                PanelRight_BottomLinks.Visible = True
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Creates a label with link colours; the default font is the label's own family, one point
        ''' larger and regular. Top and left arrive as strings and are converted with CInt when
        ''' present.
        ''' </summary>
        Private Function createLinkLabel(ByVal label_text As String, Optional ByVal label_tag As Object = Nothing, Optional ByVal label_font As Font = Nothing, Optional ByVal label_top As String = Nothing, Optional ByVal label_left As String = Nothing) As LinkLabel
            Dim returnLabel As New LinkLabel
            With returnLabel
                If label_font Is Nothing Then
                    label_font = New Font(.Font.FontFamily, .Font.Size + 1.0!, FontStyle.Regular)
                End If
                .Font = label_font
                .ActiveLinkColor = Color.Firebrick
                .LinkColor = Color.Blue
                .DisabledLinkColor = Color.Blue
                .AutoSize = True
                If Not label_top Is Nothing Then .Top = CInt(label_top)
                If Not label_left Is Nothing Then .Left = CInt(label_left)
                .Text = label_text
                .Tag = label_tag
            End With

            Return returnLabel
        End Function

        ''' <summary>
        ''' Adds the click handler to each label in the current collection. The labels are new on
        ''' every rebuild, so no label gets two handlers.
        ''' </summary>
        Private Sub addRightPanelLinkLabelsEventhandler()
            Dim link_label As LinkLabel
            For Each link_label In _linkLabelCollection
                AddHandler link_label.Click, AddressOf linklabel_click
            Next
        End Sub

        ''' <summary>
        ''' Each buildlinklabel_ method gives text and an action tag. The tag is the same string a
        ''' context-menu item uses, so a click reaches the same branch of handleselectaction.
        ''' </summary>
        Private Sub buildlinklabel_pdmaagentslist()
            Try
                Dim lilist(0) As LinkLabelSetup
                lilist(0) = New LinkLabelSetup
                lilist(0).text = MultiLang.Translate("Edit An Account")
                lilist(0).tag = "editpdmaagentlist"

                createRightPanelLinkLabels(lilist)
            Catch ex As Exception

            End Try
        End Sub
        Private Sub buildlinklabel_groupslist()
            Try
                Dim lilist(0) As LinkLabelSetup
                lilist(0) = New LinkLabelSetup
                lilist(0).text = MultiLang.Translate("Edit Groups")
                lilist(0).tag = "editagentgrouplist"

                createRightPanelLinkLabels(lilist)
            Catch ex As Exception

            End Try
        End Sub
        Private Sub buildlinklabel_pdmaagent()
            Try
                Dim lilist(1) As LinkLabelSetup
                lilist(0) = New LinkLabelSetup
                lilist(1) = New LinkLabelSetup
                lilist(0).text = MultiLang.Translate("Edit Account")
                lilist(0).tag = "editpdmaagent"
                lilist(1).text = MultiLang.Translate("Remove Account")
                lilist(1).tag = "removepdmaagent"
                createRightPanelLinkLabels(lilist)
            Catch ex As Exception

            End Try
        End Sub
        Private Sub buildlinklabel_group()
            Try

                Dim lilist(1) As LinkLabelSetup
                lilist(0) = New LinkLabelSetup
                lilist(1) = New LinkLabelSetup
                lilist(0).text = MultiLang.Translate("Edit Group")
                lilist(0).tag = "editagentgroup"
                lilist(1).text = MultiLang.Translate("Remove Group")
                lilist(1).tag = "removeagentgroup"
                createRightPanelLinkLabels(lilist)
            Catch ex As Exception

            End Try
        End Sub
        Private Sub buildlinklabel_siteslist()
            Try

                Dim lilist(0) As LinkLabelSetup
                lilist(0) = New LinkLabelSetup
                lilist(0).text = MultiLang.Translate("Edit A Site")
                lilist(0).tag = "editsiteslist"
                createRightPanelLinkLabels(lilist)
            Catch ex As Exception

            End Try
        End Sub
        Private Sub buildlinklabel_site()
            Try
                Dim lilist(0) As LinkLabelSetup
                lilist(0) = New LinkLabelSetup
                lilist(0).text = MultiLang.Translate("Edit Site")
                lilist(0).tag = "editsite"
                createRightPanelLinkLabels(lilist)
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Opens a non-modal selection list of belmemex agents, centred on screen.
        ''' </summary>
        Private Sub selectedAction_editBelmeMexAgentsList(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try
                Dim mylist As New FormSelectFromList
                mylist.setdsAgentList = dsBelmeMexAgentList
                mylist.FormInitialize("agent")
                mylist.StartPosition = FormStartPosition.CenterScreen
                mylist.Show()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' account_type is "1" or "2", split from the import tag; it reaches the windows account
        ''' manager form through the interface object.
        ''' </summary>
        Private Sub selectedAction_importWindowsAgent(ByVal account_type As String)
            Try
                Dim AIO As New accountInterfaceObject()
                AIO.formManagerAccountType = account_type

                Dim wAM As New AccountManager
                wAM.internalMethodInterface("formwindowsaccountmanager", AIO)
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Each edit action passes the stored one-row agent selection, plus an action name, to a
        ''' new AccountManager through internalMethodInterface.
        ''' </summary>
        Private Sub selectedAction_editBelmeMexAgent(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try
                Dim AIO As New accountInterfaceObject()
                AIO.interfaceDataSet = _dspdmaAgentSelection

                Dim wAM As New AccountManager
                wAM.internalMethodInterface("editpdmaagent", AIO)
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Same pattern as the account edit, with the sites action name.
        ''' </summary>
        Private Sub selectedAction_editpdmaagent_sites(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try

                Dim AIO As New accountInterfaceObject()
                AIO.interfaceDataSet = _dspdmaAgentSelection

                Dim wAM As New AccountManager
                wAM.internalMethodInterface("editpdmaagent_sites", AIO)
            Catch ex As Exception
            End Try
        End Sub
        Private Sub selectedAction_editpdmaagent_groups(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try

                Dim AIO As New accountInterfaceObject()
                AIO.interfaceDataSet = _dspdmaAgentSelection

                Dim wAM As New AccountManager
                wAM.internalMethodInterface("editpdmaagent_groups", AIO)

            Catch ex As Exception
            End Try
        End Sub
        Private Sub selectedAction_editpdmaagent_password(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try

                Dim AIO As New accountInterfaceObject()
                AIO.interfaceDataSet = _dspdmaAgentSelection

                Dim wAM As New AccountManager
                wAM.internalMethodInterface("editpdmaagent_password", AIO)

            Catch ex As Exception
            End Try
        End Sub
        Private Sub selectedAction_editpdmaagent_status(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try

                Dim AIO As New accountInterfaceObject()
                AIO.interfaceDataSet = _dspdmaAgentSelection

                Dim wAM As New AccountManager
                wAM.internalMethodInterface("editpdmaagent_status", AIO)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' After RemoveAgent succeeds, all list data sets are updated and a refresh is requested
        ''' for the "agent" view, keyed by the uuid of the removed agent.
        ''' </summary>
        Private Sub selectedAction_removeBelmeMexAgent(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try

                If RemoveAgent(_dspdmaAgentSelection) Then
                    UpdateListManagerDataSetList(ListTypes.ALL)
                    Dim wAM As New AccountManager
                    Dim AIO As New accountInterfaceObject()
                    AIO.refreshInterfaceName = "agent"
                    AIO.agentID = _dspdmaAgentSelection.Tables("q_belmemex_belmemex_agent").Rows(0).Item("agent_uuid").ToString
                    wAM.internalMethodInterface("refresh", AIO)

                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Opens a non-modal list of sites in site mode, centred on screen.
        ''' </summary>
        Private Sub selectedAction_editSitesList(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try

                Dim mylist As New FormSelectFromList
                mylist.setdsSiteList = dsSitesList


                mylist.FormInitialize("site")
                mylist.StartPosition = FormStartPosition.CenterScreen
                mylist.Show()
            Catch ex As Exception
            End Try
        End Sub
        Private Sub selectedAction_removeSite(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try

                Removesite("")
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Reads site_id and site_code late-bound from the selected node's row, so it relies on a
        ''' site node being selected.
        ''' </summary>
        Private Sub selectedAction_editSite(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try
                Dim AIO As New accountInterfaceObject()
                AIO.siteID = (Me.TreeViewManager.SelectedNode.Tag.DataRow.item("site_id"))
                AIO.siteCode = (Me.TreeViewManager.SelectedNode.Tag.DataRow.item("site_code"))
                Dim wAM As New AccountManager
                wAM.internalMethodInterface("editsite", AIO)

            Catch ex As Exception
            End Try
        End Sub
        Private Sub selectedAction_editagentSite(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try
                Dim AIO As New accountInterfaceObject()
                AIO.interfaceDataSet = _dspdmaAgentSelection

                Dim wAM As New AccountManager
                wAM.internalMethodInterface("editpdmaagent", AIO)
            Catch ex As Exception
            End Try
        End Sub
        Private Sub selectedAction_copypdmaagent_createnew(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try
                Dim AIO As New accountInterfaceObject()
                AIO.interfaceDataSet = _dspdmaAgentSelection

                Dim wAM As New AccountManager
                wAM.internalMethodInterface("copypdmaagent_createnew", AIO)
            Catch ex As Exception
            End Try
        End Sub


        ''' <summary>
        ''' Passes a freshly fetched group list, not the single selected group.
        ''' </summary>
        Private Sub selectedAction_editAgentGroupList(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try

                Dim AIO As New accountInterfaceObject()
                AIO.interfaceDataSet = dsAgentGroupList

                Dim wAM As New AccountManager
                wAM.internalMethodInterface("editgroup_list", AIO)

            Catch ex As Exception
            End Try
        End Sub
        Private Sub selectedAction_editAgentGroup_sites(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try
                Dim AIO As New accountInterfaceObject()
                AIO.interfaceDataSet = _dsAgentGroupSelection

                Dim wAM As New AccountManager
                wAM.internalMethodInterface("editgroup_sites", AIO)
            Catch ex As Exception
            End Try
        End Sub
        Private Sub selectedAction_copyAgentGroup_createnew(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try
                Dim AIO As New accountInterfaceObject()
                AIO.interfaceDataSet = _dsAgentGroupSelection

                Dim wAM As New AccountManager
                wAM.internalMethodInterface("copygroup_createnew", AIO)
            Catch ex As Exception
            End Try
        End Sub
        Private Sub selectedAction_editAgentEnterpriseGroup(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try


                Dim AIO As New accountInterfaceObject()
                AIO.interfaceDataSet = _dsAgentGroupSelection

                Dim wAM As New AccountManager
                wAM.internalMethodInterface("editenterprisegroup_details", AIO)
            Catch ex As Exception
            End Try
        End Sub
        Private Sub selectedAction_editAgentGroup(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try

                ' Groups of type "1" are refused here with a message, because they are edited from
                ' the enterprise-groups section.
                If _dsAgentGroupSelection.Tables(0).Rows(0)("belmemex_agent_group_type_id") = "1" Then
                    'it's an enterprise group
                    MessageBox.Show(MultiLang.TranslateFormat("Cannot edit an Enterprise Group from here.{0}Please edit from the ""Enterprise Groups"" section", Environment.NewLine), MultiLang.Translate("Cannot edit this group"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                Dim AIO As New accountInterfaceObject()
                AIO.interfaceDataSet = _dsAgentGroupSelection

                Dim wAM As New AccountManager
                wAM.internalMethodInterface("editgroup_details", AIO)

            Catch ex As Exception
            End Try
        End Sub
        Private Sub selectedAction_RemoveAgentGroup(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try
                Dim removed_group As Boolean
                If _dsAgentGroupSelection.Tables("q_belmemex_agent_group_list").Rows.Count > 0 Then
                    Dim groupData As DataRow = _dsAgentGroupSelection.Tables("q_belmemex_agent_group_list").Rows(0)

                    Dim enterprise_groupdataRow As DataRow
                    ' A type-1 group is removed from the site named by the parent node's row. Any
                    ' other group is removed through RemoveGroup.
                    If groupData("belmemex_agent_group_type_id") = "1" Then
                        'remove it and any references to site
                        enterprise_groupdataRow = Me.TreeViewManager.SelectedNode.Parent.Tag.datarow
                        removed_group = RemoveAgentGroupFromSite(_dsAgentGroupSelection, enterprise_groupdataRow)
                    Else
                        removed_group = RemoveGroup(_dsAgentGroupSelection)
                    End If
                    groupData = Nothing
                End If
                ' On success, all list data sets are updated, the group-on-site list is fetched
                ' again, and a "group" refresh is requested.
                If removed_group Then
                    UpdateListManagerDataSetList(ListTypes.ALL)
                    ASI.dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList
                    Dim AIO As New accountInterfaceObject()
                    AIO.refreshInterfaceName = "group"
                    Dim wAM As New AccountManager
                    wAM.internalMethodInterface("refresh", AIO)
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Removes the selected enterprise group itself and, on success, requests a "refresh_data"
        ''' with no interface object.
        ''' </summary>
        Private Sub selectedAction_RemoveAgentEnterpriseGroup(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
            Try

                Dim removed_group As Boolean
                removed_group = RemoveGroup(_dsAgentGroupSelection)

                If removed_group Then
                    UpdateListManagerDataSetList(ListTypes.ALL)
                    ASI.dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList
                    Dim wAM As New AccountManager
                    wAM.internalMethodInterface("refresh_data", Nothing)
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' The fallback for action tags that handleselectaction does not know.
        ''' </summary>
        Private Sub selectedAction(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)

            MessageBox.Show(MultiLang.Translate("Not Available At This Time"), MultiLang.Translate("Not Available"), MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End Sub

        Private Sub linklabel_click(ByVal sender As Object, ByVal e As EventArgs)
            handleselectaction(sender.tag)
        End Sub
        ''' <summary>
        ''' Runs a permission check, then dispatches on the lower-cased tag. The check applies only
        ''' when a global admin exists and the tag contains "agent". It compares the shown agent's
        ''' role code with the role code of ui.activeselection.agent, fetched again from pdo, and
        ''' exits with a message when blocked.
        ''' </summary>
        Private Sub handleselectaction(action_tag As String)
            If ASI.hasGlobalAdmin Then
                If action_tag.Contains("agent") Then
                    If ASI.agent.agent_role_type_code IsNot Nothing Then
                        Dim tempdata As DataSet = pdo.getBelmeMexAgentList(ui.activeselection.agent.agent_uuid)
                        Dim selected_agent_role_type_code As Integer = CInt(tempdata.Tables("q_belmemex_belmemex_agent").Rows(0)("ag_role_type_code"))
                        Dim buildingBlockUnlockStatus As Boolean = False
                        ' When the shown agent has code 0, the action is blocked unless the ui
                        ' agent's own code is 0. When the shown agent has code 1, it is blocked
                        ' when that agent is a different account and the ui agent's code is not 0.
                        ' For example, a code-1 ui agent acting on another code-1 agent is
                        ' blocked.
                        If CDbl(ASI.agent.agent_role_type_code) = 0 Then
                            'global admins can do anything
                            If selected_agent_role_type_code <> 0 Then
                                buildingBlockUnlockStatus = True
                            End If
                        ElseIf CDbl(ASI.agent.agent_role_type_code) = 1 Then
                            'administrators can modify anyone less than 1 and not user 0
                            If ASI.agent.agent_uuid <> (ui.activeselection.agent.agent_uuid) And (selected_agent_role_type_code <> 0) Then
                                buildingBlockUnlockStatus = True
                            End If
                        End If
                        If buildingBlockUnlockStatus Then
                            MessageBox.Show(MultiLang.Translate("Unable to modify user. Contact your Global Administrator to make these changes"), MultiLang.Translate("User Permission Restriction"), MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                    End If
                End If
            End If


            Select Case action_tag.ToLower
                Case "formwindowsaccountmanager_1"
                    'create interface object
                    Dim point As String
                    ' Splitting the tag at "_" gives "1" or "2", the account type passed to the
                    ' import.
                    point = action_tag.Split("_")(1)
                    selectedAction_importWindowsAgent(point)
                Case "formwindowsaccountmanager_2"
                    'create interface object

                    Dim point As String
                    point = action_tag.Split("_")(1)
                    selectedAction_importWindowsAgent(point)
                Case "editpdmaagent"
                    selectedAction_editBelmeMexAgent()
                Case "editpdmaagentlist"
                    selectedAction_editBelmeMexAgentsList()
                Case "removepdmaagent"
                    ' Deleting the account that matches ui.activeselection.agent is refused with a
                    ' message.
                    If clsAccountManagerUtil.ASI.agent.agent_uuid = ui.activeselection.agent.agent_uuid Then
                        MessageBox.Show(MultiLang.Translate("Unable to delete own account. Contact your Global Administrator to make these changes"), MultiLang.Translate("User Permission Restriction"), MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)

                    Else

                        selectedAction_removeBelmeMexAgent()
                    End If

                ' Empty cases such as this do nothing at all; only unknown tags reach Case Else
                ' and its "Not Available" message.
                Case "copypdmaagent"
                Case "editagentgrouplist"
                    selectedAction_editAgentGroupList()
                Case "createenterprisegroupwizard"
                Case "editagententerprisegroup"
                    selectedAction_editAgentEnterpriseGroup()
                Case "editagentgroup"
                    selectedAction_editAgentGroup()
                Case "removeagententerprisegroup"
                    'removes db entry
                    selectedAction_RemoveAgentEnterpriseGroup()
                Case "removeagentgroup"
                    selectedAction_RemoveAgentGroup()
                Case "copyagentgroup"
                Case "editagentsiteslist"
                    selectedAction_editSitesList()
                Case "editagentsite"
                    selectedAction_editagentSite()
                Case "editsiteslist"
                    selectedAction_editSitesList()
                Case "editsite"
                    selectedAction_editSite()
                Case "removesite"
                    selectedAction_removeSite()
                Case "copygroupnew"
                    selectedAction_copyAgentGroup_createnew()
                Case "editpdmaagentsites"
                    selectedAction_editpdmaagent_sites()
                Case "editpdmaagentgroups"
                    selectedAction_editpdmaagent_groups()
                Case "editpdmaagentpassword"
                    selectedAction_editpdmaagent_password()
                Case "editpdmaagentstatus"
                    selectedAction_editpdmaagent_status()
                Case Else
                    selectedAction()

            End Select
        End Sub
        ''' <summary>
        ''' Removes this window from clsFormRef.frmListManager by matching formid.ID. Exit For right
        ''' after Remove keeps the loop from going on over a collection that has just changed.
        ''' </summary>
        Private Sub frmListManager_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
            For Each frm As frmListManager In clsFormRef.frmListManager
                If frm.formid.ID = Me.formid.ID Then
                    clsFormRef.frmListManager.Remove(frm)
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Reloads the agent sets, clears the right panel, rebuilds the role nodes and loads the
        ''' agents under every role node. It then selects the node whose row matches agent_uuid,
        ''' which raises AfterSelect and shows that agent.
        ''' </summary>
        Public Sub AgentRefresh(Optional ByVal agent_uuid As String = Nothing)
            refreshGlobalAgentDataSets(True)
            PanelRight_Main.Controls.Clear()
            PanelRight_BottomLinks.Visible = False
            PanelRight_BottomLinks.Visible = False
            loadAgentGroupNodes()

            ' Nothing <> "" is False, so the search is skipped only when no uuid is given; an
            ' empty string still runs it.
            If agent_uuid IsNot Nothing Or agent_uuid <> "" Then
                For Each nd As TreeNode In _accountsManagerNode.Nodes
                    LoadAccounTypeAgentListNode(nd)
                    For Each nd2 As TreeNode In nd.Nodes
                        If nd2.Tag.DataRow IsNot Nothing Then
                            If nd2.Tag.DataRow("agent_uuid").ToString = agent_uuid Then
                                TreeViewManager.CollapseAll()
                                TreeViewManager.SelectedNode = nd2
                                ' Exit For leaves only the inner loop, so the remaining role nodes
                                ' are still loaded after a match.
                                Exit For
                            End If
                        End If
                    Next
                Next
            End If
        End Sub
        ''' <summary>
        ''' Reloads the agents and rebuilds the role nodes, then looks for the uuid in the rows of
        ''' the role nodes themselves. On a match it selects that node's parent, the accounts node.
        ''' </summary>
        Public Sub AgentListRefresh(Optional ByVal agent_uuid As String = Nothing)
            Try
                refreshGlobalAgentDataSets(True)
                loadAgentGroupNodes()
                If agent_uuid IsNot Nothing Then
                    For Each nd As TreeNode In _accountsManagerNode.Nodes
                        If Not nd.Tag.DataRow Is Nothing Then
                            If nd.Tag.DataRow("agent_uuid") = agent_uuid Then
                                TreeViewManager.CollapseAll()
                                _accountsManagerNode.Expand()
                                TreeViewManager.SelectedNode = nd.Parent
                                Exit For
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try

        End Sub
        Public Sub groupRefresh(Optional ByVal group_id As String = Nothing)
            Try
                refreshGlobalAgentDataSets(True)
                ' A forced site rebuild recreates every per-site group node, which the search
                ' below walks.
                LoadSiteListNode(True)
                If group_id IsNot Nothing Then
                    ' Searches under the third child of the first top node. Each site node there
                    ' is scanned for a group node with this id.
                    For Each site_nd As TreeNode In TreeViewManager.Nodes(0).Nodes(navIndex.navSite).Nodes
                        For Each nd As TreeNode In site_nd.Nodes
                            If Not nd.Tag.DataRow Is Nothing Then
                                If nd.Tag.DataRow("agent_group_id") = group_id Then
                                    TreeViewManager.CollapseAll()
                                    _accountsManagerNode.Expand()
                                    TreeViewManager.SelectedNode = nd
                                    Exit For
                                End If
                            End If
                        Next
                    Next
                End If
                TreeViewManager.Refresh()
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Stores the site list in clsListManagerInformation with the current time as its update
        ''' stamp, rebuilds the site nodes, and selects the site matching site_code, which raises
        ''' AfterSelect.
        ''' </summary>
        Public Sub siteRefresh(Optional ByVal site_code As String = Nothing)
            Try

                If ASI.dsSiteList Is Nothing Then
                    clsListManagerInformation.SiteList_DataSet = pdo.getSitesList
                Else
                    clsListManagerInformation.SiteList_DataSet = ASI.dsSiteList
                End If
                Dim dateval As String = Now

                clsListManagerInformation.SiteList_DatasetUpdated = dateval
                LoadSiteListNode(True)
                If site_code IsNot Nothing Then
                    For Each nd As TreeNode In TreeViewManager.Nodes(0).Nodes(navIndex.navSite).Nodes
                        If Not nd.Tag.DataRow Is Nothing Then
                            If nd.Tag.DataRow("site_code") = site_code Then
                                TreeViewManager.CollapseAll()
                                _accountsManagerNode.Expand()
                                TreeViewManager.SelectedNode = nd
                                Exit For
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Records the form id, the kind of item shown and that item's id. LoadSelectedItem sets
        ''' selection_type and itemid each time a node is selected.
        ''' </summary>
        Public Class clsFormId
            Enum selectiontypes As Integer
                none = 0
                Agent_item = 1
                Agent_list = 2
                Group_item = 3
                Group_list = 4
                Site_item = 5
                Site_list = 6
            End Enum
            Public ID As String
            Public selection_type As selectiontypes
            Public itemid As String
        End Class

        ''' <summary>
        ''' The attribute's value on the reader's current element, or "" when the element does not have it.
        ''' </summary>
        Private Function getAttributeValueFromReader(ByVal xml_reader As XmlTextReader, ByVal attribute_name As String) As String
            Dim value As String = xml_reader.GetAttribute(attribute_name)
            If value Is Nothing Then Return ""
            Return value
        End Function

        ''' <summary>
        ''' Appends to dest_table a copy of each row of source_table that the filter selects (all rows for "").
        ''' </summary>
        Private Sub copySelectionToTable(ByVal filter As String, ByVal source_table As DataTable, ByVal dest_table As DataTable)
            For Each source_row As DataRow In source_table.Select(filter)
                dest_table.ImportRow(source_row)
            Next
        End Sub

    End Class
End Namespace
