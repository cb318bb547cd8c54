' Runs an asset search window: the user enters a name or ID, picks a site, and the work is handed
' to an ISearchController, which answers through the ISimpleSearchDisplay methods here. The
' controller is given at construction and is called for searches, result selection, creation
' options and asset creation. SetPreferences must run before any search or results display,
' because both read the agent search options it stores. SetupSites should fill the site combo
' before SetPreferences picks the default site, since an empty combo cannot take index 0. The
' Activated/Deactivate flag keeps selection changes from reaching the controller while the form is
' inactive.
Imports belmemex.util

Namespace belmemex.assetmanager.simplified
Partial Public Class FormSimpleSearch
    Inherits BelmemexForm
    Implements ISimpleSearchDisplay
    Private _controller As ISearchController
    Private _selectedAsset As SearchResultObject
    Private _searchQuery As String
    Private _stationTesterPrefs As SystemPreferencesDS.StationTesterRow
    Private _agentSearchPrefs As AgentPreferences.SearchOptionsRow
    ''' <summary>
    ''' True only between Activated and Deactivate; while false, list selection changes made by code
    ''' do not notify the controller.
    ''' </summary>
    Private _formIsViewable As Boolean = False

    ''' <summary>
    ''' SetController throws ArgumentNullException on a null controller before the controller is
    ''' used on the next line.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects, ByRef controller As ISearchController)
        MyBase.New(refs, True)

        InitializeComponent()
        SetController(controller)
        _controller.DisableButtonsForAssetSelection()

        tbSearchQuery.Focus()
    End Sub


    ''' <summary>
    ''' Example: LimitResults on, ResultLimit 50 and 120 results gives the first 50 items plus the
    ''' truncation notice. An empty list hides the list and asks the controller for creation options
    ''' instead.
    ''' </summary>
    Public Sub DisplaySearchResults(resultsList As List(Of SearchResultObject)) Implements ISimpleSearchDisplay.DisplaySearchResults
        lvAssetList.Items.Clear()
        lvAssetList.Focus()
        ' Lets pending window messages run so the cleared, focused list is painted before it is
        ' refilled.
        Application.DoEvents()
        If resultsList.Count >= 1 Then
            Dim truncated As Boolean = _agentSearchPrefs.LimitResults AndAlso resultsList.Count > _agentSearchPrefs.ResultLimit
            If truncated Then resultsList = resultsList.GetRange(0, _agentSearchPrefs.ResultLimit)
            AddItemsToBox(resultsList)

            ToggleAssetsFoundLabel(True)
            ' This must follow ToggleAssetsFoundLabel(True), which hides lblMessage, so that the
            ' notice is shown again.
            If truncated Then
                lblMessage.Text = MultiLang.TranslateFormat("Results have been truncated to {0} based on the preferences", _agentSearchPrefs.ResultLimit)
                lblMessage.Visible = True
            End If
            ' Selecting the first item afterwards raises SelectedIndexChanged, which reaches the
            ' controller only while the form is active.
            lvAssetList.Visible = True
            Label2.Visible = True
            Rem after the items are set lets select the first one
            lvAssetList.Items(0).Selected = True
        Else
            tbSearchQuery.Focus()
            ToggleAssetsFoundLabel(False)
            lvAssetList.Visible = False
            Label2.Visible = False
            _controller.DisplayAssetCreationOptions()
        End If
    End Sub

    ''' <summary>
    ''' Each item's Tag keeps its SearchResultObject, which ListViewItemChanged reads back to get
    ''' the site and UUID.
    ''' </summary>
    Private Sub AddItemsToBox(list As List(Of SearchResultObject))
        lvAssetList.Items.Clear()
        For Each item As SearchResultObject In list
            Dim listItem As ListViewItem = New ListViewItem
            listItem.Tag = item
            listItem.Text = item.UserTagIdent
            lvAssetList.Items.Add(listItem)
        Next
    End Sub


    Public Sub Display() Implements ISimpleSearchDisplay.Display
        Me.Show()
        tbSearchQuery.Focus()
    End Sub

    Private Sub SetController(ByRef controller As ISearchController) Implements ISimpleSearchDisplay.SetController
        If controller IsNot Nothing Then
            _controller = controller
        Else
            Throw New ArgumentNullException("Controller is null in FormSimpleSearch")
        End If
    End Sub

    ''' <summary>
    ''' Both rows are stored before SetupGui, which reads them, and before the default site is
    ''' chosen.
    ''' </summary>
    Public Sub SetPreferences(ByRef systemPreferences As SystemPreferencesDS.StationTesterRow, ByRef agentPreferences As AgentPreferences.SearchOptionsRow) Implements ISimpleSearchDisplay.SetPreferences
        _stationTesterPrefs = systemPreferences
        _agentSearchPrefs = agentPreferences
        SetupGui()
        SetSelectedSite(_stationTesterPrefs.DefaultSiteCode)
    End Sub

	''' <summary>
	''' The name radio wins when name partial search is enabled; otherwise the ID radio is checked,
	''' even if it is also disabled.
	''' </summary>
	Private Sub SetupGui()
		With _stationTesterPrefs
			rbAssetName.Enabled = .NamePartialSearch
			rbAssetId.Enabled = .IdPartialSearch

			If Not rbAssetName.Enabled Then
				rbAssetId.Checked = True
			Else
				rbAssetName.Checked = True
			End If

			EnableAssetCreationPanel()

			' Without partial search the creation buttons are disabled after
			' EnableAssetCreationPanel has decided their visibility.
			If .AllowPartialSearch Then
				If _agentSearchPrefs.LimitResults Then
					lblSearchLimitations.Visible = True
					lblSearchLimitations.Text = MultiLang.TranslateFormat("Search results are limited to the first {0} results.", _agentSearchPrefs.ResultLimit)
				Else
					lblSearchLimitations.Visible = False
				End If
			Else
				lblSearchLimitations.Visible = True
				DisableAssetCreationPanel()
				lblSearchLimitations.Text = MultiLang.Translate("Search results are limited to the exact matches.")
			End If
		End With
	End Sub

	''' <summary>
	''' Linear scan of the combo; example: sites A, B, C with default "B" select index 1. When
	''' nothing matches, the first site is used.
	''' </summary>
	Private Sub SetSelectedSite(siteCode As String)
		Dim index As Integer = 0

		For Each item In cboxSitesList.Items
			Dim siteItem As SiteInfo = CType(item, SiteInfo)

			If siteItem.SiteCode = siteCode Then
				cboxSitesList.SelectedIndex = index
				Return
			End If
			index += 1
		Next
		cboxSitesList.SelectedIndex = 0
	End Sub

	''' <summary>
	''' Exceptions from the controller search are shown in a message box rather than propagated.
	''' </summary>
	Private Sub Search(queryString As String, siteInfo As SiteInfo)
		Try
			Dim resultLimit As Integer = 0
			resultLimit = _agentSearchPrefs.ResultLimit
			Dim resultCount As Integer = 0
			Search(queryString, siteInfo, resultLimit, resultCount)
		Catch ex As Exception
			MessageBox.Show(MultiLang.Translate("An error occurred while attempting to search for that specified asset:") & Environment.NewLine & ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	''' <summary>
	''' The radio choice picks a by-name or by-ID search. SearchUsingActiveAssetAndSelectedSite
	''' calls this overload directly, so errors from that path are not caught by the message-box
	''' handler.
	''' </summary>
	Private Sub Search(query As String, siteInfo As SiteInfo, resultLimit As Integer, Optional ByRef resultCount As Integer = 0)
		If rbAssetName.Checked Then
			_controller.Search(query, siteInfo.SiteCode)
		Else
			_controller.SearchByID(query, siteInfo.SiteCode)
		End If
	End Sub

	''' <summary>
	''' Replaces any earlier nameplate and docks the new panel to fill the host panel.
	''' </summary>
	Public Sub DisplayNameplateAndConditionCode(nameplatePanel As Panel, severityName As String, color As Color) Implements ISimpleSearchDisplay.DisplayNameplateAndConditionCode
		pnlNameplate.Controls.Clear()
		pnlNameplate.Controls.Add(nameplatePanel)
		nameplatePanel.Dock = DockStyle.Fill
		labelGood.Text = severityName
		labelGood.BackColor = color
	End Sub

	''' <summary>
	''' Passing True hides the message; passing False shows "no assets" with the current query text.
	''' </summary>
	Private Sub ToggleAssetsFoundLabel(assetsWereFound As Boolean)
		lblMessage.Visible = Not assetsWereFound
		If Not assetsWereFound Then
			lblMessage.Text = MultiLang.TranslateFormat("No assets were found for '{0}'", tbSearchQuery.Text)
		End If
	End Sub

	''' <summary>
	''' The rights checks only set visibility: direct-assign rights show both buttons, model-assign
	''' rights show only the from-model button, and no rights hide both. Enabling is done elsewhere.
	''' </summary>
	Public Sub EnableAssetCreationPanel()
		If References.UI.checkrights(agentRightsEnum.MODEL_DIRECT_ASSIGN) Then
			btnCreateAssetFromModel.Visible = True
			btnCreateAsset.Visible = True
		ElseIf References.UI.checkrights(agentRightsEnum.MODEL_ASSIGN) Then
			btnCreateAssetFromModel.Visible = True
			btnCreateAsset.Visible = False
		Else
			btnCreateAssetFromModel.Visible = False
			btnCreateAsset.Visible = False
		End If
	End Sub

	Public Sub DisableAssetCreationPanel()
		btnCreateAssetFromModel.Enabled = False
		btnCreateAsset.Enabled = False
	End Sub

	''' <summary>
	''' Items are appended, not replaced. Selecting index 0 raises SelectedIndexChanged, which asks
	''' the controller for creation options. An empty list throws here.
	''' </summary>
	Public Sub SetupSites(siteList As List(Of SiteInfo)) Implements ISimpleSearchDisplay.SetupSites
		For Each item In siteList
			cboxSitesList.Items.Add(item)
		Next

		cboxSitesList.SelectedIndex = 0
	End Sub

	''' <summary>
	''' Both flags are copied straight to Enabled, so this behaves the same as EnableAssetCreation.
	''' </summary>
	Public Sub DisableAssetCreation(assetFromModel As Boolean, singleAsset As Boolean) Implements ISimpleSearchDisplay.DisableAssetCreation
		btnCreateAssetFromModel.Enabled = assetFromModel
		btnCreateAsset.Enabled = singleAsset
	End Sub

	Public Sub EnableAssetCreation(assetFromModel As Boolean, singleAsset As Boolean) Implements ISimpleSearchDisplay.EnableAssetCreation
		btnCreateAssetFromModel.Enabled = assetFromModel
		btnCreateAsset.Enabled = singleAsset
	End Sub

	''' <summary>
	''' Puts the asset name or UUID in the query box, matching the checked radio, and searches only
	''' when the text actually changed. Example: if the box already holds the same UUID, it returns
	''' without a second search.
	''' </summary>
	Public Sub SetActiveAsset(assetName As String, assetUUID As String) Implements ISimpleSearchDisplay.SetActiveAsset
		Dim currentText As String
		currentText = tbSearchQuery.Text
		If rbAssetName.Checked Then
			If currentText <> assetName Then
				tbSearchQuery.Text = assetName
			Else 'If we checked the name and the text is the same, don't search, it results in two searches
				Return
			End If
		Else
			If currentText <> assetUUID Then
				tbSearchQuery.Text = assetUUID
			Else
				Rem name and UUID send the same.  I have to change the topc tab even though the asset is selected from the tree.  So by resetting to the UUID, it's like selecting from the tree.  so don't perform the 'find
				Return
			End If
		End If
		SearchUsingActiveAssetAndSelectedSite()
	End Sub

	''' <summary>
	''' Only the first selected item is used; an empty selection does nothing.
	''' </summary>
	Private Sub ListViewItemChanged()
		If lvAssetList.SelectedItems.Count > 0 Then
			Dim item As ListViewItem = lvAssetList.SelectedItems(0)
			_selectedAsset = CType(item.Tag, SearchResultObject)
			PanelRightTop.Visible = True
			Application.DoEvents()
			_controller.AssetSelectionChanged(_selectedAsset.AssetOrgSite, _selectedAsset.AssetUUID)
		End If
	End Sub

	Private Sub SearchUsingActiveAssetAndSelectedSite()
		Dim activeAssetName As String
		activeAssetName = tbSearchQuery.Text
		Search(activeAssetName, CType(cboxSitesList.SelectedItem, SiteInfo), -1)
	End Sub

	''' <summary>
	''' Shows the form through the base class with False.
	''' </summary>
	Overloads Sub Show()
		MyBase.Show(False)
	End Sub

	Private Sub cboxSitesList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboxSitesList.SelectedIndexChanged
		_controller.DisplayAssetCreationOptions()
	End Sub

	Private Sub lvAssetList_MouseClick(sender As Object, e As MouseEventArgs) Handles lvAssetList.MouseClick
		ListViewItemChanged()
	End Sub

	Private Sub lvAssetList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvAssetList.SelectedIndexChanged
		If _formIsViewable Then
			ListViewItemChanged()
		End If
	End Sub

	Private Sub FormSimpleSearch_Activated(sender As Object, e As EventArgs) Handles Me.Activated
		_formIsViewable = True
	End Sub

	Private Sub FormSimpleSearch_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
		_formIsViewable = False
	End Sub

	Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
		Rem Need to do this for all the overloads.
		Search(tbSearchQuery.Text, CType(cboxSitesList.SelectedItem, SiteInfo))
	End Sub

	Private Sub tbSearchQuery_KeyDown(sender As Object, e As KeyEventArgs) Handles tbSearchQuery.KeyDown
		' Marking the key handled stops Enter from being processed further by the textbox.
		If e.KeyCode = Keys.Enter Then
			e.Handled = True
			Search(tbSearchQuery.Text, CType(cboxSitesList.SelectedItem, SiteInfo))
		End If
	End Sub

	''' <summary>
	''' Any edit that differs from the stored query disables the asset-selection buttons through the
	''' controller.
	''' </summary>
	Private Sub tbSearchQuery_TextChanged(sender As Object, e As EventArgs) Handles tbSearchQuery.TextChanged
		If String.Compare(_searchQuery, tbSearchQuery.Text) = 0 Then
			Return
		End If
		_controller.DisableButtonsForAssetSelection()
	End Sub

	''' <summary>
	''' The site code for model creation is taken from the combo's Tag, not from the selected
	''' SiteInfo.
	''' </summary>
	Private Sub btnCreateAsset_Click(sender As Object, e As EventArgs) Handles btnCreateAssetFromModel.Click
		Cursor = Cursors.WaitCursor
		_controller.CreateAssetFromModel(CStr(cboxSitesList.Tag), tbSearchQuery.Text)
		Cursor = Cursors.Default
	End Sub

	''' <summary>
	''' The site code is read from the selected item by late binding, so a null selection fails
	''' here.
	''' </summary>
	Private Sub btnCreateAsset_Click_1(sender As Object, e As EventArgs) Handles btnCreateAsset.Click
		Cursor = Cursors.WaitCursor
		_controller.CreateAsset(CStr(cboxSitesList.SelectedItem.sitecode), tbSearchQuery.Text)
		Cursor = Cursors.Default
	End Sub

End Class
End Namespace
