' Shows, for a template picked in ComboBoxTemplate, the alert and alarm limit values stored for
' each measurement location, arranged as tab pages of list views with a nameplate panel beside
' them. The caller sets the asset and reference setters, then calls FormInitialize or
' FormInitializeGetID. Both run init, which fills the template combo box, builds the nameplate,
' loads the datasets through loadGlobalDataSets and builds the tabs, and then select the first
' list item so loadAAMLocTextBoxes fills the text boxes. _globalAADataSet supplies the list items
' and the calc-type rows, _originalDataSet supplies the stored values, and _listViewPtrList holds
' the list views that got items. loadGlobalDataSets must run before any text box load, and
' _isFormLoaded keeps combo box events from loading data before initialisation.
#Region "Imports"

Imports Microsoft.VisualBasic
Imports belmemex.util

#End Region

Namespace belmemex.assetmanager
Partial Public Class FormTempWarningSettings
    Inherits BelmemexForm

#Region "Class Variables"

    ''' <summary>
    ''' _currentlySelectedValues holds the template chosen in ComboBoxTemplate, and init returns
    ''' False while it is still Nothing. The other two fields are only stored by setOpenFormData and
    ''' testHistoryRef.
    ''' </summary>
    Private _currentlySelectedValues, _testHistoryRefVal, _openFormData As Object
    ''' <summary>
    ''' The site and UUID are passed to getBelmeMexAssetSummaryList in loadNamePlatePanel, so they
    ''' must be set before init runs; both start as empty strings.
    ''' </summary>
    Private _assetOrgSite As String = ""
    Private _assetUUID As String = ""
    ''' <summary>
    ''' Set from the arguments of FormInitialize and FormInitializeGetID.
    ''' </summary>
    Private _asDBSite As String
    Private _asDBId As String
    Private _asTypeCode As String
    Private _assetSegmentSite As String = ""
    ''' <summary>
    ''' Set by checkRights: from the rights check outside standalone mode, and always True in
    ''' standalone mode.
    ''' </summary>
    Private _hasAlertAlarmRight As Boolean
    ''' <summary>
    ''' Stays False from construction until FormInitialize or FormInitializeGetID sets it, and
    ''' ComboBoxTemplate_SelectedIndexChanged does nothing while it is False.
    ''' </summary>
    Private _isFormLoaded As Boolean
    ''' <summary>
    ''' Holds only the list views that loadTabPage filled with at least one item; element 0 is the
    ''' list that gets selected first.
    ''' </summary>
    Private _listViewPtrList As New ArrayList
    ''' <summary>
    ''' A new header is assigned on each loadTabPage call, so this field ends up referencing the
    ''' header of the last list view built.
    ''' </summary>
    Private WithEvents ColumnHeader1 As ColumnHeader
    Private _currentlySelectedListView As ListView
    Private _currentlySelectedListViewKey As String
    ''' <summary>
    ''' The inner dataset taken from the template's "data_value" column; its first table is searched
    ''' by mloc id, section and calc type for the values shown in the text boxes.
    ''' </summary>
    Private _originalDataSet As DataSet
    Private _userAADataSet As DataSet
    ''' <summary>
    ''' Global template rows: one table gives the list items per section and tech class, another
    ''' gives the calc types per base type and section.
    ''' </summary>
    Private _globalAADataSet As DataSet
    Private _assetInterface As AssetInterface
    ''' <summary>
    ''' Returned by FormInitializeGetID after its dialog closes; cleared at its start and by Cancel.
    ''' </summary>
    Private _returnID As String
    Private _dsAATemplates As DataSet = Nothing

#End Region

#Region "Constructor"

    Public Sub New(ByRef references As ReferenceObjects)

        MyBase.New(references, True)

        InitializeComponent()

        ' Keeps ComboBoxTemplate_SelectedIndexChanged from loading data while the designer code or
        ' other setup changes the combo box selection.
        _isFormLoaded = False

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' The setter discards every value, so any assignment to MaximumSize leaves the base class
    ''' value in place.
    ''' </summary>
    Public Overrides Property MaximumSize As Size
        Get
            Return MyBase.MaximumSize
        End Get
        Set(ByVal value As System.Drawing.Size)
            'no code
        End Set
    End Property

    Public Sub setOpenFormData(ByRef openFormData As Object)
        _openFormData = openFormData
    End Sub

    ''' <summary>
    ''' The property declares no type, so it is Object, and the setter relies on implicit conversion
    ''' to AssetInterface when storing the value.
    ''' </summary>
    Public WriteOnly Property setAssetInterface()
        Set(ByVal value)
            _assetInterface = value
        End Set
    End Property

    Public WriteOnly Property testHistoryRef As Object
        Set(ByVal value As Object)
            _testHistoryRefVal = value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
        MyBase.PdO = pdo
    End Sub

    ''' <summary>
    ''' UI must be set before FormInitialize, because FormInitialize, init and
    ''' doesMultiSelectAssetsHaveEAMLinked all read UI.activeselection.
    ''' </summary>
    Public Sub setUiRef(ByRef UI As Form)
        Me.UI = UI
    End Sub

    ''' <summary>
    ''' Must be set before init, since loadNamePlatePanel uses it to fetch the nameplate summary.
    ''' </summary>
    Public WriteOnly Property asset_UUID As String
        Set(ByVal value As String)
            _assetUUID = value
        End Set
    End Property

    Public WriteOnly Property asset_org_site As String
        Set(ByVal value As String)
            _assetOrgSite = value
        End Set
    End Property

    Public WriteOnly Property asset_segment_site As String
        Set(ByVal value As String)
            _assetSegmentSite = value
        End Set
    End Property
#End Region

#Region "Methods"

#Region "Mandatory data loads"

    ''' <summary>
    ''' When the outer tab changes, finds the first TabControl on the newly selected page and
    ''' forwards to TabControlTech_SelectedIndexChanged. The list selection and text boxes then
    ''' follow the inner page without the user clicking it.
    ''' </summary>
    Private Sub TabControlMotorSection_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TabControlMotorSection.SelectedIndexChanged
        Dim innerTabControl As TabControl = Nothing
        Dim TMPxChild As Object

        ' sender is late-bound; an outer control with no pages has nothing to forward.
        If sender.tabcount < 1 Then Exit Sub

        For Each TMPxChild In sender.SelectedTab.Controls
            If TypeOf TMPxChild Is System.Windows.Forms.TabControl Then
                innerTabControl = TMPxChild
                Exit For
            End If
        Next

        ' Gives the inner control a selected page so the forwarded handler has a page whose list
        ' view it can search.
        If innerTabControl.SelectedTab Is Nothing Then
            innerTabControl.SelectedIndex = 0
        End If

        'Handle the updating of the Selected Date on the status panel and call the database if necessary
        TabControlTech_SelectedIndexChanged(innerTabControl, New System.EventArgs)

    End Sub

    ''' <summary>
    ''' Takes the first ListView on the selected inner page, selects its first item and loads that
    ''' item's limits, so switching pages always shows the top item of the new list.
    ''' </summary>
    Private Sub TabControlTech_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim childListView As ListView = Nothing
        Dim TMPxChild As Object
        Dim listItem As ListViewItem
        Dim listTag As ListViewTag

        If sender.tabcount < 1 Then Exit Sub

        For Each TMPxChild In sender.SelectedTab.Controls
            If TypeOf TMPxChild Is System.Windows.Forms.ListView Then
                childListView = TMPxChild
                Exit For
            End If
        Next

        childListView.Select()
        ' With MultiSelect off, selecting item 0 makes SelectedIndices(0) equal 0 on the lookup
        ' below.
        childListView.Items(0).Selected = True

        _currentlySelectedListView = childListView
        listItem = _currentlySelectedListView.Items(_currentlySelectedListView.SelectedIndices(0))
        listTag = CType(listItem.Tag, ListViewTag)
        loadAAMLocTextBoxes(listTag.key, listTag.belmemex_eu_name, listTag.belmemex_as_sect_id)
        ' Records the base type key of the shown item alongside the list view set above.
        _currentlySelectedListViewKey = listTag.key
    End Sub

    Private Function RemoveDuplicateSections(ByVal section_by_asset_type_dataset As DataSet) As DataSet
        Dim row As DataRow
        Dim results As DataRow()
        Dim belmemex_as_sect_id As String
        Dim new_row As DataRow
        Dim return_value As New DataSet

        ' Clone copies only the schema, so the filter below searches just the rows kept so far,
        ' and the input dataset is left unchanged.
        return_value.Tables.Add(section_by_asset_type_dataset.Tables("section_by_asset_type").Clone)

        For Each row In section_by_asset_type_dataset.Tables("section_by_asset_type").Rows
            belmemex_as_sect_id = row("belmemex_as_sect_id")
            ' Keeps only the first row for each belmemex_as_sect_id, in the order rows arrive, so
            ' section ids A, B, A, C give A, B, C.
            results = return_value.Tables("section_by_asset_type").Select("belmemex_as_sect_id = '" & belmemex_as_sect_id & "'")

            If results.Length < 1 Then
                new_row = return_value.Tables("section_by_asset_type").NewRow
                copyDataRow(row, new_row)
                return_value.Tables("section_by_asset_type").Rows.Add(new_row)
            End If
        Next

        Return return_value
    End Function

    ''' <summary>
    ''' Copying ItemArray needs both rows to have the same columns in the same order; the Clone in
    ''' RemoveDuplicateSections guarantees that.
    ''' </summary>
    Private Sub copyDataRow(ByVal row As DataRow, ByRef new_row As DataRow)
        new_row.ItemArray = row.ItemArray
    End Sub

    ''' <summary>
    ''' Add a listview to the new tab page
    ''' </summary>
    ''' <param name="new_tab_page"></param>
    ''' <param name="belmemex_as_sect_id"></param>
    ''' <param name="belmemex_tech_class_id"></param>
    ''' <remarks></remarks>
    Private Function loadTabPage(ByRef new_tab_page As TabPage, ByVal belmemex_as_sect_id As String, ByVal belmemex_tech_class_id As String) As Boolean
        ' Builds a single-column list view for one section and tech class and always adds it to
        ' the page. It registers the list in _listViewPtrList and returns True only when at least
        ' one item was loaded, and returns False otherwise.
        Dim ret_bln As Boolean = True
        Dim new_list_view As New ListView
        ColumnHeader1 = New ColumnHeader
        ' Subtracting 20 from the tab control's width keeps the only column within the list's
        ' client area, so no horizontal scroll bar appears.
        ColumnHeader1.Width = TabControlMotorSection.Width - 20
        new_list_view.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {ColumnHeader1})
        new_list_view.HideSelection = False
        new_list_view.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        new_list_view.BorderStyle = BorderStyle.FixedSingle
        new_list_view.Dock = DockStyle.Fill

        new_list_view.View = View.Details
        new_list_view.FullRowSelect = True
        ' With the header hidden and a single column, the list reads as a plain list of location
        ' names.
        new_list_view.HeaderStyle = ColumnHeaderStyle.None
        new_list_view.MultiSelect = False

        ' Both a click and a key release go to processEvent, so moving with the arrow keys also
        ' refreshes the text boxes once the key is let go.
        AddHandler new_list_view.Click, AddressOf listViewNew_Click
        AddHandler new_list_view.KeyUp, AddressOf listViewNew_KeyUp

        addTestPointsToListView(new_list_view, belmemex_as_sect_id, belmemex_tech_class_id)

        If new_list_view.Items.Count > 0 Then
            _listViewPtrList.Add(new_list_view)
        Else
            ' An empty list is still placed on the page, but it stays out of _listViewPtrList, so
            ' HighlightAndSelectFirstList never picks it.
            ret_bln = False
        End If

        new_tab_page.Dock = DockStyle.Fill
        new_tab_page.Controls.Add(new_list_view)
        Return ret_bln
    End Function

    Private Sub listViewNew_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        processEvent(sender)
    End Sub

    Private Sub listViewNew_Click(ByVal sender As Object, ByVal e As EventArgs)
        processEvent(sender)
    End Sub

    ''' <summary>
    ''' Makes the sending list the current one and loads the selected item's limits. When nothing is
    ''' selected, for example after a click on empty space, it falls back to index 0 and shows the
    ''' first item.
    ''' </summary>
    Private Sub processEvent(ByVal sender As Object)
        Dim listItem As ListViewItem
        Dim index As Int32 = 0
        Dim listTag As ListViewTag

        _currentlySelectedListView = sender

        If _currentlySelectedListView.SelectedIndices.Count > 0 Then
            index = _currentlySelectedListView.SelectedIndices(0)
        End If

        listItem = _currentlySelectedListView.Items(index)
        listTag = CType(listItem.Tag, ListViewTag)
        loadAAMLocTextBoxes(listTag.key, listTag.belmemex_eu_name, listTag.belmemex_as_sect_id)
        _currentlySelectedListViewKey = listTag.key
    End Sub

    ''' <summary>
    ''' Clears all eight limit boxes and four unit labels, then finds the global rows for the item's
    ''' base type and section. The calc_type of each row picks the box to fill, and the value comes
    ''' from the first matching row in _originalDataSet, or stays blank if there is none. For
    ''' example, rows with calc types 1 and 5 fill only TextBoxAlertAbove1 and TextBoxAlarmAbove5,
    ''' with unit labels 1 and 5; the other boxes stay empty.
    ''' </summary>
    Private Sub loadAAMLocTextBoxes(ByVal key As String, ByVal belmemex_eu_name As String, ByVal belmemex_as_sect_id As String)
        Dim results As DataRow()
        Dim comment_results As DataRow()
        Dim row As DataRow

        results = _globalAADataSet.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" & key & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "'")

        ' Clearing first means a limit from the previously shown item cannot remain when the new
        ' item has no row of that calc type.
        TextBoxAlertAbove1.Text = ""
        TextBoxAlertBelow2.Text = ""
        TextBoxAlertAbovePercent3.Text = ""
        TextBoxAlertBelowPercent4.Text = ""
        TextBoxAlarmAbove5.Text = ""
        TextBoxAlarmBelow6.Text = ""
        TextBoxAlarmAbovePercent7.Text = ""
        TextBoxAlarmBelowPercent8.Text = ""
        LabelEu1.Text = ""
        LabelEu2.Text = ""
        LabelEu5.Text = ""
        LabelEu6.Text = ""

        For Each row In results
            ' Matches the stored value on the location id of this global row, the section and the
            ' calc type, so each box gets at most one value.
            comment_results = _originalDataSet.Tables(0).Select("belmemex_mloc_id = '" & row("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type_id = '" & row("calc_type") & "'")

            Dim temp_comment_row As DataRow

            If comment_results.Length > 0 Then
                ' When several stored rows match, only the first one is shown.
                temp_comment_row = comment_results(0)
            Else
                temp_comment_row = Nothing
            End If

            ' calc_type is compared as text, and values other than "1" to "8" fill nothing. The
            ' boxes named Percent (3, 4, 7, 8) never set a unit label.
            Select Case row("calc_type").ToString
                Case "1"
                    If temp_comment_row Is Nothing Then
                        TextBoxAlertAbove1.Text = ""
                    Else
                        TextBoxAlertAbove1.Text = temp_comment_row("value")
                    End If

                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu1.Text = ""
                    Else
                        LabelEu1.Text = belmemex_eu_name
                    End If
                Case "2"
                    If temp_comment_row Is Nothing Then
                        TextBoxAlertBelow2.Text = ""
                    Else
                        TextBoxAlertBelow2.Text = temp_comment_row("value")
                    End If

                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu2.Text = ""
                    Else
                        LabelEu2.Text = belmemex_eu_name
                    End If
                Case "3"
                    If temp_comment_row Is Nothing Then
                        TextBoxAlertAbovePercent3.Text = ""
                    Else
                        TextBoxAlertAbovePercent3.Text = temp_comment_row("value")
                    End If
                Case "4"
                    If temp_comment_row Is Nothing Then
                        TextBoxAlertBelowPercent4.Text = ""
                    Else
                        TextBoxAlertBelowPercent4.Text = temp_comment_row("value")
                    End If
                Case "5"
                    If temp_comment_row Is Nothing Then
                        TextBoxAlarmAbove5.Text = ""
                    Else
                        TextBoxAlarmAbove5.Text = temp_comment_row("value")
                    End If

                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu5.Text = ""
                    Else
                        LabelEu5.Text = belmemex_eu_name
                    End If
                Case "6"
                    If temp_comment_row Is Nothing Then
                        TextBoxAlarmBelow6.Text = ""
                    Else
                        TextBoxAlarmBelow6.Text = temp_comment_row("value")
                    End If

                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu6.Text = ""
                    Else
                        LabelEu6.Text = belmemex_eu_name
                    End If
                Case "7"
                    If temp_comment_row Is Nothing Then
                        TextBoxAlarmAbovePercent7.Text = ""
                    Else
                        TextBoxAlarmAbovePercent7.Text = temp_comment_row("value")
                    End If
                Case "8"
                    If temp_comment_row Is Nothing Then
                        TextBoxAlarmBelowPercent8.Text = ""
                    Else
                        TextBoxAlarmBelowPercent8.Text = temp_comment_row("value")
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Clears the list, then adds one item per global row for the section and tech class. Each
    ''' item's tag carries the base type key, the section and the unit name, which processEvent and
    ''' the other selection handlers pass back to loadAAMLocTextBoxes.
    ''' </summary>
    Private Sub addTestPointsToListView(ByRef new_list_view As ListView, ByVal belmemex_as_sect_id As String, ByVal belmemex_tech_class_id As String)
        new_list_view.Items.Clear()
        Dim row As DataRow
        Dim results As DataRow()

        ' The second argument sorts the matching rows by ordering_seq, which fixes the order of
        ' the items in the list.
        results = _globalAADataSet.Tables("q_belmemex_aa_mlocs_grp_by_asset_type").Select("belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and belmemex_tech_class_id = '" & belmemex_tech_class_id & "'", "ordering_seq")

        For Each row In results
            Dim new_list_view_item As New ListViewItem(row("display").ToString)

            Dim new_list_view_tag As New ListViewTag
            new_list_view_tag.key = row("belmemex_mloc_base_type_id")
            new_list_view_tag.belmemex_as_sect_id = belmemex_as_sect_id
            If row("belmemex_eu_name") Is DBNull.Value Then
                ' A database null unit becomes an empty string, so the tag always holds a String.
                new_list_view_tag.belmemex_eu_name = ""
            Else
                new_list_view_tag.belmemex_eu_name = row("belmemex_eu_name")
            End If

            new_list_view_item.Tag = new_list_view_tag

            new_list_view.Items.Add(new_list_view_item)
        Next
    End Sub

    ''' <summary>
    ''' Fetches the asset summary for _assetOrgSite and _assetUUID, builds the nameplate panel from
    ''' it and docks it to fill PanelNP. Controls.Add appends, so each call adds another panel.
    ''' </summary>
    Private Sub loadNamePlatePanel()
        Dim summary_dataset As DataSet
        Dim the_panel As Panel
        summary_dataset = PdO.getBelmeMexAssetSummaryList(_assetOrgSite, _assetUUID)
        the_panel = Spreads.CreateNamePlatePanel(UI, summary_dataset, True, True, True, Nothing, True, Nothing)
        PanelNP.Controls.Add(the_panel)
        the_panel.Dock = System.Windows.Forms.DockStyle.Fill
    End Sub
#End Region

    Private Sub ButtonExit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' After initialisation, reloads the datasets for the newly chosen template, remembers the
    ''' choice, rebuilds the tabs and selects the first list. Load and display errors are reported
    ''' separately, and the tabs are rebuilt even when the load failed.
    ''' </summary>
    Private Sub ComboBoxTemplate_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxTemplate.SelectedIndexChanged
        Cursor.Current = Cursors.WaitCursor
        If Not _isFormLoaded Then Exit Sub

        Try
            loadGlobalDataSets()

            Dim selectedTemplateList As New FormEditTempWarningSettings.UserTemplateList
            ' SelectedItem replaces the instance created on the previous line; the combo box items
            ' must be UserTemplateList objects for this assignment to work.
            selectedTemplateList = ComboBoxTemplate.SelectedItem
            _currentlySelectedValues = selectedTemplateList
        Catch ex As Exception
            Debug.DisplayError(ex, "Error loading selected index")
            MessageBox.Show(MultiLang.Translate("Selected template could not be loaded"), MultiLang.Translate("Error loading template"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        loadMotorSelectionTabs()

        Try
            HighlightAndSelectFirstList()
        Catch ex As Exception
            Debug.DisplayError(ex, "Highlight and select error")
            MessageBox.Show(MultiLang.Translate("The selected template information could not be displayed"), MultiLang.Translate("Error loading template"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Cursor.Current = Cursors.AppStarting
    End Sub

    ''' <summary>
    ''' Runs the setup in this order: templates, nameplate (single selection only), the template
    ''' check, datasets, then tabs. It returns False only when no template is selected, and returns
    ''' True even if loading the datasets failed. A template load error disables Ok and Assign so
    ''' nothing can be saved.
    ''' </summary>
    Public Function init(Optional ByVal user_aa_list_dataset As DataSet = Nothing) As Boolean
        Try
            ' Retrieve the Combobox Array List of templates from Frmaomsettings Load
            loadComboBoxTemplate(user_aa_list_dataset)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There was an error in getting the User Template for this asset type."), MultiLang.Translate("Assign User Template"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ButtonOk.Enabled = False
            ButtonAssign.Enabled = False
        End Try

        Try
            If Not UI.activeselection.isMultiSelectMode Then
                loadNamePlatePanel()
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There was an error in initalizing the nameplate."), MultiLang.Translate("Assign User Template"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' _currentlySelectedValues and set in Frmaomsettings Load are used to get appropriate data
        If _currentlySelectedValues Is Nothing Then
            Return False
        End If

        Try
            loadGlobalDataSets()
            ' AcceptChanges marks every loaded row as unchanged, so later change tracking on this
            ' dataset only picks up edits made after loading.
            _originalDataSet.AcceptChanges()
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error getting template data from database."), MultiLang.Translate("Assign User Template"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        'Load the Listviews and text boxes with the motor selection info & bearing and stator data
        loadMotorSelectionTabs()

        Return True
    End Function

    ''' <summary>
    ''' Sends a one-row request carrying the selected template's user_g_aa_id to getUserAAByTmpID,
    ''' takes the inner dataset from "data_value", and loads the global template for the template's
    ''' asset type.
    ''' </summary>
    Private Sub loadGlobalDataSets()
        Dim selectedTemplateList As New FormEditTempWarningSettings.UserTemplateList

        selectedTemplateList = ComboBoxTemplate.SelectedItem

        ' Clearing all three fields first means that a failure partway through leaves Nothing
        ' behind, not a mix of the old and new template's data.
        _userAADataSet = Nothing
        _originalDataSet = Nothing
        _globalAADataSet = Nothing

        Dim dso As DataSet = BelmemexDataset.GetMultiDataSetForPDOCall("GetUserAAByTmpID")
        Dim userTemplate As DataRow
        userTemplate = dso.Tables("GetUserAAByTmpID").NewRow()
        userTemplate("user_g_aa_id") = selectedTemplateList.user_g_aa_id
        dso.Tables("GetUserAAByTmpID").Rows.Add(userTemplate)

        _userAADataSet = PdO.getUserAAByTmpID(dso)

        _originalDataSet = General.GetInnerDataSet(_userAADataSet, "data_value")

        ' Without a User_AA_Mlocs table, the inner data is replaced by the default dataset from
        ' GetUserInnerAADataset, so later lookups run on a known schema.
        If _originalDataSet.Tables("User_AA_Mlocs") Is Nothing Then
            _originalDataSet = BelmemexDataset.GetUserInnerAADataset
        End If

        _globalAADataSet = PdO.getGlobalAATemplate(selectedTemplateList.belmemex_asset_type)
    End Sub


    ''' <summary>
    ''' Initialize the Motor Settings Form
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub FormInitialize(ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, Optional ByVal templates_list_dataset As DataSet = Nothing)
        ' Setting the flag before init lets combo box selection changes made during init reach
        ' their handler.
        _isFormLoaded = True

        _asDBSite = as_db_site
        _asDBId = as_db_id
        _asTypeCode = as_type_code

        ' In multi-select mode, Panel2 is collapsed and the linked-asset check may disable saving.
        ' init also skips the nameplate in that mode.
        If UI.activeselection.isMultiSelectMode Then
            bodySC.Panel2Collapsed = True
            disableButtonsBasedOnMultiSelect()
        Else
            bodySC.Panel2Collapsed = False
        End If

        ' When init returns False, no template is selected, so the first-list selection below is
        ' skipped.
        If Not init(templates_list_dataset) Then
            Exit Sub
        End If

        ' Get the motor selection list and tab data and display when form is called
        HighlightAndSelectFirstList()

    End Sub

    ''' <summary>
    ''' Disable buttons based on multiselect conditions
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub disableButtonsBasedOnMultiSelect()
        ' When any selected asset is linked, disables Ok and Assign and reports how many were
        ' found.
        Dim eam_link_count As Integer = 0

        If doesMultiSelectAssetsHaveEAMLinked(eam_link_count) Then
            ButtonOk.Enabled = False
            ButtonAssign.Enabled = False
            MessageBox.Show(MultiLang.TranslateFormat("{1} selected asset(s) have PdMAEYEs linked to them.{0}Please remove those from the selection and try again", Environment.NewLine, eam_link_count), MultiLang.Translate("PdMAEYE linked"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Determines if any of the multiselected assets have an EAM linked to them
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function doesMultiSelectAssetsHaveEAMLinked(ByRef return_count As Integer) As Boolean
        ' Builds a quoted, comma-separated list of the selected asset_UUID values, for example
        ' UUIDs a, b and c give 'a', 'b', 'c'. It passes the list to getEAMsLinkedToAssets, which
        ' reports a count through temp_aam_count, and returns True when that count is above zero.
        ' Outside multi-select mode, return_count is left untouched and the result is False.
        Dim return_value As Boolean = False

        If UI.activeselection.isMultiSelectMode Then
            Dim temp_aam_count As String = "0"
            Dim temp_structure_id As String = ""
            Dim upper_index As Integer = UI.activeselection.UIMultiSelectionDataSet.tables("item").rows.count - 1
            Dim index As Integer

            For index = 0 To upper_index
                temp_structure_id = temp_structure_id & "'" & UI.activeselection.UIMultiSelectionDataSet.tables("item").rows(index).item("asset_UUID").ToString & "'"
                ' The separator goes only between entries, so no comma follows the last UUID.
                If index < UI.activeselection.UIMultiSelectionDataSet.tables("item").rows.count - 1 Then temp_structure_id = temp_structure_id & ", "
            Next

            PdO.getEAMsLinkedToAssets(temp_structure_id, True, True, temp_aam_count)

            ' The count arrives as a String and is converted implicitly to Integer here.
            return_count = temp_aam_count

            If return_count > 0 Then return_value = True
        End If

        Return return_value
    End Function

    ''' <summary>
    ''' Check user rights and changes the settings form
    ''' according to rights depending on application used
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub checkRights()
        'Check Standalone App for Motor Settings permission
        If Not UI.activeSelection.appMode = AppMode.Standalone Then
            ' Outside standalone mode, a missing MotorESI right hides Assign, Ok and Cancel, so
            ' the form can only be viewed.
            _hasAlertAlarmRight = UI.activeselection.agentrights.checkRights(agentRightsEnum.MotorESI)
            If Not _hasAlertAlarmRight Then
                ButtonAssign.Visible = False
                ButtonOk.Visible = False
                ButtonCancel.Visible = False
            End If
        Else
            ' In standalone mode the right is always granted and all three buttons are shown
            ' again.
            _hasAlertAlarmRight = True
            ButtonAssign.Visible = True
            ButtonOk.Visible = True
            ButtonCancel.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Selects the first item of the first registered list view and loads its limits. Because only
    ''' lists with items are registered, that list has an item whenever _listViewPtrList is not
    ''' empty.
    ''' </summary>
    Private Sub HighlightAndSelectFirstList()
        Dim various_data_listview As ListView
        Dim listItem As ListViewItem
        Dim index As Int32 = 0
        Dim listTag As ListViewTag

        various_data_listview = _listViewPtrList(0) 'Leave this code here

        various_data_listview.Select()

        various_data_listview.Items(0).Selected = True

        _currentlySelectedListView = various_data_listview

        If _currentlySelectedListView.SelectedIndices.Count > 0 Then index = _currentlySelectedListView.SelectedIndices(0)

        listItem = _currentlySelectedListView.Items(index)
        listTag = CType(listItem.Tag, ListViewTag)
        loadAAMLocTextBoxes(listTag.key, listTag.belmemex_eu_name, listTag.belmemex_as_sect_id)
        _currentlySelectedListViewKey = listTag.key
    End Sub

    ''' <summary>
    ''' Does the same setup as FormInitialize, then hides Assign and shows the form modally. It
    ''' returns _returnID as it stands after the dialog closes, or "" when init returns False or any
    ''' step throws.
    ''' </summary>
    Public Function FormInitializeGetID(ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal user_aa_list_dataset As DataSet) As String
        _isFormLoaded = True

        _returnID = ""
        _asDBSite = as_db_site
        _asDBId = as_db_id
        _asTypeCode = as_type_code

        Try
            ' Get the motor temp warning settings list and tab data and display when form is called
            If Not init(user_aa_list_dataset) Then
                Return ""
            End If

            Dim various_data_listview As ListView
            Dim listItemV As ListViewTag

            various_data_listview = _listViewPtrList(0)
            various_data_listview.Select()
            various_data_listview.Items(0).Selected = True

            listItemV = New ListViewTag

            ' The cast replaces the ListViewTag created on the line before; the item's own tag is
            ' what gets used.
            listItemV = CType(various_data_listview.Items(0).Tag, ListViewTag)
            loadAAMLocTextBoxes(listItemV.key, listItemV.belmemex_eu_name, listItemV.belmemex_as_sect_id)
            ButtonAssign.Visible = False ' make this one button appear for pop up form
            Dim listItem As ListViewItem

            Dim listTag As ListViewTag
            ' Records the current list and key so later clicks and key presses start from this
            ' selection.
            _currentlySelectedListView = various_data_listview
            listItem = _currentlySelectedListView.Items(_currentlySelectedListView.SelectedIndices(0))
            listTag = CType(listItem.Tag, ListViewTag)
            loadAAMLocTextBoxes(listTag.key, listTag.belmemex_eu_name, listTag.belmemex_as_sect_id)
            _currentlySelectedListViewKey = listTag.key

            ' ShowDialog blocks until the form closes through Ok or Cancel, and only then is
            ' _returnID returned.
            Me.ShowDialog()

        Catch ex As Exception
            _returnID = ""
        End Try

        Return _returnID
    End Function

    ''' <summary>
    ''' Assign saves through assignToTemplate and keeps the form open; Ok does the same save and
    ''' then closes.
    ''' </summary>
    Private Sub ButtonAssign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAssign.Click
        Cursor.Current = Cursors.WaitCursor
        assignToTemplate()
        Cursor.Current = Cursors.AppStarting
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Cursor.Current = Cursors.WaitCursor
        assignToTemplate()
        Cursor.Current = Cursors.AppStarting
        Me.Close()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        ' Clearing _returnID makes FormInitializeGetID return an empty string after a cancel.
        _returnID = ""
        Me.Close()
    End Sub

#End Region

End Class
End Namespace
