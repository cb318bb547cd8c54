' Lets an operator choose which agent groups one agent belongs to, and saves only what changed.
' FormInitialize loads the agent, group and site data, reusing lists cached on ASI when present.
' It then builds one check box per site group on each site the operator may see, plus one per
' global group, and ticks those the agent already holds. Each box's Tag keeps its group row and
' its stored state, so applychanges queues only the boxes whose state moved, into an insert
' template or a removal list. It sends them through pdo, adds any agent-on-site rows the new
' groups need, then reloads the lists and records the new stored states.
Imports System.Windows.Forms
Imports System.Resources

Imports belmemex.util

Namespace belmemex.accountmanager
Public Class FormAgentOnGroup : Inherits clsAccountManagerUtil

#Region "Private Decls"
    ''' <summary>
    ''' One box per group offered. Tag(0) holds the group-on-site row and Tag(1) the stored state, 1
    ''' for member and 0 for not, which applychanges compares against. Slots beyond the boxes built
    ''' stay Nothing.
    ''' </summary>
    Dim _checkBoxesSite As CheckBox()
    Dim _dsAgentGroupList As DataSet
    Dim _dsAgentOnGroupList As DataSet
    ''' <summary>
    ''' Queue of new memberships: datasetEditOrInsert adds rows and applychanges sends them, then
    ''' replaces it with a fresh template after each save.
    ''' </summary>
    Dim _dsAgentOnGroupTemplate As DataSet
    Dim _dsAgentGroupOnSiteList As DataSet
    ''' <summary>
    ''' Queue of memberships to delete. It is a schema-only Clone of the membership list, so it
    ''' starts empty and rows are imported into it.
    ''' </summary>
    Dim _dsRemoveAgentOnGroupList As DataSet
    ''' <summary>
    ''' Filled by getCreateAgentOnSiteList with the site memberships that newly added groups
    ''' require.
    ''' </summary>
    Dim _dsAgentOnSiteTemplate As DataSet
    Dim _dsSiteList As DataSet
    ''' <summary>
    ''' True when the group list has at most one row; only then does getPanelLabel build the group
    ''' label panel.
    ''' </summary>
    Dim _isSingleAgentGroupEdit As Boolean
    Dim _frmSplash As New loadingSplashScreen
    Dim _agentBelongsToEnterpriseGroup As Boolean = False
    ''' <summary>
    ''' org_agent_site of the edited agent, copied into every new membership row and site row.
    ''' </summary>
    Dim _agentOrgSite As String = ""
    Dim _agentUUID As String

#End Region
    Public formid As New clsFormId                              ' Identification record for this instantiation.

    Public Class clsFormId
        Public NoIdentification As Byte             ' This variable is only here so that the compiler will accept a "with" statement for this structure
    End Class

#Region "Class Methods"
    ''' <summary>
    ''' Identifies the edited agent in every filter and new row, so it must be set before
    ''' FormInitialize.
    ''' </summary>
    Public Property agentID() As String
        Get
            Return _agentUUID
        End Get
        Set(value As String)
            _agentUUID = value
        End Set
    End Property

    ''' <summary>
    ''' FormInitialize reloads _dsAgentGroupList from pdo, so a value set here before that call is
    ''' replaced.
    ''' </summary>
    Public WriteOnly Property setdsAgentGroupList() As DataSet
        Set(ByVal value As DataSet)
            _dsAgentGroupList = value
        End Set
    End Property

    ''' <summary>
    ''' Order matters: the lists must be loaded before getPanelLabel reads _isSingleAgentGroupEdit,
    ''' and the boxes must exist before UpdateCheckBoxSite records their stored state. The removal
    ''' list is cloned from the membership list loaded just before.
    ''' </summary>
    Public Sub FormInitialize()
        Try
            _frmSplash.Show()
            ' Lets the splash paint before the data calls block the UI thread.
            Application.DoEvents()
            Dim dsAgentList As DataSet = pdo.getAgentList(, , _agentUUID)
            ' Takes the first row, so an unknown agent throws here and the Catch shows the
            ' message.
            _agentOrgSite = dsAgentList.Tables(0).Rows(0).Item("org_agent_site").ToString
            ' Only the group-on-site list is stored back into ASI when fetched; the membership and
            ' site lists fetched below are kept by this form alone.
            If ASI.dsAgentGroupOnSiteList Is Nothing Then
                _dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList()
                ASI.dsAgentGroupOnSiteList = _dsAgentGroupOnSiteList
            Else
                _dsAgentGroupOnSiteList = ASI.dsAgentGroupOnSiteList
            End If
            _dsAgentGroupList = pdo.getAgentGroupList()

            If ASI.dsAgentOnGroupList Is Nothing Then
                _dsAgentOnGroupList = pdo.getAgentOnGroupList()
            Else
                _dsAgentOnGroupList = ASI.dsAgentOnGroupList
            End If
            If ASI.dsSiteList Is Nothing Then
                _dsSiteList = pdo.getSitesList()
            Else
                _dsSiteList = ASI.dsSiteList
            End If
            _dsAgentOnGroupTemplate = pdo.getAgentOnGroupTemplate()
            If _dsAgentGroupList.Tables("q_belmemex_agent_group_list").Rows.Count <= 1 Then
                _isSingleAgentGroupEdit = True
            End If
            getPanelLabel()
            _dsRemoveAgentOnGroupList = _dsAgentOnGroupList.Clone()
            setIfAgentBelongsToEnterpriseGroup()
            LoadGroupsList()
            AddEventHandlers()
            UpdateCheckBoxSite()
            Me.TopLevel = True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' This runs even when a step above failed; the error is shown, and the form stays
            ' as far as setup got.
            _frmSplash.Close()
            _frmSplash.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Resizes PanelTop so that only the label slot changes, keeping the description height and the
    ''' space below it. Example: PanelTop 120, description 40 and label 30 give bottomHeight 50; a
    ''' 60-high group panel then makes PanelTop 40+60+50=150. Layout errors are swallowed.
    ''' </summary>
    Private Sub getPanelLabel()
        Try

            Dim bottomHeight As Integer = PanelTop.Height - PanelTopDescription.Height - PanelLabel.Height
            Dim topHeight = PanelTopDescription.Height
            Dim groupPanel As Panel = Nothing
            If _isSingleAgentGroupEdit Then groupPanel = BuildAgentGroupLabelPanel(_dsAgentGroupList, LabelTopMessage)
            If groupPanel IsNot Nothing Then
                PanelLabel.Height = groupPanel.Height
                PanelTop.Height = topHeight + groupPanel.Height + bottomHeight
                PanelLabel.Controls.Add(groupPanel)
                groupPanel.Dock = DockStyle.Fill
            Else
                PanelLabel.Height = 0
                PanelTop.Height = topHeight + bottomHeight
            End If
            Dim barPanel As Panel = BuildBarPanel()
            PanelTop.Controls.Add(barPanel)
            barPanel.Dock = DockStyle.Bottom


        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns the active sites, ordered by user_tag_ident, whose groups the form lists. The
    ''' logged-in operator's own sites form a list such as ('X','Y'). Unless the operator has role
    ''' type 0 and global admin, the sites are limited to that list.
    ''' </summary>
    Private Function getSitesAgentIsOn() As DataRow()
        Dim dsAgentOnSiteList As New DataSet
        Dim baseFilter As String = "rstat_type_code='1'"
        Dim filter As String = baseFilter
        Dim dr() As DataRow
        Dim selectedAgentId As String = ""
        Dim sitesFilter As String = ""
        Dim dsAgentOnSiteForCurrentLoginAgent As New DataSet
        Dim listSitesFilter As String = ""

        Try
            selectedAgentId = ASI.agent.agent_uuid
            dsAgentOnSiteForCurrentLoginAgent = pdo.getAgentOnSiteList(, , selectedAgentId)
            dsAgentOnSiteList = pdo.getAgentOnSiteList(, , _agentUUID)
            ' A Nothing list leaves sitesFilter empty, which makes the Select below throw and
            ' sends control to the Catch.
            If dsAgentOnSiteForCurrentLoginAgent IsNot Nothing Then
                sitesFilter = "("
                For i As Integer = 0 To dsAgentOnSiteForCurrentLoginAgent.Tables(0).Rows.Count - 1
                    Dim sitesdr As DataRow = dsAgentOnSiteForCurrentLoginAgent.Tables(0).Rows(i)
                    sitesFilter &= "'" & sitesdr("site_code") & "'"
                    If i < dsAgentOnSiteForCurrentLoginAgent.Tables(0).Rows.Count - 1 Then
                        sitesFilter &= ","
                    End If
                    sitesdr = Nothing
                    Application.DoEvents()
                Next
                sitesFilter &= ")"
            End If
            dr = dsAgentOnSiteList.Tables(0).Select("site_code in " & sitesFilter)
            If dr.Length > 0 Then
                listSitesFilter = "("
                For j = 0 To dr.Length - 1
                    listSitesFilter &= "'" & dr(j)("site_code") & "'"
                    If j < dr.Length - 1 Then
                        listSitesFilter &= ","
                    End If
                    Application.DoEvents()
                Next
                listSitesFilter &= ")"
            End If

            ' Role type 0 with global admin keeps only the base filter, so every active site is
            ' shown.
            If Not (ui.activeSelection().agent.agent_role_type_code = 0 And ASI.hasGlobalAdmin) Then
                filter = filter & " and site_code in " & sitesFilter
            End If

        Catch ex As Exception
            ' On any failure a global admin falls back to all active sites; anyone else keeps the
            ' operator's own sites, or gets none when the operator has none.
            If ui.activeSelection().agent.agent_role_type_code = 0 And ASI.hasGlobalAdmin Then
                filter = baseFilter
            ElseIf sitesFilter.Length > 2 Then
                filter = baseFilter & " and site_code in " & sitesFilter
            Else
                filter = baseFilter & " and site_code is null"
            End If
        Finally
            ' Runs on both paths, so the caller always gets rows chosen by whichever filter stands
            ' at this point.
            dr = _dsSiteList.Tables("site").Select(filter, "user_tag_ident ASC")
        End Try
        Return dr
    End Function

    ''' <summary>
    ''' Sets _agentBelongsToEnterpriseGroup when any stored membership of the agent has group type
    ''' 1, the type that LoadGroupsList puts under globalGroupsList.
    ''' </summary>
    Private Sub setIfAgentBelongsToEnterpriseGroup()
        Dim ar As DataRow() = _dsAgentOnGroupList.Tables("q_belmemex_agent_on_group").Select("agent_uuid='" & _agentUUID & "' and belmemex_agent_group_type_id='1'")
        If ar.Length > 0 Then
            _agentBelongsToEnterpriseGroup = True
        End If
    End Sub

    ''' <summary>
    ''' Builds the boxes in two panels: first each site group (type 0) on each site from
    ''' getSitesAgentIsOn, labelled "site - group", then one box per global group (type 1). Both
    ''' loops share the counter i into _checkBoxesSite, while k positions the global boxes from the
    ''' top of their own panel.
    ''' </summary>
    Private Sub LoadGroupsList()
        Dim eachSiteSetDataRows As DataRow() = getSitesAgentIsOn()
        Dim ara As DataRow() = _dsAgentOnGroupList.Tables("q_belmemex_agent_on_group").Select("agent_uuid='" & _agentUUID & "'")
        ' Sized to the number of group-on-site rows, which bounds the boxes built below; unused
        ' slots stay Nothing.
        _checkBoxesSite = New CheckBox(_dsAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").Rows.Count - 1) {}
        Dim chB As New CheckBox
        ' A hidden box supplies the Graphics used to measure label text; it is disposed after both
        ' loops.
        Dim g As Graphics = chB.CreateGraphics
        Dim i As Integer = 0

        For Each dr As DataRow In eachSiteSetDataRows
            Application.DoEvents()
            Dim agentSetSite As String = dr("site_code")
            Dim agentSetSiteName As String = dr("user_tag_ident")
            Dim ard As DataRow() = _dsAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").Select("site_code='" & agentSetSite & "' and belmemex_agent_group_type_id='0'", "agent_group_name ASC")
            For Each drd As DataRow In ard
                chB = New CheckBox
                chB.ThreeState = False
                chB.CheckState = CheckState.Unchecked
                ' Pre-checks by group id only; UpdateCheckBoxSite later sets the final state by
                ' group and site.
                For Each drDVw As DataRow In ara
                    If drDVw("agent_group_id") = drd("agent_group_id") Then chB.Checked = True
                    Application.DoEvents()
                Next
                chB.Text = agentSetSiteName & " - " & drd("agent_group_name")
                Dim csize As Size = Global.belmemex.util.General.MeasureDisplayStringWidth(g, chB.Text, chB.Font)
                ' Leaves 25 pixels for the box glyph plus 5% slack. Example: a label 200 wide
                ' gives 25+200+10=235.
                chB.Width = 25 + csize.Width + (csize.Width * 0.05)
                chB.Height = 5 + csize.Height
                Dim ffx(1) As Object
                ffx(0) = drd
                ' Two slots: the row now, and the stored state later from UpdateCheckBoxSite.
                chB.Tag = ffx

                siteGroupsList.Controls.Add(chB)
                chB.Left = 10
                chB.Top = i * chB.Height
                _checkBoxesSite(i) = chB
                i += 1
                Application.DoEvents()
            Next


            Application.DoEvents()
        Next
        Dim lastIdx As String = ""
        Dim k As Integer = 0
        ' A global group has one row per site. Sorting by name places rows of one group together
        ' as long as they share a name, so comparing with lastIdx keeps one box per group.
        For Each dr As DataRow In _dsAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").Select("belmemex_agent_group_type_id='1'", "agent_group_name ASC")
            If Not dr("agent_group_id").ToString = lastIdx Then
                chB = New CheckBox
                chB.ThreeState = False
                chB.CheckState = CheckState.Unchecked
                For Each drDVw As DataRow In ara
                    If drDVw("agent_group_id") = dr("agent_group_id") Then chB.Checked = True
                    Application.DoEvents()
                Next

                chB.Text = dr("agent_group_name")
                Dim csize As Size = Global.belmemex.util.General.MeasureDisplayStringWidth(g, chB.Text, chB.Font)
                chB.Width = 25 + csize.Width + (csize.Width * 0.05)
                chB.Height = 5 + csize.Height
                Dim ffx(1) As Object
                ffx(0) = dr
                chB.Tag = ffx

                globalGroupsList.Controls.Add(chB)
                chB.Left = 10
                chB.Top = k * chB.Height
                _checkBoxesSite(i) = chB
                i += 1
                k += 1
                lastIdx = dr("agent_group_id").ToString
            End If

            Application.DoEvents()
        Next
        g.Dispose()
    End Sub

    Private Sub AddEventHandlers()
        Try
            AddHandler ButtonApply.Click, AddressOf buttonApply_Click
            AddHandler ButtonOK.Click, AddressOf buttonOK_Click
            AddHandler ButtonCancel.Click, AddressOf buttonCancel_Click
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets each box to the stored membership for its group and site, and records that state in
    ''' Tag(1), which applychanges compares against. The empty Catch ends the pass at the first box
    ''' that throws.
    ''' </summary>
    Private Sub UpdateCheckBoxSite()
        Try
            For Each box In _checkBoxesSite
                Application.DoEvents()
                Dim agentGroupId As Integer = box.Tag(0).item("agent_group_id")
                Dim agentSetSite As String = box.Tag(0).item("site_code")
                Dim ar As DataRow() = _dsAgentOnGroupList.Tables("q_belmemex_agent_on_group").Select("agent_uuid ='" & _agentUUID & "' AND agent_group_id" & " ='" & agentGroupId & "'  and site_code='" & agentSetSite & "'")
                If ar.Length > 0 Then
                    box.CheckState = CheckState.Checked
                    box.Tag(1) = 1
                Else
                    box.CheckState = CheckState.Unchecked
                    box.Tag(1) = 0
                End If
                Application.DoEvents()
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub buttonApply_Click(sender As Object, e As EventArgs)
        applychanges()
    End Sub

    Private Sub buttonOK_Click(sender As Object, e As EventArgs)
        If applychanges() Then Me.Close() 'apply the changes entered but if there is an error the user will most likely want to change something so don't close the form
    End Sub

    Private Sub buttonCancel_Click(sender As Object, e As EventArgs)

        Me.Close()
    End Sub

    ''' <summary>
    ''' For each queued new membership, adds an agent-on-site row for each site of that group where
    ''' the agent is neither stored nor already queued. A site group (type "0") stops after its
    ''' first site row, while a global group walks all its sites. Example: a global group on sites A
    ''' and B, with the agent already on A, adds one row, for B.
    ''' </summary>
    Private Sub getCreateAgentOnSiteList()
        ' Reads every stored agent-on-site row; the filters below narrow it to this agent.
        Dim exitingAgentOnSiteDS As DataSet = pdo.getAgentOnSiteList()
        _dsAgentOnSiteTemplate = pdo.getAgentOnSiteTemplate()
        For Each groupDataRow As DataRow In _dsAgentOnGroupTemplate.Tables("q_belmemex_agent_on_group").Rows
            Dim agentGroupId As String = groupDataRow("agent_group_id")
            Dim sites As DataRow() = _dsAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").Select("agent_group_id='" & agentGroupId & "'")
            For Each siteDataRow As DataRow In sites
                Dim siteCode As String = siteDataRow("site_code")
                If exitingAgentOnSiteDS.Tables("q_belmemex_agent_on_site_list").Select("agent_uuid='" & _agentUUID & "' AND site_code" & "='" & siteCode & "'").Length = 0 AndAlso _dsAgentOnSiteTemplate.Tables("q_belmemex_agent_on_site_list").Select("agent_uuid='" & _agentUUID & "' AND site_code" & "='" & siteCode & "'").Length = 0 Then
                    Dim T = _dsAgentOnSiteTemplate.Tables("q_belmemex_agent_on_site_list")
                    Dim datarow As DataRow
                    datarow = T.NewRow()
                    datarow("org_agent_site") = _agentOrgSite
                    datarow("agent_uuid") = _agentUUID
                    datarow("site_code") = siteCode
                    T.Rows.Add(datarow)
                End If
                If groupDataRow("belmemex_agent_group_type_id") = "0" Then Exit For
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns True when the save succeeded or nothing changed, and False after an error, so OK
    ''' leaves the form open.
    ''' </summary>
    Private Function applychanges() As Boolean

        Try
            Dim runCreateAgentGroup As Boolean = False
            For Each box In _checkBoxesSite
                Application.DoEvents()
                ' Only boxes whose state differs from the stored state in Tag(1) are queued, so
                ' unchanged boxes send nothing.
                If Not box Is Nothing AndAlso ((box.CheckState = CheckState.Checked And box.Tag(1) <> 1) Or (box.CheckState = CheckState.Unchecked And box.Tag(1) <> 0)) Then
                    Select Case box.CheckState
                        Case CheckState.Unchecked
                            Me.datasetEditOrInsert(box.Tag(0), 0)
                        Case CheckState.Checked
                            Me.datasetEditOrInsert(box.Tag(0), 1)
                    End Select
                End If
                Application.DoEvents()
            Next
            ' Memberships are created before the site rows are worked out, and removals run last.
            If _dsAgentOnGroupTemplate.Tables("q_belmemex_agent_on_group").Rows.Count > 0 Then
                pdo.createAgentOnGroup(_dsAgentOnGroupTemplate, ui.activeSelection.site.site_code)
                getCreateAgentOnSiteList()
                If _dsAgentOnSiteTemplate IsNot Nothing AndAlso _dsAgentOnSiteTemplate.Tables("q_belmemex_agent_on_site_list").Rows.Count > 0 Then
                    pdo.createAgentOnSite(_dsAgentOnSiteTemplate, ui.activeSelection.site.site_code)
                End If
            End If
            If _dsRemoveAgentOnGroupList.Tables("q_belmemex_agent_on_group").Rows.Count > 0 Then
                pdo.removeAgentOnGroup(_dsRemoveAgentOnGroupList)

            End If

            ' With both queues empty nothing was sent, so the reload and refresh are skipped.
            If _dsRemoveAgentOnGroupList.Tables("q_belmemex_agent_on_group").Rows.Count = 0 And _dsAgentOnGroupTemplate.Tables("q_belmemex_agent_on_group").Rows.Count = 0 Then
                Return True
            End If
            ' Reloading empties both queues and UpdateCheckBoxSite resets the stored states, so a
            ' second Apply sends only newer changes.
            _dsAgentOnGroupTemplate = pdo.getAgentOnGroupTemplate()
            ASI.dsAgentOnGroupList = pdo.getAgentOnGroupList()
            _dsAgentOnGroupList = ASI.dsAgentOnGroupList
            _dsRemoveAgentOnGroupList = _dsAgentOnGroupList.Clone()
            UpdateCheckBoxSite()
            ' Asks AccountManager to refresh its "agent" view for this agent.
            Dim acountInterfaceObj = New accountInterfaceObject
            acountInterfaceObj.refreshInterfaceName = "agent"
            acountInterfaceObj.agentID = _agentUUID
            Dim AMAccountManager As AccountManager
            AMAccountManager = New AccountManager
            AMAccountManager.internalMethodInterface("refresh", acountInterfaceObj)
            Return True
        Catch ex As Exception
            ' Stored memberships are reloaded so that the next Apply does not resubmit rows
            ' already saved.
            Try
                _dsAgentOnGroupTemplate = pdo.getAgentOnGroupTemplate()
                ASI.dsAgentOnGroupList = pdo.getAgentOnGroupList()
                _dsAgentOnGroupList = ASI.dsAgentOnGroupList
                _dsRemoveAgentOnGroupList = _dsAgentOnGroupList.Clone()
            Catch
            End Try
            MessageBox.Show(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' is_insert 1 means checked and 0 unchecked. A stored membership is queued for removal only
    ''' when unchecked; a missing one is built from the group list and queued for insert only when
    ''' checked; other combinations do nothing. A group absent from _dsAgentGroupList makes ar(0)
    ''' throw, which applychanges reports.
    ''' </summary>
    Private Sub datasetEditOrInsert(ByVal belmemex_agent_datarow As DataRow, ByVal is_insert As Int16)

        Dim datarow As DataRow, sqlselect As String
        sqlselect = "agent_group_id='" & belmemex_agent_datarow("agent_group_id") & "'"
        Dim ar As DataRow() = _dsAgentOnGroupList.Tables("q_belmemex_agent_on_group").Select(sqlselect & " AND agent_uuid='" & _agentUUID & "'") 'find the group to make sure it wasn't just added

        If ar.Length > 0 Then 'group is in database: remove if not checked
            If is_insert = 0 Then _dsRemoveAgentOnGroupList.Tables("q_belmemex_agent_on_group").ImportRow(ar(0))
        Else 'group is not in database: insert if checked
            If is_insert = 1 Then
                ar = _dsAgentGroupList.Tables("q_belmemex_agent_group_list").Select(sqlselect)
                datarow = _dsAgentOnGroupTemplate.Tables("q_belmemex_agent_on_group").NewRow()
                datarow("agent_group_id") = ar(0)("agent_group_id")
                ' The group list names this column "name"; the membership row stores it as
                ' agent_group_name.
                datarow("agent_group_name") = ar(0)("name")
                datarow("group_description") = ar(0)("group_description")
                datarow("rights") = ar(0)("rights")
                datarow("belmemex_agent_group_type_id") = ar(0)("belmemex_agent_group_type_id")

                datarow("agent_uuid") = _agentUUID
                datarow("org_agent_site") = _agentOrgSite
                _dsAgentOnGroupTemplate.Tables("q_belmemex_agent_on_group").Rows.Add(datarow)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets every built box to the state of the master box; nothing is stored until Apply or OK.
    ''' </summary>
    Private Sub checkAllCB_CheckedChanged(sender As Object, e As EventArgs) Handles checkAllCB.CheckedChanged
        For Each cb As CheckBox In _checkBoxesSite
            If cb IsNot Nothing Then
                cb.Checked = checkAllCB.Checked
            End If
            Application.DoEvents()
        Next
    End Sub

#End Region

End Class

End Namespace
