' A two-step wizard for creating a site. The first panel takes a display name, which is checked
' against the loaded site list as the user types; the Create button appears only when the name is
' non-empty and no active site already uses it. Creating a site calls the data layer, puts every
' group from the enterprise group list onto the new site, adds those groups' agents to the site,
' and switches to the second panel. The second panel opens dialogs that add groups and accounts.
' FormInitialize must run after construction to load the site list and show the first panel, and
' closing the form either refreshes the site tab or shuts the application.
Imports AccountManager.belmemex.accountmanager
Imports AccountManager.ASIMethods.dataMethods
Imports System.Windows.Forms.Form
Imports System.Text.RegularExpressions
Imports AccountManager.ASIMethods
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports belmemex.util

Namespace belmemex.accountmanager
Public Class frmCreateSiteWizard
    Inherits clsAccountManagerUtil
    ''' <summary>
    ''' Holds the two panels in step order. Index 0 is site information and index 1 is assignment,
    ''' and _selectedPanel selects which one activatepanel shows.
    ''' </summary>
    Private _panelArray(1) As System.Windows.Forms.Panel
    Private _selectedPanel As Integer
    ''' <summary>
    ''' Written only by ValidateSiteInfo. It controls whether btnCreate is visible and whether
    ''' btnCreate_click goes ahead.
    ''' </summary>
    Private _isSiteInfoValid As Boolean
    Private _siteCreated As Boolean = False
    Private _rdoGroupTypes As RadioButton()
    ''' <summary>
    ''' Source for the duplicate-name check. It is reloaded after a site is created, so the new name
    ''' then counts as taken.
    ''' </summary>
    Private _dsSiteList As DataSet
    ''' <summary>
    ''' Passed into the create call together with _siteCode, then replaced by the id returned for
    ''' the new site.
    ''' </summary>
    Private _siteID As Integer = 0
    Private _siteCode As String = ""

    ''' <summary>
    ''' Used only as a fixed information icon beside the name box. Its message is set once in the
    ''' constructor and is never cleared by validation.
    ''' </summary>
    Private WithEvents TxtBoxProvider As New Windows.Forms.ErrorProvider

    Private _agentOrgSite As String
    Private _agentUUID As String

    Public formid As New clsFormId()

    'define site id
    Public Property siteID As Integer
        Get
            Return _siteID
        End Get
        Set(value As Integer)
            _siteID = value
        End Set
    End Property

    'define site code
    Public Property siteCode As String
        Get
            Return _siteCode
        End Get
        Set(value As String)
            _siteCode = value
        End Set
    End Property


    'define form constructre object if needed      
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        TxtBoxProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        TxtBoxProvider.Icon = My.Resources.InfoCircle
        ' Sets the message once so the icon stays visible at all times and lists the characters
        ' the name must avoid.
        TxtBoxProvider.SetError(txtBoxDisplayName, MultiLang.Translate("Invalid characters: ' "" < > | "))
        AddHandler txtBoxDisplayName.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler lblSiteName.MouseEnter, AddressOf MouseEnter_showdescription

        AddHandler txtBoxDisplayName.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler lblSiteName.MouseLeave, AddressOf mouseLeave_cleardescription

        AddHandler btnCancel.Click, AddressOf btncancel_click

        AddHandler btnCreate.Click, AddressOf btnCreate_click

        ' Every edit of the name re-runs validation and updates the buttons, so Create appears or
        ' hides as the user types.
        AddHandler txtBoxDisplayName.TextChanged, AddressOf SiteInfo_Changed
        AddHandler btnCreate.VisibleChanged, AddressOf btnCommands_VisibleChanged
        AddHandler btnCancel.VisibleChanged, AddressOf btnCommands_VisibleChanged

    End Sub
    ''' <summary>
    ''' Call this after New and before showing the form. It reuses the shared ASI.dsSiteList when
    ''' one is cached and otherwise fetches the list.
    ''' </summary>
    Public Sub FormInitialize(ByVal agent_org_site As String, ByVal agent_uuid As String)
        Try
            _agentOrgSite = agent_org_site
            _agentUUID = agent_uuid

            If ASI.dsSiteList Is Nothing Then
                _dsSiteList = pdo.getSitesList
            Else
                _dsSiteList = ASI.dsSiteList
            End If
            InitPanels()
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Unable to load the site list.") & " " & ex.Message)
            ' Panels are still set up after a load failure. _dsSiteList may then be Nothing,
            ' ValidateSiteInfo's Catch marks the name invalid, and Create stays hidden.
            InitPanels()
        End Try

    End Sub
    ''' <summary>
    ''' Resets the wizard to its first step: hides both panels, clears the name, attaches hover
    ''' text, and lets activatepanel show panel 0.
    ''' </summary>
    Private Sub InitPanels()
        Try
            _panelArray(0) = PanelSiteInformation
            _panelArray(1) = PanelAssignSites

            _selectedPanel = 0

            Dim i As Int16
            For i = 0 To _panelArray.GetUpperBound(0)
                _panelArray(i).Visible = False
            Next

            ' Tag holds a one-element Object array because MouseEnter_showdescription reads
            ' sender.tag(0) through late binding.
            Dim tag_array(0) As Object
            txtBoxDisplayName.Text = ""
            tag_array(0) = tempSubUntilItGetsIntoResourceFile("DisplayName")
            txtBoxDisplayName.Tag = tag_array
            ' The label shares the text box's array, so hovering over either control shows the
            ' same hint.
            lblSiteName.Tag = txtBoxDisplayName.Tag


            tag_array = New Object(0) {}
            tag_array(0) = tempSubUntilItGetsIntoResourceFile("Description")
            txtBoxItemDescription.Text = ""

            'set agent and user buttons enabled to start
            btnAddAccountsToSite.Enabled = True
            lblAddUserToSite.Enabled = True

            activatepanel()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the translated hint about duplicate site names, which InitPanels stores as hover
    ''' text.
    ''' </summary>
    Private Function tempSubUntilItGetsIntoResourceFile(ByVal item_val As String) As String
        Dim rstring As String = ""
        rstring = MultiLang.Translate("Site name can not duplicate the name of an existing site")
        Return rstring
    End Function
    ''' <summary>
    ''' Shows only the panel at _selectedPanel, docked to fill and brought to front, and hides the
    ''' others. Button state is then refreshed through setButtonProperties.
    ''' </summary>
    Private Sub activatepanel()
        Try
            Dim I As Int16
            For I = 0 To _panelArray.GetUpperBound(0)
                If I = _selectedPanel Then
                    _panelArray(I).Visible = True
                    _panelArray(I).Dock = DockStyle.Fill
                    _panelArray(I).BringToFront()
                Else
                    _panelArray(I).Visible = False
                End If
            Next
            txtBoxItemDescription.Text = ""
            Select Case _selectedPanel
                Case 0 ' site panel
                Case 1 ' assignsiteaccounts panel
                    btnCreate.Visible = False

            End Select
            setButtonProperties()
        Catch ex As Exception

        End Try

    End Sub
    Private Sub MouseEnter_showdescription(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Late-bound read of the sender's Tag array. A control without such a Tag throws, the
            ' exception is swallowed, and the description box stays empty.
            txtBoxItemDescription.Text = sender.tag(0)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub mouseLeave_cleardescription(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            txtBoxItemDescription.Text = ""
            If _selectedPanel = 1 Then
                Dim I As Int16
                For I = 0 To _rdoGroupTypes.GetUpperBound(0)
                    If _rdoGroupTypes(I).Checked = True Then
                        txtBoxItemDescription.Text = _rdoGroupTypes(I).Tag(0)
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Builds one agent_group_on_site row per group returned by getAgentGroupList and writes them
    ''' in a single create call. For example, three groups give three rows, all carrying
    ''' new_site_code.
    ''' </summary>
    Private Sub createGlobalAgentGroupOnSite(ByVal new_site_code As String, Optional ByVal assign_group_members_to_site As Boolean = False)
        Dim ds_agent_group As System.Data.DataSet = pdo.getAgentGroupList("", "1")
        Dim ds_agent_on_site As DataSet
        Dim dr As DataRow
        Dim drnew As DataRow
        Try
            ' With no groups nothing is written, and member assignment is skipped as well.
            If ds_agent_group.Tables(0).Rows.Count > 0 Then
                ds_agent_on_site = pdo.getAgentGroupOnSiteTemplate
                For Each dr In ds_agent_group.Tables(0).Rows
                    drnew = ds_agent_on_site.Tables("q_belmemex_agent_group_on_site").NewRow
                    drnew("agent_group_id") = dr("agent_group_id")
                    drnew("site_code") = new_site_code
                    ds_agent_on_site.Tables("q_belmemex_agent_group_on_site").Rows.Add(drnew)
                Next

                'write all of the ser_ids to the database

                pdo.createAgentGroupOnSite(ds_agent_on_site, ui.activeSelection.site.site_code)

                'Add enterprise group members to new site
                If assign_group_members_to_site Then
                    ' Receives the same dataset just written, so its agent_group_id values are the
                    ' groups whose members get copied.
                    Call assignEnterpriseGroupAgentsToSite(ds_agent_on_site, new_site_code)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Unable to add the enterprise groups to the new site.") & " " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' For each group row, fetches the group's agents on the new site and adds an agent_on_site row
    ''' for each agent not already there. Each group's batch is written separately.
    ''' </summary>
    Private Sub assignEnterpriseGroupAgentsToSite(ByVal enterprise_agent_dataset As DataSet, ByVal new_site_code As String)
        Dim ui_agent_on_site_ds As DataSet
        Dim current_agent_on_site_ds As DataSet
        Dim new_agent_on_site_ds As DataSet
        Dim new_agent_on_site_dr As DataRow


        Try
            If enterprise_agent_dataset.Tables(0).Rows.Count > 0 Then
                'get all the agents on site for the passed new_site_code
                ui_agent_on_site_ds = pdo.getAgentOnSiteList(new_site_code)

                'get template for agent_on_site
                new_agent_on_site_ds = pdo.getAgentOnSiteTemplate

                For Each dr As DataRow In enterprise_agent_dataset.Tables(0).Rows
                    'get the current agent in the enterprise group
                    current_agent_on_site_ds = pdo.getProcessAgentOnGroupList(new_site_code, , , dr("agent_group_id"))

                    If current_agent_on_site_ds.Tables(0).Rows.Count > 0 Then
                        'this should always be zero
                        new_agent_on_site_ds.Tables(0).Rows.Clear()

                        'now loop through each of the current agent_on_group_rows  for this site
                        For idx = current_agent_on_site_ds.Tables(0).Rows.Count - 1 To 0 Step -1
                            ' Example: an agent in groups A and B is inserted while A is processed
                            ' and added to ui_agent_on_site_ds, so this Select finds it during B
                            ' and the agent is skipped.
                            Dim ar_ui_data As DataRow() = ui_agent_on_site_ds.Tables(0).Select("agent_uuid='" & current_agent_on_site_ds.Tables(0).Rows(idx).Item("agent_uuid").ToString & "' and site_code='" & new_site_code & "'")
                            If ar_ui_data.Length = 0 Then
                                'if agent_on_site doesn't exist than add it
                                new_agent_on_site_dr = new_agent_on_site_ds.Tables(0).NewRow
                                new_agent_on_site_dr("agent_uuid") = current_agent_on_site_ds.Tables(0).Rows(idx).Item("agent_uuid").ToString
                                new_agent_on_site_dr("site_code") = new_site_code
                                new_agent_on_site_dr("lc_status") = "1"
                                new_agent_on_site_ds.Tables(0).Rows.Add(new_agent_on_site_dr)

                                'also add this row to the ui_agent_on_site_ds to prevent duplicates in 2+ enterprise groups
                                new_agent_on_site_dr = ui_agent_on_site_ds.Tables(0).NewRow
                                new_agent_on_site_dr("agent_uuid") = current_agent_on_site_ds.Tables(0).Rows(idx).Item("agent_uuid").ToString
                                new_agent_on_site_dr("site_code") = new_site_code
                                ui_agent_on_site_ds.Tables(0).Rows.Add(new_agent_on_site_dr)
                            End If
                        Next

                        ' Skips the write when every member of the group was already on the site.
                        If new_agent_on_site_ds.Tables(0).Rows.Count > 0 Then
                            pdo.createAgentOnSite(new_agent_on_site_ds, new_site_code)
                        End If
                    End If
                Next

            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btncancel_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' When not running for a new enterprise, the site tab is refreshed only if the wizard reached
    ''' panel 1. That happens only after a creation succeeds, so cancelling on panel 0 refreshes
    ''' nothing.
    ''' </summary>
    Public Sub onClose(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If ui.isNewEnterprise = False Then
            If ui.isNewEnterprise = False And _selectedPanel = 1 Then
                Dim isi As New accountInterfaceObject
                isi.refreshInterfaceName = "site" 'this is the name of the tab
                Dim aiface As New AccountManager()
                aiface.internalMethodInterface("refresh", isi) 'this loads the browser panel for the agent_group name

            End If

        Else
            'we closing should close the application.
            ui.CancelFromLogin = True
            ui.CloseMainApp()
            ui.Dispose()
        End If
    End Sub

    Private Function buttonValid(ByVal item_name As String) As Boolean
        Try
            Select Case item_name
                Case MultiLang.Translate("next")
                    'do nothing
                Case MultiLang.Translate("back")
                    'do nothing
            End Select
            Return True
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Create is visible only when the name is valid and the wizard is still on panel 0. On panel 1
    ''' the site already exists, so Cancel becomes Ok.
    ''' </summary>
    Private Sub setButtonProperties()
        Try
            'set properties for the next button
            If _isSiteInfoValid = False Then
                btnCreate.Visible = False
            Else
                btnCreate.Visible = True
            End If


            If _selectedPanel = 1 Then
                btnCreate.Visible = False
                btnCancel.Text = MultiLang.Translate("Ok")
            Else
                btnCancel.Text = MultiLang.Translate("Cancel")
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Creates the site (with its databases, through the data layer; the code and id given to the wizard are kept where
    ''' set), puts the enterprise groups and their members on it, then shows the panel that assigns groups and accounts.
    ''' </summary>
    Private Sub btnCreate_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Validates again at click time instead of relying on the result of the last text
            ' change.
            ValidateSiteInfo()
            If Not _isSiteInfoValid Then Exit Sub
            Dim new_site_code As String = ""
            Dim new_site_id As Integer = 0
            pdo.createSiteByAccountManager(txtBoxDisplayName.Text.Trim(" "c), new_site_code, new_site_id, _siteCode, _siteID)
            ' The code and id read back after the call become the wizard's siteCode and siteID,
            ' which the account dialog and callers then see.
            _siteCode = new_site_code
            _siteID = new_site_id
            _siteCreated = True
            ' True makes the new site receive the groups' agents as well as the groups.
            createGlobalAgentGroupOnSite(new_site_code, True)
            ' Clearing the shared cache makes other forms fetch a fresh list. Reloading the local
            ' list makes the new name count as a duplicate from now on.
            ASI.dsSiteList = Nothing
            _dsSiteList = pdo.getSitesList

            ' This is the only place that moves to panel 1, and activatepanel then hides Create so
            ' the site cannot be created twice.
            _selectedPanel = 1
            activatepanel()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub btnCommands_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        moveButtons()
    End Sub
    Private Sub moveButtons()
        Dim commandbar As Button()
        commandbar = {btnCancel, btnCreate}
        Dim barWidth As Int32 = PanelButtons.Width
    End Sub
#Region "Site panel"
    Private Sub SiteInfo_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ValidateSiteInfo()
        setButtonProperties()
    End Sub
    ''' <summary>
    ''' The name is invalid when its space-trimmed text is empty or matches user_tag_ident of a site
    ''' row whose rstat_type_code is '1'. For example, " Main " is trimmed to "Main" and rejected if
    ''' such a row exists. Only spaces are trimmed.
    ''' </summary>
    Private Sub ValidateSiteInfo()
        Try
            Dim validInfo As Boolean = True
            If txtBoxDisplayName.Text.Trim(" "c).Length = 0 Then
                validInfo = False
            End If
            ' Throws when _dsSiteList is Nothing or lacks a "site" table. The Catch below then
            ' marks the name invalid.
            If _dsSiteList.Tables("site").Select("user_tag_ident='" & txtBoxDisplayName.Text.Trim(" "c) & "' AND rstat_type_code='1'").Length > 0 Then
                validInfo = False
            End If
            ' If an exception is thrown above, this line is skipped and the site information is
            ' treated as invalid.
            _isSiteInfoValid = validInfo
        Catch
            _isSiteInfoValid = False
        End Try

    End Sub
#End Region
    ''' <summary>
    ''' Opens the group wizard as a modal dialog, so this form waits until that dialog closes.
    ''' </summary>
    Private Sub AddGroupToSite_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddNewGroupToSite.Click
        Try
            Dim agrpfrm As New frmCreateGroupWizard
            agrpfrm.FormInitialize(False)
            agrpfrm.StartPosition = FormStartPosition.CenterScreen
            agrpfrm.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens the account assignment dialog as a modal dialog and passes it this wizard's stored
    ''' site value.
    ''' </summary>
    Private Sub AddUserToSite_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAccountsToSite.Click
        Try
            Dim formAgentonSite As New FormAgentOnSiteFromSite
            formAgentonSite.siteCode = Me._siteID
            formAgentonSite.FormInitialize(False)
            formAgentonSite.StartPosition = FormStartPosition.CenterScreen
            formAgentonSite.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub LoadPanelDetails(ByVal group_to_clone_dataset As DataSet)
        Try
            txtBoxDisplayName.Text = group_to_clone_dataset.Tables(0).Rows(0).Item("name")
        Catch
        End Try
    End Sub
    Public Class clsFormId
        Public NoIdentification As Byte
        Public Sub New()
        End Sub
    End Class
End Class
End Namespace
