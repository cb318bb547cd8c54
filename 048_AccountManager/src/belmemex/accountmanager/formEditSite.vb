' An edit form for one site. It loads the site list, finds the site's display name by its code,
' and fills a name box and a panel of radio buttons built from the agent group type list.
' setdsAgentGroup must be set before FormInitialize, because the group type panel reads the first
' row of that dataset. Editing the name runs validation, which turns Apply on or off; Apply and OK
' reject empty or already used names, then EditSite saves the row, reloads the list and asks
' AccountManager to refresh the site view. Most handlers end in empty Catch blocks, so a failure
' leaves the form as it was.
Imports belmemex.util
Imports System.DirectoryServices
Imports System.Data.SqlClient
Namespace belmemex.accountmanager
Partial Public Class formEditSite
    Inherits clsAccountManagerUtil
    ''' <summary>
    ''' Holds the agent_group_id copied from the first group row when setdsAgentGroup is assigned.
    ''' </summary>
    Public formid As New clsFormId
#Region "      Form Declarations - variables, enums, datasets, etc.. "
    ''' <summary>
    ''' Index of the current tab: 0 shows the description panel, 1 also shows the checked group
    ''' type's description, and 2 hides the panel.
    ''' </summary>
    Private _selectedTab As Integer
    ''' <summary>
    ''' _isLoaded stays False while FormInitialize builds the panels, so radio CheckedChanged events
    ''' raised during setup are ignored.
    ''' </summary>
    Private _isSiteInfoValid, _isAccountInfoChanged, _isAccountTypeChanged, _isLoaded As Boolean
    ''' <summary>
    ''' Rebuilt by LoadGroupRoleTypes. Each button's Tag is {description, group type DataRow, the
    ''' group's current type id}, and the last slot is filled by LoadPanelGroupTypes.
    ''' </summary>
    Private _rdoGroupTypes() As RadioButton
    Private _dsAgentGroup, _dsAgentGroupTypeList, _dsSiteList, _dsSiteTemplate As DataSet
    Private _siteName As String
    ''' <summary>
    ''' When this is still empty at FormInitialize, the site code from ASI.sSiteCode is used
    ''' instead.
    ''' </summary>
    Private _siteCode As String = ""
    ''' <summary>
    ''' Used as a permanent info icon beside the name box, not as a validation result. It never
    ''' blinks and its text is set once in the constructor.
    ''' </summary>
    Private WithEvents TxtBoxProvider As New ErrorProvider
    Public Class clsFormId
        Public groupid As String
    End Class
    Public Sub New()
        InitializeComponent()
        TxtBoxProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink
        TxtBoxProvider.Icon = My.Resources.InfoCircle
        TxtBoxProvider.SetError(txtBoxDisplayName, MultiLang.Translate("Invalid characters: ' "" < > | "))
        AddHandler txtBoxDisplayName.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler lblSiteName.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler txtBoxDisplayName.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler lblSiteName.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler btnOK.Click, AddressOf btnok_click
        AddHandler btnApply.Click, AddressOf btnapply_click
        AddHandler btnCancel.Click, AddressOf btncancel_click
        AddHandler txtBoxDisplayName.TextChanged, AddressOf SiteInfo_Changed
        AddHandler btnAddAccounts.Click, AddressOf AddUserToSite_click
        AddHandler btnAddGroups.Click, AddressOf AddGroupToSite_click
        AddHandler txtBoxDisplayName.TextChanged, AddressOf SiteInfo_Changed
        AddHandler TabControl1.SelectedIndexChanged, AddressOf tabcontrol_SelectedIndexchanged
    End Sub
    ''' <summary>
    ''' Write-only, and must be assigned before FormInitialize. An empty q_belmemex_agent_group_list
    ''' table makes the Rows(0) lookup throw here.
    ''' </summary>
    Public WriteOnly Property setdsAgentGroup() As DataSet
        Set(ByVal value As DataSet)
            _dsAgentGroup = value
            formid.groupid = _dsAgentGroup.Tables("q_belmemex_agent_group_list").Rows(0)("agent_group_id")
        End Set
    End Property
    ''' <summary>
    ''' Callers may set this before FormInitialize to choose the site. The Closing handler also uses
    ''' it to find this form in clsFormRef.frmeditSite.
    ''' </summary>
    Public Property siteCode() As String
        Get
            Return _siteCode
        End Get
        Set(ByVal value As String)
            _siteCode = value
        End Set
    End Property

    Public Sub FormInitialize()
        Try
            _isLoaded = False

            ' Reuses the cached site list when one exists, and only queries pdo otherwise.
            If ASI.dsSiteList Is Nothing Then
                _dsSiteList = pdo.getSitesList()
            Else
                _dsSiteList = ASI.dsSiteList
            End If
            If _siteCode = "" Then
                _siteCode = ASI.sSiteCode
            End If
            ' The site code is placed between quotes in a DataTable filter. If no site row
            ' matches, (0) throws, and the empty Catch leaves the form partly filled with
            ' _isLoaded still False.
            _siteName = _dsSiteList.Tables("site").Select("site_code='" & _siteCode & "'")(0)("user_tag_ident")
            InitPanels()
            ' Both conditions are evaluated, because And does not short-circuit. The name box is
            ' locked only when the agent's role type code is 1 and ASI reports global admin.
            If ui.activeselection.agent.agent_role_type_code = 1 And ASI.hasGlobalAdmin Then
                txtBoxDisplayName.Enabled = False
            End If
            _isLoaded = True
            Me.TopLevel = True
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs after a successful save. It rebuilds both panels from the refreshed data, clears the
    ''' change flags, and re-applies the Apply button state.
    ''' </summary>
    Private Sub FormReload()
        LoadPanelDetails()
        LoadPanelGroupTypes()
        _isAccountTypeChanged = False
        _isAccountInfoChanged = False
        setButtonProperties()
    End Sub
#End Region
#Region "       Initialize Panels "
    ''' <summary>
    ''' Setting the name box to _siteName fires TextChanged. ValidateSiteInfo rejects a name equal
    ''' to _siteName, so Apply stays off until the user types a different name.
    ''' </summary>
    Private Sub InitPanels()
        Try
            LoadPanelDetails()
            LoadPanelGroupTypes()

            _selectedTab = 0
            btnApply.Enabled = False
            btnAddAccounts.Enabled = True
            btnAddGroups.Enabled = True
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills the name box and stores a one-element Tag array holding its hover description. The
    ''' label shares the same array, so hovering either control shows the same text.
    ''' </summary>
    Private Sub LoadPanelDetails()
        Try
            Dim tag_(0) As Object
            txtBoxDisplayName.Text = _siteName
            tag_(0) = tempSubUntilItGetsIntoResourceFile("DisplayName")
            txtBoxDisplayName.Tag = tag_
            lblSiteName.Tag = txtBoxDisplayName.Tag 'Save this in case the group name changes

            tag_ = New Object() {tempSubUntilItGetsIntoResourceFile("Description")}
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Example: if the group's type id is 2 and the list has rows with ids 1 and 2, the second
    ''' button is checked. Every button also keeps 2 in Tag(2), which AccountTypeChanged later
    ''' compares against.
    ''' </summary>
    Private Sub LoadPanelGroupTypes()
        Try
            LoadGroupRoleTypes()
            Dim grouprow As DataRow
            grouprow = _dsAgentGroup.Tables("q_belmemex_agent_group_list").Rows(0)
            Dim group As RadioButton
            For Each group In _rdoGroupTypes
                group.Tag(2) = grouprow("belmemex_agent_group_type_id")
                If grouprow("belmemex_agent_group_type_id") = group.Tag(1)("belmemex_agent_group_type_id") Then
                    group.Checked = True
                Else
                    group.Checked = False
                End If
            Next
            grouprow = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds two fixed Global and Local buttons with a two-slot Tag {description, index}. It
    ''' writes into slots 0 and 1 of the existing _rdoGroupTypes array, so that array must already
    ''' hold at least two elements.
    ''' </summary>
    Private Sub LoadGroupTypes()
        Try
            For i As Integer = 0 To 1
                Dim rdoButton As New RadioButton
                Dim DescTxt As String = ""
                If i = 0 Then
                    DescTxt = MultiLang.Translate("Global group initially adds this group to all sites.  You can remove this group from any site you wish on a site by site basis")
                    rdoButton.Text = MultiLang.Translate("Global Group")
                ElseIf i = 1 Then
                    DescTxt = MultiLang.Translate("Local group initially adds this group to the selected site.  You can add or remove this group from any site you wish on a site by site basis")
                    rdoButton.Text = MultiLang.Translate("Local Group")
                End If
                rdoButton.Tag = New Object() {DescTxt, i}
                PanelGroupTypes.Controls.Add(rdoButton)
                rdoButton.Left = 55
                ' Stacks the buttons downward from 60 pixels: button 1 sits one button height
                ' below button 0.
                rdoButton.Top = 60 + i * rdoButton.Height
                _rdoGroupTypes(i) = rdoButton
            Next


            For intLoop As Integer = 0 To _rdoGroupTypes.GetUpperBound(0)
                AddHandler _rdoGroupTypes(intLoop).CheckedChanged, AddressOf rdoButton_GroupTypes_checkedChanged
                AddHandler _rdoGroupTypes(intLoop).MouseLeave, AddressOf mouseLeave_cleardescription
                AddHandler _rdoGroupTypes(intLoop).MouseEnter, AddressOf MouseEnter_showdescription
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fetches the site template dataset and appends one row with fixed codes and the typed name.
    ''' AcceptChanges then marks that row as unchanged rather than added.
    ''' </summary>
    Private Sub FillSiteTemplate()
        Try
            _dsSiteTemplate = pdo.getsitetemplate()
            Dim editedsiteRow As DataRow = Me._dsSiteTemplate.Tables("q_belmemex_site_tmp").NewRow
            editedsiteRow("enterprise_id") = ui.licensing.EnterpriseID
            editedsiteRow("st_db_site") = ""
            editedsiteRow("st_db_id") = "2"
            editedsiteRow("st_type_code") = "2"
            editedsiteRow("name") = txtBoxDisplayName.Text
            editedsiteRow("rstat_type_code") = "1"
            editedsiteRow("lc_isPending") = "0"
            _dsSiteTemplate.Tables("q_belmemex_site_tmp").Rows.Add(editedsiteRow)
            _dsSiteTemplate.AcceptChanges()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clears the name box and sets a two-slot Tag whose second slot is left empty. The label
    ''' shares that array.
    ''' </summary>
    Private Sub LoadDescriptions()
        Try
            Dim tag_(1) As Object
            txtBoxDisplayName.Text = ""
            tag_(0) = tempSubUntilItGetsIntoResourceFile("DisplayName")
            txtBoxDisplayName.Tag = tag_
            lblSiteName.Tag = txtBoxDisplayName.Tag 'Save this in case the group name changes
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Disposing the old buttons also removes them from PanelGroupTypes. Select("") returns every
    ''' row, so the array is resized to one button per group type; an empty list gives zero buttons.
    ''' </summary>
    Private Sub LoadGroupRoleTypes()
        Try
            If Not _rdoGroupTypes Is Nothing Then
                Dim rdoButton As RadioButton
                For Each rdoButton In _rdoGroupTypes
                    rdoButton.Dispose()
                Next
            End If
            _dsAgentGroupTypeList = pdo.getAgentGroupTypeList()
            Dim rowGroupRoleTypes() As DataRow = _dsAgentGroupTypeList.Tables("q_belmemex_agent_group_type_list").Select("")
            ReDim _rdoGroupTypes(rowGroupRoleTypes.GetUpperBound(0))
            For intLoop As Short = 0 To CType(rowGroupRoleTypes.GetUpperBound(0), Short)
                Dim rdoButton As New RadioButton
                rdoButton.Text = rowGroupRoleTypes(intLoop)("agent_group_type_name")
                ' tempSubUntilItGetsIntoResourceFile returns text only for "DisplayName", so
                ' looking up a type id here yields an empty description.
                rdoButton.Tag = New Object() {tempSubUntilItGetsIntoResourceFile(CStr(rowGroupRoleTypes(intLoop)("belmemex_agent_group_type_id"))), rowGroupRoleTypes(intLoop), Nothing}
                PanelGroupTypes.Controls.Add(rdoButton)
                rdoButton.Left = 55
                ' Example: the third row (intLoop = 2) is placed at 60 + 2 × the button height.
                rdoButton.Top = 60 + intLoop * rdoButton.Height
                _rdoGroupTypes(intLoop) = rdoButton
            Next
            For intLoop As Short = 0 To _rdoGroupTypes.GetUpperBound(0)
                AddHandler _rdoGroupTypes(intLoop).CheckedChanged, AddressOf rdoButton_GroupTypes_checkedChanged
                AddHandler _rdoGroupTypes(intLoop).MouseLeave, AddressOf mouseLeave_cleardescription
                AddHandler _rdoGroupTypes(intLoop).MouseEnter, AddressOf MouseEnter_showdescription
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns translated text only for the key "DisplayName"; any other key gives an empty string.
    ''' </summary>
    Private Function tempSubUntilItGetsIntoResourceFile(ByVal item As String) As String
        Dim returnText As String = ""
        Select Case item
            Case "DisplayName"
                returnText = MultiLang.Translate("Appears wherever the site information is displayed.")
        End Select
        Return returnText
    End Function
    ''' <summary>
    ''' Called on a tab switch. It clears the description box, then on tab 1 shows the description
    ''' of whichever group type is checked.
    ''' </summary>
    Private Sub activatepanel()
        Try
            txtBoxItemDescription.Text = ""
            Select Case _selectedTab
                Case 0
                    PanelItemDescriptions.Visible = True
                Case 1
                    PanelItemDescriptions.Visible = True
                    Dim ctr As Int16
                    For ctr = 0 To _rdoGroupTypes.GetUpperBound(0)
                        If _rdoGroupTypes(ctr).Checked Then
                            txtBoxItemDescription.Text = _rdoGroupTypes(ctr).Tag(0)
                        End If
                    Next
                Case 2
                    PanelItemDescriptions.Visible = False
            End Select
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "       Form Events "
    ''' <summary>
    ''' The Tag is read through late binding. A sender whose Tag is not an array throws, and the
    ''' Catch ignores it.
    ''' </summary>
    Private Sub MouseEnter_showdescription(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            txtBoxItemDescription.Text = sender.tag(0)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' On tab 1, leaving a control restores the checked group type's description instead of leaving
    ''' the box blank.
    ''' </summary>
    Private Sub mouseLeave_cleardescription(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            txtBoxItemDescription.Text = ""
            If _selectedTab = 1 Then
                Dim ctr As Int16
                For ctr = 0 To _rdoGroupTypes.GetUpperBound(0)
                    If _rdoGroupTypes(ctr).Checked Then
                        txtBoxItemDescription.Text = _rdoGroupTypes(ctr).Tag(0)
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' If Apply is disabled (no valid new name pending), OK just closes without saving. If EditSite
    ''' rethrows, the Catch swallows it and Close is skipped, so the form stays open.
    ''' </summary>
    Private Sub btnok_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Trim(" ") removes spaces only, not tabs or other whitespace; the same trimming is
            ' used in every name check.
            If Not stringSanitizer.IsValidString(txtBoxDisplayName.Text.Trim(" ")) Then
                MessageBox.Show(MultiLang.Translate("Name entry is invalid"), MultiLang.Translate("Invalid entry"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Return
            End If
            If Not btnApply.Enabled Then
            Else
                If Not checkForDuplicateSiteID() Then Return
                EditSite()
            End If
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnapply_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not checkForDuplicateSiteID() Then Return
            EditSite()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clone copies the schema without rows, so editDS ends up holding only the one edited site
    ''' row. The copy by column index relies on the clone keeping the original column order.
    ''' </summary>
    Private Sub EditSite()
        Try
            Dim editDS As DataSet = _dsSiteList.Clone()
            Dim originalSiteRow As DataRow = _dsSiteList.Tables("site").Select("site_code='" & _siteCode & "'")(0)
            Dim editedSiteRow As DataRow = editDS.Tables("site").NewRow

            For intLoop As Integer = 0 To editDS.Tables("site").Columns.Count - 1
                editedSiteRow(intLoop) = originalSiteRow(intLoop)
            Next

            editedSiteRow("user_tag_ident") = txtBoxDisplayName.Text.Trim(" ")

            editDS.Tables("site").Rows.Add(editedSiteRow)

            If pdo.editSite(editDS, ui.activeSelection.site.site_code) = True Then

                Me._dsSiteList = pdo.getSitesList()
                _siteName = editedSiteRow("user_tag_ident")
                FormReload()

                ' After a successful save, asks AccountManager to refresh the "site" view, using
                ' the site_id of the single row that was sent.
                Dim aio As New accountInterfaceObject()

                aio.refreshInterfaceName = "site"
                'Get the new site ID if there is one
                aio.siteID = editDS.Tables("site").Rows(0)("site_id")

                Dim am As New AccountManager()

                am.internalMethodInterface("refresh", aio)
            End If
        Catch ex As Exception
            ' The error is shown and then rethrown. Both callers catch it silently, so this
            ' message box is the user's only feedback.
            MessageBox.Show(MultiLang.Translate("The site could not be saved.") & StringUtil.NewLine(2) & ex.Message, "", MessageBoxButtons.OK)
            Throw
        End Try
    End Sub
    Private Sub btncancel_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Apply simply follows _isSiteInfoValid, which ValidateSiteInfo sets.
    ''' </summary>
    Private Sub setButtonProperties()
        Try
            If Not _isSiteInfoValid Then
                btnApply.Enabled = False
            Else
                btnApply.Visible = True
                btnApply.Enabled = True
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub SiteInfo_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ValidateSiteInfo()
        setButtonProperties()
    End Sub
    ''' <summary>
    ''' A name is invalid when it is empty after trimming, already used as any site's
    ''' user_tag_ident, or the same as the current name. Example: current "North" and typed "North "
    ''' trims to "North", so it is invalid. A single quote breaks the filter expression, and the
    ''' Catch then marks the name invalid.
    ''' </summary>
    Private Sub ValidateSiteInfo()
        Try
            Dim isValid As Boolean = True
            If txtBoxDisplayName.Text.Trim(" ").Length = 0 Then isValid = False
            If _dsSiteList.Tables("site").Select("user_tag_ident='" & txtBoxDisplayName.Text.Trim(" ") & "'").Length > 0 Or _siteName = txtBoxDisplayName.Text.Trim(" ") Then isValid = False
            _isSiteInfoValid = isValid
        Catch ex As Exception
            _isSiteInfoValid = False
        End Try
    End Sub
    ''' <summary>
    ''' Ignored during FormInitialize. After load it recomputes _isAccountTypeChanged and refreshes
    ''' the Apply button.
    ''' </summary>
    Private Sub rdoButton_GroupTypes_checkedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not _isLoaded Then Return
            AccountTypeChanged()
            setButtonProperties()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns True only for a non-empty name that no site uses, and shows a message otherwise. An
    ''' exception falls out of the Catch without a Return, so the result is False and both callers
    ''' skip the save.
    ''' </summary>
    Private Function checkForDuplicateSiteID() As Boolean
        Try
            If _dsSiteList.Tables("site").Select("user_tag_ident='" & txtBoxDisplayName.Text.Trim(" ") & "'").Length > 0 Or "" = txtBoxDisplayName.Text.Trim(" ") Then
                Dim strmsg As String = MultiLang.Translate("Sorry, the site name that you have chosen is already in use. ")
                If txtBoxDisplayName.Text.Trim(" ") = "" Then strmsg = MultiLang.Translate("Site name can not be empty. ")
                strmsg += StringUtil.NewLine(2) & MultiLang.Translate("Click OK to choose another name.")
                MessageBox.Show(strmsg, "", MessageBoxButtons.OK)
                Return False
            Else
                Return True
            End If
        Catch ex As Exception

        End Try

    End Function
    Private Sub AddGroupToSite_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim frmAddGroupToSite As New frmCreateGroupWizard
            frmAddGroupToSite.FormInitialize(False)
            frmAddGroupToSite.StartPosition = FormStartPosition.CenterScreen
            frmAddGroupToSite.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The child form is given this site's code and shown modally, so this form waits until it
    ''' closes.
    ''' </summary>
    Private Sub AddUserToSite_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim frmAdduserToSite As New FormAgentOnSiteFromSite
            'Pass the site code so that it knows which one to work with when adding an agent
            frmAdduserToSite.siteCode = _siteCode
            frmAdduserToSite.FormInitialize(False)
            frmAdduserToSite.StartPosition = FormStartPosition.CenterScreen
            frmAdduserToSite.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Removes this form's entry from the shared clsFormRef.frmeditSite list. Exit For stops the
    ''' loop straight after Remove, because continuing to enumerate a changed collection would
    ''' throw.
    ''' </summary>
    Private Sub formEditAgentGroup_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        For Each frm As formeditSite In clsFormRef.frmeditSite
            If frm.siteCode = _siteCode Then clsFormRef.frmeditSite.Remove(frm) : Exit For
        Next
    End Sub
    ''' <summary>
    ''' Re-selecting the same tab does nothing; only a real change updates the description panel.
    ''' </summary>
    Private Sub tabcontrol_SelectedIndexchanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If _selectedTab = TabControl1.SelectedIndex Then Return
            _selectedTab = TabControl1.SelectedIndex
            activatepanel()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Re-runs the checks for the current tab and updates Apply. It never sets a return value, so
    ''' it always returns False.
    ''' </summary>
    Private Function checkforchanges() As Boolean
        Select Case _selectedTab
            Case 0
                ValidateSiteInfo()
                If _isSiteInfoValid Then accountchanged()
                setButtonProperties()
            Case 1
                AccountTypeChanged()
                setButtonProperties()
            Case 2
        End Select
    End Function
    ''' <summary>
    ''' Sets the flag when the name box text differs from the name box's Tag(1) element. If that
    ''' read throws, the Catch returns the default False.
    ''' </summary>
    Private Function accountchanged() As Boolean
        Try
            _isAccountInfoChanged = False
            If Not txtBoxDisplayName.Tag(1) = txtBoxDisplayName.Text Then
                _isAccountInfoChanged = True
                Return _isAccountInfoChanged
            End If
            Return _isAccountInfoChanged
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Looks only at the first checked button. It reports True when the group's stored type id
    ''' (Tag(2)) differs from that button's row id, for example stored type 1 with the type-2 button
    ''' checked. With no button checked, it returns False.
    ''' </summary>
    Private Function AccountTypeChanged() As Boolean
        Try
            _isAccountTypeChanged = False
            For Each rdoButton As RadioButton In _rdoGroupTypes
                If rdoButton.Checked Then
                    If Not rdoButton.Tag(2) = rdoButton.Tag(1)("belmemex_agent_group_type_id") Then
                        _isAccountTypeChanged = True
                    End If
                    Return _isAccountTypeChanged
                End If
            Next
        Catch ex As Exception

        End Try
    End Function
#End Region

End Class
End Namespace
