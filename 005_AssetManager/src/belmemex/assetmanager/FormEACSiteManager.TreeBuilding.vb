Imports System.Threading
Imports EacDef = AssetManager.BELMEMEX_eac
Imports System.Data.SqlClient
Imports System.Configuration
Imports AMLib = AssetManager.AssetManagerMasterLib
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormEACSiteManager
    Inherits BelmemexForm

#Region "private members"

    'private members - core info

#End Region

    ''' <summary>
    ''' Refreshes the tree in place. Site, controller and module nodes already present are found by
    ''' getTreeNode and reused, and only missing ones are added. Segment nodes are rebuilt every
    ''' time.
    ''' </summary>
    Private Sub initializeTree()
        Dim eac_site_node As New TreeNode

        Try


            ' Invoke runs the whole method again on the UI thread. Exit Sub stops the calling
            ' thread from then touching the controls itself.
            If InvokeRequired Then
                'When using the timer, you cannot access Windows Form objects from within the thread the Timer create. So you need to use windows.form invoker to handle it. 
                Invoke(New initializeTreeDelegate(AddressOf initializeTree))
                Exit Sub
            End If

            ' getTreeNode sets eac_site_node to Nothing when no match is found, so the node
            ' created above is discarded. The site node's Tag must stay _siteCode because that is
            ' what getTreeNode matches on.
            If Not getTreeNode(_siteCode, "", "", eac_site_node) Then

                eac_site_node = eacTV.Nodes.Add(_siteName)
                eac_site_node.ImageKey = "site_icon"
                eac_site_node.SelectedImageKey = "site_icon"
                eac_site_node.Tag = _siteCode
            End If

            ' clearHangingTreeNodes reads this dataset, so it must be reloaded before that call
            ' below.
            _eacOnSiteDS = New DataSet

            _eacOnSiteDS = References.Pdo.getEACList(_siteCode)

            Dim eacOnSiteSCMAndEAMDS As DataSet = New DataSet
            eacOnSiteSCMAndEAMDS = References.Pdo.getEAMList

            'WHPS-5 also accout for situation where Main Controller has 2 SCMs but only 1 is being used.  Will be trating as error on the tree.
            For Each eac_datarow As DataRow In _eacOnSiteDS.Tables(0).Select("rstat_type_code='1'")
                Dim eamAndSCMOnEACForSiteDS As DataSet = New DataSet

                eamAndSCMOnEACForSiteDS = References.Pdo.getEAMAndSCMOnEACList(eac_datarow.Item("UUID").ToString)

                Dim eac_agent_treenode As New TreeNode
                Dim eac_data_tag As New eacEAMTag
                Dim isEACtreeNode As Boolean = False
                Dim eam_status As String = "0"
                Dim eam_status_text As String

                'A return of true indicates a node was found and that it retains an active connection to the EAM
                'A return of false indicates the node is null and no EAM connection has been detected
                isEACtreeNode = getTreeNode(_siteCode, eac_datarow.Item("UUID").ToString, "", eac_agent_treenode)

                'When constructing the tree node, we are logging the last known IP address stored in the BELMEMEX SQL database (that came from the main controller)
                If isEACtreeNode = False Then
                    eac_agent_treenode = New TreeNode
                    eac_data_tag.UUID = eac_datarow("UUID").ToString.Trim
                    eac_data_tag.user_tag_ident = eac_datarow("user_tag_ident").ToString.Trim
                    eac_data_tag.conn_info = eac_datarow("conn_info").ToString.Trim
                    eac_data_tag.user_serial = eac_datarow("user_serial").ToString.Trim
                    eac_data_tag.ip_filter = eac_datarow("ip_filter").ToString.Trim
                    eac_data_tag.local_ip = eac_datarow("local_ip").ToString.Trim
                    eac_agent_treenode.Text = eac_data_tag.user_tag_ident
                    eac_agent_treenode.ImageKey = "eac_icon"
                    eac_agent_treenode.SelectedImageKey = "eac_icon"
                    eac_agent_treenode.Tag = eac_data_tag
                Else
                    ' Reusing the tag of an existing node keeps ipMisMatch from earlier refreshes
                    ' until it is recomputed below. The ip_filter and other fields
                    ' are not reloaded from the row for a node that already exists.
                    eac_data_tag = CType(eac_agent_treenode.Tag, eacEAMTag)
                End If

                'In the original design of the class, the logged_ip was to be logged when the frmEACLogger process is 1st established.  The local_ip was to be logged with the frmEACAgentSelected process first connected to the EAM.
                'The distinction between these 2 ips is necessary to accureatley diagnose network and configuration issues.
                '****************************************

                'With COPS-61, we have changed the configuration as follows:
                'IP address is to be logged by both the frmEACLogger & frmEACAgentSelected process first connected to the EAM.
                'SO, LAST_IP_ADDRESS is LAST IP Referenced by the logger so this will change over time as local config chages
                'The LOCAL_IP is used when the EAC is originally connected.  This needs to be changed if IP is changed in EAC so EAC will continue using the I[
                '****************************************

                Dim lastLoggerIPAddress As String = eac_data_tag.ip_filter

                If lastLoggerIPAddress <> "" Then
                    Dim ipElements As String() = lastLoggerIPAddress.Split("."c)
                    If (ipElements.Length >= 3) Then
                        lastLoggerIPAddress = ipElements(0) + "." + ipElements(1) + "." + ipElements(2)
                    End If
                End If


                Dim eam_node_tag As eacEAMTag
                eac_data_tag.ipMisMatch = False


                'These are representing the EAMs connected to the EAC
                For Each eam_datarow As DataRow In eamAndSCMOnEACForSiteDS.Tables("q_belmemex_eam").Rows
                    Dim eam_treenode As New TreeNode

                    Dim isEAMtreeNode As Boolean = False

                    'I want to reset the EAM Status(specifically because connecting to a different system may resolve the issue.
                    eam_status = "0"
                    eam_status_text = ""

                    'A return of true indicates a node was found and that it retains an active connection to the EAM
                    'A return of false indicates the node is null and no EAM connection has been detected
                    isEAMtreeNode = getTreeNode(_siteCode, eac_datarow.Item("UUID").ToString, eam_datarow("UUID").ToString, eam_treenode)

                    ' Each module is checked against the prefix on its own. The controller's
                    ' ipMisMatch is set when any of its modules fails the check on this pass.
                    Dim eam_ip_mismatch As Boolean = False
                    If lastLoggerIPAddress <> "" Then
                        If Not eam_datarow("conn_info").ToString().Trim.StartsWith(lastLoggerIPAddress) Then
                            eam_ip_mismatch = True
                            eac_data_tag.ipMisMatch = True
                        End If
                    End If

                    ' The fresh tag replaces the one on a reused node, so scm_list and status
                    ' always reflect this pass.
                    eam_node_tag = buildEAMNodeTag(eam_datarow, eam_ip_mismatch, eam_status, eam_status_text)

                    If Not isEAMtreeNode Then
                        eam_treenode = New TreeNode
                    End If
                    eam_treenode.Text = eam_status_text
                    eam_treenode.Tag = eam_node_tag

                    If Not isEAMtreeNode Then
                        eac_agent_treenode.Nodes.Add(eam_treenode)
                    End If

                    ' The count runs over the whole EAM list from getEAMList, not just this
                    ' controller's modules, so two rows with the same serial anywhere flag both.
                    ' This overwrites the text from buildEAMNodeTag, dropping any other suffix.
                    ' The image key still comes from eam_status as set there.
                    If eacOnSiteSCMAndEAMDS.Tables(0).Select("serial='" + eam_datarow("serial").ToString.Trim + "'").Length > 1 Then
                        eam_node_tag.eam_status = FormEACSiteManager.eam_status.duplicate_serials
                        _ipOrDuplicateEAM = True
                        eam_treenode.Text = eam_node_tag.user_tag_ident + " <Duplicate Serials>"
                    End If

                    ' The keys "0", "1" and "2" are severity levels chosen in buildEAMNodeTag and
                    ' must exist in the tree's image list.
                    eam_treenode.ImageKey = eam_status
                    eam_treenode.SelectedImageKey = eam_status

                    'Adding SCMS to EAM Node
                    Dim eamSCMDataRows As DataRow() = eamAndSCMOnEACForSiteDS.Tables("q_belmemex_scm_on_eam").Select("eam_uuid='" + eam_datarow.Item("UUID").ToString.Trim + "'")

                    eam_node_tag.scm_list.Clear()
                    For Each eamSCMDataRow As DataRow In eamSCMDataRows
                        Dim scmTag As New scmTag
                        scmTag.total_eams_linked = eamSCMDataRow.Item("scm_on_eam_count")
                        scmTag.scm_serial_number = eamSCMDataRow.Item("scm_serial_number")

                        Dim scm_detail As DataRow() = eamAndSCMOnEACForSiteDS.Tables("q_belmemex_scm").Select("scm_serial_number='" + eamSCMDataRow("scm_serial_number").ToString.Trim + "'")
                        If scm_detail.Length > 0 Then
                            scmTag.scm_model_name = scm_detail(0).Item("scm_model_name").ToString.Trim
                            scmTag.scm_model_number = scm_detail(0).Item("scm_model_number").ToString.Trim
                            scmTag.scm_physical_type = scm_detail(0).Item("scm_physical_type").ToString.Trim
                            scmTag.slot = scm_detail(0).Item("slot").ToString.Trim
                        End If

                        eam_node_tag.scm_list.Add(scmTag)
                    Next

                    eam_treenode.Tag = eam_node_tag

                    'Adding segment nodes to EAM
                    Dim seg_node_datarows As DataRow() = eamAndSCMOnEACForSiteDS.Tables("q_belmemex_eac_eam_on_segment").Select("eam_uuid='" + eam_datarow("UUID").ToString + "'", "channel_on_seg_asset_assignment asc")

                    ' Segment children are cleared and re-added each pass, so any selection or
                    ' expansion on a segment node is lost. ExpandAll at the end reopens them.
                    eam_treenode.Nodes.Clear()
                    For Each seg_node_datarow As DataRow In seg_node_datarows

                        'There are some scenario when segment rows get selected but are actually no segments
                        If Not String.IsNullOrEmpty(seg_node_datarow("segment_name").ToString) Then
                            Dim seg_treenode As New TreeNode
                            Dim segment_data_tag As New eacEAMTag

                            segment_data_tag.UUID = seg_node_datarow("segment_uuid").ToString
                            segment_data_tag.user_tag_ident = seg_node_datarow("segment_name").ToString

                            seg_treenode.Text = seg_node_datarow("segment_name").ToString
                            seg_treenode.Tag = segment_data_tag

                            ' COPS-63 segment_has_drive
                            If seg_node_datarow("segment_has_drive").ToString = "1" Then
                                seg_treenode.ImageKey = "segment_drive_icon"
                                seg_treenode.SelectedImageKey = "segment_drive_icon"
                            Else
                                seg_treenode.ImageKey = "segment_icon"
                                seg_treenode.SelectedImageKey = "segment_icon"
                            End If

                            eam_treenode.Nodes.Add(seg_treenode)
                        End If

                    Next
                Next

                ' A new controller node is attached only after its modules are built. A reused
                ' node is already in the tree.
                If Not isEACtreeNode Then
                    eac_site_node.Nodes.Add(eac_agent_treenode)
                End If
            Next

            'clearing Nods in the UI that had either
            '1. been removed in the DB for some reason
            '2. is no longer on site
            clearHangingTreeNodes()

            updateDisplayInfoWithSelectedNodeInfo()

            updateDataGridWithSelectedNodeSequence()

            eacTV.ExpandAll()
        Catch ex As Exception
            MessageBox.Show(MultiLang.TranslateFormat("There was an issue loading the Controller Tree : {0}", ex.Message), MultiLang.Translate("Tree Error"), MessageBoxButtons.OK)
            Debug.DisplayError(ex, "Load Controller tree ERROR")
        End Try
    End Sub
    ''' <summary>
    ''' Returns a new tag on every call and reports the node text and image key through the ByRef
    ''' arguments. Status "1" to "4" gives image "1" and "5" to "9" gives image "2". Any other code
    ''' leaves the image key unchanged and adds no suffix. A non-numeric eam_status throws on the
    ''' Integer conversion, which ends the whole refresh in initializeTree's Catch.
    ''' </summary>
    Private Function buildEAMNodeTag(eam_datarow As DataRow, eac_ip_mismatch As Boolean, ByRef return_image_key_val As String, ByRef return_node_text As String) As eacEAMTag
        Dim eamTag As New eacEAMTag
        eamTag.UUID = eam_datarow("UUID").ToString.Trim
        eamTag.user_tag_ident = eam_datarow("user_tag_ident").ToString.Trim
        eamTag.serial = eam_datarow("serial").ToString.Trim
        eamTag.conn_info = eam_datarow("conn_info").ToString.Trim
        eamTag.user_serial = eam_datarow("user_serial").ToString.Trim
        eamTag.eam_status = eam_status.normal
        eamTag.multiMode = eam_datarow("multi_mode").ToString.Trim

        If Not eam_datarow("eam_status") Is DBNull.Value Then
            eamTag.eam_status = CType(eam_datarow("eam_status").ToString.Trim(), Integer)
        End If

        return_node_text = ""
        return_node_text = eamTag.user_tag_ident

        ' An IP mismatch adds its suffix, and the status switch below still sets the image key
        ' and any eam_status text.
        If eac_ip_mismatch Then
            return_node_text = return_node_text + " <IP Mismatch>"
        End If

        If eam_datarow("eam_status") IsNot DBNull.Value Then
            eamTag.eam_status = CType(eam_datarow("eam_status").ToString.Trim(), Integer)

            Select Case eam_datarow("eam_status").ToString.Trim
                ' WHPS-34 WSN levels and not showing up.  Rename label
                Case "0" 'normal state
                    return_image_key_val = "0"
                Case "1" 'MissingLocal Missing locally
                    return_image_key_val = "1"
                    return_node_text = return_node_text + " <Missing On Local System>"
                Case "2" 'scmmismatch
                    return_image_key_val = "1"
                    return_node_text = return_node_text + " <SCM Mismatch>"
                Case "3" 'ipmismatch
                    return_image_key_val = "1"
                    If Not eac_ip_mismatch Then return_node_text = return_node_text + " <IP Mismatch>"
                Case "4" 'noscms
                    return_image_key_val = "1"
                    return_node_text = return_node_text + " <No SCMs>"
                Case "5" 'osmismatch
                    return_image_key_val = "2"
                    return_node_text = return_node_text + " <OS Mismatch>"
                Case "6" 'duplicateSerial
                    return_image_key_val = "2"
                    return_node_text = return_node_text + " <Duplicate Serials>"
                Case "7" 'duplicate local.duplicateIpAddresses
                    return_image_key_val = "2"
                    return_node_text = return_node_text + " <Duplicate IP Add.>"
                Case "8" 'minimumscmsnotmet
                    return_image_key_val = "2"
                    return_node_text = return_node_text + " <Minimum SCM not met>"
                Case "9" 'versionmismatch
                    return_image_key_val = "2"
                    return_node_text = return_node_text + " <PdMAEYE configuration error>"
            End Select
        End If

        Return eamTag
    End Function
    Private Sub clearHangingTreeNodes()
        Try
            If InvokeRequired Then
                'Each time FormEACSiteManager.initializeTree is called, nodes of the tree are rebuilt because of the timer Thread
                'When using the timer, you cannot access Windows Form objects from within the thread the Timer create. So you need to use windows.form invoker to handle it. 
                Invoke(New clearHangingTreeNodesDelegate(AddressOf clearHangingTreeNodes))
                Exit Sub
            End If

            If eacTV.Nodes.Count > 0 Then
                ' This is -1 when the site has no controller nodes, so the loop below does not
                ' run.
                Dim firstTreeNode_child_count As Integer = eacTV.Nodes(0).Nodes.Count - 1
                Dim eac_uuid_on_site_datarows As DataRow()
                Dim eac_node_tag As eacEAMTag
                Dim eacTreeNode As TreeNode
                Dim eamTreeNode As TreeNode
                Dim eac_treeNode_childcount As Integer
                Dim eamODS As DataSet


                ' Walks backwards so RemoveAt does not shift the indexes still to be visited. Only
                ' the first root node is checked, which assumes the site node is Nodes(0).
                For i As Integer = firstTreeNode_child_count To 0 Step -1
                    'level 1 should be EAC
                    eacTreeNode = eacTV.Nodes(0).Nodes(i)
                    eac_node_tag = eacTreeNode.Tag

                    ' Controllers are kept only if their UUID is among the rstat_type_code='1'
                    ' rows of _eacOnSiteDS, the same rows that initializeTree builds.
                    eac_uuid_on_site_datarows = _eacOnSiteDS.Tables(0).Select("uuid='" + eac_node_tag.UUID + "' AND rstat_type_code='1'")

                    If eac_uuid_on_site_datarows.Length > 0 Then
                        'Getting the list of EAMs for the eac node

                        eamODS = New DataSet

                        ' Queries the database once per remaining controller, separately from the
                        ' dataset used to build the tree.
                        eamODS = References.Pdo.getEAMAndSCMOnEACList(eac_node_tag.UUID)

                        'Level X should be EAMS under current EAC node
                        eac_treeNode_childcount = eacTreeNode.Nodes.Count - 1
                        For j As Integer = eac_treeNode_childcount To 0 Step -1

                            eamTreeNode = eacTreeNode.Nodes(j)
                            ' eac_node_tag is reused for the module's tag. From here it no longer
                            ' refers to the controller.
                            eac_node_tag = eamTreeNode.Tag


                            ' Modules no longer returned for this controller are dropped. Their
                            ' segment children go with them.
                            If eamODS.Tables("q_belmemex_eam").Select("uuid='" + eac_node_tag.UUID + "'").Length = 0 Then
                                eacTreeNode.Nodes.RemoveAt(j)
                            End If

                        Next
                    Else
                        eacTV.Nodes(0).Nodes.RemoveAt(i)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.TranslateFormat("There was an issue cleaning the Controller Tree : {0}", ex.Message), MultiLang.Translate("Tree Error"), MessageBoxButtons.OK)
            Debug.DisplayError(ex, "Load EAC tree ERROR")
        End Try
    End Sub

    ''' <summary>
    ''' Clears and rebuilds the whole tree, losing selection and expansion. Unlike initializeTree,
    ''' it includes every controller regardless of rstat_type_code.
    ''' </summary>
    Private Sub initializeTree_old()
        Try
            If InvokeRequired Then
                'Each time FormEACSiteManager.initializeTree is called, nodes of the tree are rebuilt because of the timer Thread
                'When using the timer, you cannot access Windows Form objects from within the thread the Timer create. So you need to use windows.form invoker to handle it. 
                Invoke(New initializeTreeDelegate(AddressOf initializeTree_old))
                Exit Sub
            End If


            'Adding Site Node if not in tree
            Dim siteTreeNode As TreeNode
            eacTV.Nodes.Clear()
            siteTreeNode = eacTV.Nodes.Add(References.UI.ActiveSelection.site.site_name)

            siteTreeNode.ImageKey = "site_icon"
            siteTreeNode.SelectedImageKey = "site_icon"
            siteTreeNode.Tag = _siteCode

            _eacOnSiteDS = New DataSet
            _eacOnSiteDS = References.Pdo.getEACList(_siteCode)

            Dim scm_node_tag As scmTag

            For Each eac_datarow As DataRow In _eacOnSiteDS.Tables(0).Rows
                Dim eac_agent_treenode As New TreeNode

                Dim eam_on_eac_ds As DataSet = New DataSet
                eam_on_eac_ds = References.Pdo.getEAMAndSCMOnEACList(eac_datarow.Item("UUID").ToString)

                Dim eac_agent_ds As DataSet = New DataSet
                eac_agent_ds = References.Pdo.getEACAgent(eac_datarow.Item("UUID").ToString)

                Dim eac_data_tag As New eacEAMTag
                eac_data_tag.UUID = eac_datarow("UUID").ToString.Trim
                eac_data_tag.user_tag_ident = eac_datarow("user_tag_ident").ToString.Trim
                eac_data_tag.conn_info = eac_datarow("conn_info").ToString.Trim
                eac_data_tag.user_serial = eac_datarow("user_serial").ToString.Trim
                eac_data_tag.ip_filter = eac_datarow("ip_filter").ToString.Trim
                eac_data_tag.local_ip = eac_datarow("local_ip").ToString.Trim

                eac_agent_treenode.Text = eac_data_tag.user_tag_ident
                eac_agent_treenode.ImageKey = "eac_icon"
                eac_agent_treenode.SelectedImageKey = "eac_icon"
                eac_agent_treenode.Tag = eac_data_tag

                For Each eam_datarow As DataRow In eam_on_eac_ds.Tables("q_belmemex_eam").Rows
                    Dim eam_treenode As New TreeNode

                    Dim eam_node_tag As New eacEAMTag
                    eam_node_tag.UUID = eam_datarow("UUID").ToString.Trim
                    eam_node_tag.user_tag_ident = eam_datarow("user_tag_ident").ToString.Trim
                    eam_node_tag.serial = eam_datarow("serial").ToString.Trim
                    eam_node_tag.conn_info = eam_datarow("conn_info").ToString.Trim
                    eam_node_tag.user_serial = eam_datarow("user_serial").ToString.Trim
                    eam_node_tag.eam_status = eam_status.normal

                    If eam_datarow("eam_status") IsNot DBNull.Value Then
                        eam_node_tag.eam_status = CType(eam_datarow("eam_status").ToString.Trim(), Integer)
                    End If

                    eam_treenode.Text = eam_node_tag.user_tag_ident

                    'Adding SCMS to EAM Node
                    Dim eamSCMDataRows As DataRow() = eam_on_eac_ds.Tables("q_belmemex_scm_on_eam").Select("eam_uuid='" + eam_datarow.Item("UUID").ToString.Trim + "'")

                    For Each eamSCMDataRow As DataRow In eamSCMDataRows
                        scm_node_tag = New scmTag
                        scm_node_tag.total_eams_linked = eamSCMDataRow.Item("scm_on_eam_count")
                        scm_node_tag.scm_serial_number = eamSCMDataRow.Item("scm_serial_number")

                        Dim scm_detail As DataRow() = eam_on_eac_ds.Tables("q_belmemex_scm").Select("scm_serial_number='" + eamSCMDataRow("scm_serial_number").ToString.Trim + "'")
                        If scm_detail.Length > 0 Then
                            scm_node_tag.scm_model_name = scm_detail(0).Item("scm_model_name").ToString.Trim
                            scm_node_tag.scm_model_number = scm_detail(0).Item("scm_model_number").ToString.Trim
                            scm_node_tag.scm_physical_type = scm_detail(0).Item("scm_physical_type").ToString.Trim
                            scm_node_tag.slot = scm_detail(0).Item("slot").ToString.Trim
                        End If

                        eam_node_tag.scm_list.Add(scm_node_tag)
                    Next

                    eam_treenode.Tag = eam_node_tag
                    ' The image key is the numeric eam_status value, not the severity level used
                    ' by initializeTree.
                    eam_treenode.ImageKey = eam_node_tag.eam_status
                    eam_treenode.SelectedImageKey = eam_node_tag.eam_status
                    eac_agent_treenode.Nodes.Add(eam_treenode)

                Next


                siteTreeNode.Nodes.Add(eac_agent_treenode)

            Next

            eacTV.ExpandAll()

        Catch ex As Exception
            MessageBox.Show(MultiLang.TranslateFormat("There was an issue loading the Controller Tree : {0}", ex.Message), MultiLang.Translate("Tree Error"), MessageBoxButtons.OK)
            Debug.DisplayError(ex, "Load EAC tree ERROR")
        End Try
    End Sub

    ''' <summary>
    ''' Searches by site Tag, then controller UUID, then module UUID. An empty UUID stops the search
    ''' at that level. It returns False with return_node = Nothing when nothing matches. Segment
    ''' nodes are never searched.
    ''' </summary>
    Private Function getTreeNode(site_code As String,
                                 eac_uuid As String,
                                 eam_uuid As String,
                                 ByRef return_node As TreeNode) As Boolean
        Dim result As Boolean = False
        Dim eacEamDataTag As eacEAMTag

        Try
            ' Cleared first so callers get Nothing on a miss, even if an exception is swallowed
            ' below.
            return_node = Nothing

            For Each siteTreeNode As TreeNode In eacTV.Nodes
                If siteTreeNode.Tag = site_code Then
                    If eac_uuid = "" Then
                        return_node = siteTreeNode
                        result = True
                        Exit For
                    Else
                        For Each eacTreeNode As TreeNode In siteTreeNode.Nodes
                            ' A child whose Tag is not an eacEAMTag throws here. The empty Catch
                            ' swallows it and returns the result found so far.
                            eacEamDataTag = eacTreeNode.Tag
                            If eacEamDataTag.UUID = eac_uuid Then
                                If eam_uuid = "" Then
                                    return_node = eacTreeNode
                                    result = True
                                    ' This only leaves the controller loop. The site loop keeps
                                    ' going, but result is already True.
                                    Exit For
                                Else
                                    For Each eamTreeNode As TreeNode In eacTreeNode.Nodes
                                        eacEamDataTag = eamTreeNode.Tag
                                        If eacEamDataTag.UUID = eam_uuid Then
                                            return_node = eamTreeNode
                                            result = True
                                            ' Jumps out of all three loops at once when a module
                                            ' matches.
                                            GoTo selectedNodeFound
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        ' COPS-35 jump label
selectedNodeFound:

        Return result
    End Function

End Class
End Namespace
