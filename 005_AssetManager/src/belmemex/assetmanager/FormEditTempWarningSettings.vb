' Lets a user view and edit a template's alert and alarm thresholds for each asset type. On Load,
' init fills the asset-type list and template list, adds a nameplate panel, fetches the selected
' template's threshold rows into originalDataSet and builds one tab per section, each holding a
' list of test points. Picking a test point copies its eight threshold values into the text boxes.
' Each accepted keystroke writes the boxes back into originalDataSet and recomputes updateDataSet
' from the modified rows. Assign, OK or a template switch sends that set through pdo.editUserAA.
' pdo, the asset site and UUID and the UI reference must be set before the form loads, because
' init reads them.
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormEditTempWarningSettings
    Inherits BelmemexForm

    ''' <summary>
    ''' Site and UUID of the asset, set through the write-only properties before Load;
    ''' loadStatusListView passes them to the pdo call that fetches the nameplate summary.
    ''' </summary>
    Private asset_org_siteVal As String = ""
    Private asset_UUIDVal As String = ""
    Private belmemex_as_sect_id As String = ""
    Private test_type_id As String = ""

    Private _ui As Object
    Private openFormData As Object
    Private listViewPtrList As New ArrayList
    Private TextBoxAlertAbove1Value As String
    Private TextBoxAlertBelow2Value As String
    Private TextBoxAlertAbovePercent3Value As String
    Private TextBoxAlertBelowPercent4Value As String
    Private TextBoxAlarmAbove5Value As String
    Private TextBoxAlarmBelow6Value As String
    Private TextBoxAlarmAbovePercent7Value As String
    Private TextBoxAlarmBelowPercent8Value As String
    ''' <summary>
    ''' The list view and test-point key last selected. upDateOriginalDataSet writes the text boxes
    ''' back to this key's rows, so edits go nowhere until a test point has been picked.
    ''' </summary>
    Private currentlySelectedListView As ListView
    Private currentlySelectedListViewKey As String
    Private WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' Threshold rows of the current template. init and runComboBoxTemplate call AcceptChanges
    ''' right after fetching them, so only edits made in this form count as Modified in
    ''' getModifiedDataSet.
    ''' </summary>
    Private originalDataSet As DataSet
    ''' <summary>
    ''' Modified rows of originalDataSet awaiting a save, held as the separate copy made by
    ''' GetChanges.
    ''' </summary>
    Private updateDataSet As DataSet
    ''' <summary>
    ''' False until init ends. Both combo box handlers exit while it is False, so index changes made
    ''' during loading trigger no reloads.
    ''' </summary>
    Private isFormLoaded As Boolean
    ''' <summary>
    ''' Template last loaded by runComboBoxTemplate; init checks it to tell whether any template has
    ''' been chosen.
    ''' </summary>
    Private mCurrentlySelectedValues As Object
    Private rawDataButton As ToolStripMenuItem
    Private menuBar As New MenuStrip
    Private m_user_g_aa_id As Integer
    Private mAsssetTypeListDataSet As UserTemplateList
    ''' <summary>
    ''' Set by the first accepted keystroke in a threshold box. Cleared after a successful save, or
    ''' after the prompt on a template change.
    ''' </summary>
    Private isFormDirty As Boolean
    Private testHistoryRefVal As Object
    ''' <summary>
    ''' Text of the threshold box when it got focus; isChar puts it back when the box no longer
    ''' holds a number.
    ''' </summary>
    Private lastValueInTheTextBox As String

    ''' <summary>
    ''' Item type for both combo boxes. Asset-type items fill only the as_* fields, the type id and
    ''' the name. Text is the DisplayMember shown in the list.
    ''' </summary>
    Public Class UserTemplateList
        Public TextVal As String
        Public user_g_aa_id As String
        Public tmp_name As String
        Public belmemex_asset_type As String
        Public user_defined As String
        Public tmp_id As String
        Public user_name As String
        Public date_created As String
        Public gmt_last_updated As String
        Public rstat_type_code As String
        Public as_db_site As String
        Public as_db_id As String
        Public as_type_code As String
        Public belmemex_as_type_id As String
        Public asset_type_name As String
        Public lc_aa_tmp_id As String
        Public lc_aa_local_as As String

        Public Property Text As String
            Get
                Return TextVal
            End Get
            Set(ByVal value As String)
                TextVal = value
            End Set
        End Property
    End Class

    Public Sub New(ByRef references As ReferenceObjects)
        MyBase.New(references, True)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        isFormLoaded = False
        isFormDirty = False
        initMenu()
    End Sub

    Public Sub setOpenFormData(ByRef openFormData As Object)
        Me.openFormData = openFormData
    End Sub

    Public WriteOnly Property testHistoryRef()
        Set(ByVal value)
            testHistoryRefVal = value
        End Set
    End Property

    ''' <summary>
    ''' Must be called before the form loads, because init and every load and save path call through
    ''' pdo.
    ''' </summary>
    Public Sub setpdoRef(ByRef pdo As Object)
        Me.pdo = pdo
    End Sub

    ''' <summary>
    ''' The form given here is handed to Spreads.CreateNamePlatePanel when the nameplate panel is
    ''' built.
    ''' </summary>
    Public Sub setUiRef(ByRef UI As Windows.Forms.Form)
        Me._ui = UI
    End Sub

    Public WriteOnly Property asset_UUID As String
        Set(ByVal value As String)
            asset_UUIDVal = value
        End Set
    End Property

    Public WriteOnly Property asset_org_site As String
        Set(ByVal value As String)
            asset_org_siteVal = value
        End Set
    End Property

    ''' <summary>
    ''' menuBar is the strip added to the form's controls, and the form's main menu.
    ''' </summary>
    Private Sub initMenu()

        Controls.Add(menuBar)
        Me.MainMenuStrip = menuBar

    End Sub

    ''' <summary>
    ''' Runs once, from the Load handler through setSelectedListView(True). Each step has its own
    ''' Try, so a failure shows a message and loading goes on. Returns False only when no template
    ''' has been loaded, which makes the caller skip choosing a first test point.
    ''' </summary>
    Public Function init() As Boolean

        Cursor.Current = Cursors.WaitCursor

        Try
            Call loadAssetTypesList()
        Catch ex As Exception
            MessageBox.Show(MultiLang.TranslateFormat("An Error occurred while tryping to get Asset Types : {0}", ex.Message), MultiLang.Translate("init Status"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Try
            Call loadStatusListView()
        Catch ex As Exception
            MessageBox.Show(MultiLang.TranslateFormat("An Error occurred while tryping to load status list view : {0}", ex.Message), MultiLang.Translate("init Status"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        ' mCurrentlySelectedValues is set in runComboBoxTemplate. While it is Nothing no alert
        ' data is loaded, and the Load handler skips selecting a list view; the form counts as
        ' loaded, so that another asset type (one with templates) can be chosen.
        If mCurrentlySelectedValues Is Nothing Then
            isFormLoaded = True
            Cursor.Current = Cursors.AppStarting
            Return False
        Else
            Try
                Dim currentlySelectedTemplate As New UserTemplateList
                ' The New instance is replaced at once by the combo's selected item. With no
                ' template selected, reading user_g_aa_id throws and the Catch shows the message.
                currentlySelectedTemplate = CType(ComboBoxTemplate.SelectedItem, UserTemplateList)

                ' Builds the single-row request the pdo call expects: a table named after the
                ' call, holding the template's user_g_aa_id.
                Dim input As DataSet = BelmemexDataset.GetMultiDataSetForPDOCall("GetUserAAByTmpID")
                Dim newRow As DataRow = input.Tables("GetUserAAByTmpID").NewRow
                newRow("user_g_aa_id") = currentlySelectedTemplate.user_g_aa_id
                input.Tables("GetUserAAByTmpID").Rows.Add(newRow)
                originalDataSet = pdo.getUserAAByTmpID(input)

                ' Marks the fetched rows as Unchanged, so later edits in the text boxes are the
                ' only Modified rows.
                originalDataSet.AcceptChanges()
            Catch ex As Exception
                MessageBox.Show(MultiLang.TranslateFormat("An Error occurred while getting Alert Alarms : {0}", ex.Message), MultiLang.Translate("init Status"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Try
                Call loadMotorSelectionTabs()
            Catch ex As Exception
                MessageBox.Show(MultiLang.TranslateFormat("An Error occurred while loading the motor selection tabs : {0}", ex.Message), MultiLang.Translate("init Status"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If

        isFormLoaded = True

        Cursor.Current = Cursors.AppStarting

        Return True
    End Function

    Private Sub loadAssetTypesList()

        ' Each asset type row becomes a UserTemplateList item; name is stored both as the display
        ' text and as asset_type_name.
        Dim dataSetz As DataSet = pdo.getBelmeMexAssetTypesList()
        ComboBoxAssetType.Items.Clear()

        ComboBoxAssetType.DisplayMember = "Text"
        For Each row As DataRow In dataSetz.Tables("asset_type_list").Rows
            Dim itemToAdd As New UserTemplateList
            itemToAdd.Text = row("name")
            itemToAdd.as_db_site = row("as_db_site")
            itemToAdd.as_db_id = row("as_db_id")
            itemToAdd.as_type_code = row("as_type_code")
            itemToAdd.belmemex_as_type_id = row("belmemex_as_type_id")
            itemToAdd.asset_type_name = row("name")

            ComboBoxAssetType.Items.Add(itemToAdd)
        Next

        ' isFormLoaded is still False here, so ComboBoxAssetType_SelectedIndexChanged does not
        ' reload. Its work is therefore repeated below: activeAsset gets the type's site, id and
        ' type code before the templates are loaded. An empty type list makes this line throw, and
        ' init reports it.
        ComboBoxAssetType.SelectedIndex = 0

        mAsssetTypeListDataSet = ComboBoxAssetType.SelectedItem
        activeAsset.as_db_site = mAsssetTypeListDataSet.as_db_site
        activeAsset.as_db_id = mAsssetTypeListDataSet.as_db_id
        activeAsset.as_type_code = mAsssetTypeListDataSet.as_type_code

        Try
            Call loadComboBoxTemplate()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while trying to load the combo boxes - ") & ex.Message, MultiLang.Translate("LoadComboBox Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the tabs from section_by_asset_id, one tab per section row, and hides the tab
    ''' control during the rebuild. listViewPtrList is refilled in tab order, so its first entry
    ''' belongs to the first section that has test points.
    ''' </summary>
    Private Sub loadMotorSelectionTabs()
        TabControlMotorSection.Visible = False
        TabControlMotorSection.Controls.Clear()
        listViewPtrList.Clear()
        For Each row As DataRow In originalDataSet.Tables("section_by_asset_id").Rows
            Dim tabPageNew As New TabPage(row("belmemex_as_sect_name"))
            Call loadTabPage(tabPageNew, row("belmemex_as_sect_id"))
            TabControlMotorSection.Controls.Add(tabPageNew)
        Next
        TabControlMotorSection.Visible = True
    End Sub

    ''' <summary>
    ''' Builds a single-column, headerless, single-select list view that fills the tab. The column
    ''' is TabControlMotorSection.Width - 20 wide, e.g. 380 for a 400-pixel control. ColumnHeader1
    ''' is overwritten for each tab, so it only refers to the last one built.
    ''' </summary>
    Private Sub loadTabPage(ByRef tabPageNew As TabPage, ByVal key As String)
        Dim listViewNew As New ListView
        ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        ColumnHeader1.Width = TabControlMotorSection.Width - 20
        listViewNew.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {ColumnHeader1})
        listViewNew.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        listViewNew.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        listViewNew.Dock = System.Windows.Forms.DockStyle.Fill
        listViewNew.View = View.Details
        listViewNew.FullRowSelect = True
        listViewNew.HeaderStyle = ColumnHeaderStyle.None
        listViewNew.MultiSelect = False

        ' Both mouse clicks and key releases, such as arrow keys moving the selection, load the
        ' selected test point into the boxes.
        AddHandler listViewNew.Click, AddressOf listViewNew_Click
        AddHandler listViewNew.KeyUp, AddressOf listViewNew_KeyUp

        Call addTestPointsToListView(listViewNew, key)

        ' Empty sections still get a tab but are left out of listViewPtrList.
        If listViewNew.Items.Count > 0 Then
            listViewPtrList.Add(listViewNew)
        End If

        tabPageNew.Dock = System.Windows.Forms.DockStyle.Fill
        tabPageNew.Controls.Add(listViewNew)
    End Sub

    Private Sub listViewNew_KeyUp(sender As Object, e As KeyEventArgs)
        Call processEvent(sender)
    End Sub

    Private Sub listViewNew_Click(sender As Object, e As EventArgs)
        Call processEvent(sender)
    End Sub

    ''' <summary>
    ''' Shared by the click and key handlers. Loads the selected test point's thresholds and
    ''' remembers its list view and key for upDateOriginalDataSet.
    ''' </summary>
    Private Sub processEvent(sender As Object)
        ' With no selected item (a key in a list where nothing is marked) the boxes stay as they
        ' are. With MultiSelect off there is at most one.
        If CType(sender, ListView).SelectedIndices.Count = 0 Then
            Exit Sub
        End If
        currentlySelectedListView = sender
        Dim selectedlvi As ListViewItem = currentlySelectedListView.Items(currentlySelectedListView.SelectedIndices(0))
        Dim mlocTag As ListViewTag = CType(selectedlvi.Tag, ListViewTag)
        Call loadAAMLocTextBoxes(mlocTag.key, mlocTag.belmemex_eu_name)
        currentlySelectedListViewKey = mlocTag.key
    End Sub

    ''' <summary>
    ''' Shows one test point's thresholds. Every box and unit label is blanked first, so a calc_type
    ''' missing from the rows leaves its box empty. calc_type 1 to 8 picks the box and other values
    ''' are ignored; if two rows share a calc_type, the later one wins. Units appear only beside the
    ''' absolute boxes 1, 2, 5 and 6, not beside the percent boxes.
    ''' </summary>
    Private Sub loadAAMLocTextBoxes(ByVal key As String, ByVal belmemex_eu_name As String)
        Dim filter As String = "belmemex_mloc_base_type_id = '" & key & "'"
        Dim mlocSelectedRows() As DataRow = originalDataSet.Tables("q_belmemex_aa_mlocs_by_user_global").Select(filter)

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

        For Each row As DataRow In mlocSelectedRows

            Select Case CStr(row("calc_type"))
                Case "1"
                    If row("value") Is DBNull.Value Then
                        TextBoxAlertAbove1.Text = ""
                    Else
                        TextBoxAlertAbove1.Text = row("value")
                    End If
                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu1.Text = ""
                    Else
                        LabelEu1.Text = belmemex_eu_name
                    End If

                Case "2"
                    If row("value") Is DBNull.Value Then
                        TextBoxAlertBelow2.Text = ""
                    Else
                        TextBoxAlertBelow2.Text = row("value")
                    End If
                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu2.Text = ""
                    Else
                        LabelEu2.Text = belmemex_eu_name
                    End If

                Case "3"
                    If row("value") Is DBNull.Value Then
                        TextBoxAlertAbovePercent3.Text = ""
                    Else
                        TextBoxAlertAbovePercent3.Text = row("value")
                    End If

                Case "4"
                    If row("value") Is DBNull.Value Then
                        TextBoxAlertBelowPercent4.Text = ""
                    Else
                        TextBoxAlertBelowPercent4.Text = row("value")
                    End If

                Case "5"
                    If row("value") Is DBNull.Value Then
                        TextBoxAlarmAbove5.Text = ""
                    Else
                        TextBoxAlarmAbove5.Text = row("value")
                    End If
                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu5.Text = ""
                    Else
                        LabelEu5.Text = belmemex_eu_name
                    End If

                Case "6"
                    If row("value") Is DBNull.Value Then
                        TextBoxAlarmBelow6.Text = ""
                    Else
                        TextBoxAlarmBelow6.Text = row("value")
                    End If
                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu6.Text = ""
                    Else
                        LabelEu6.Text = belmemex_eu_name
                    End If

                Case "7"
                    If row("value") Is DBNull.Value Then
                        TextBoxAlarmAbovePercent7.Text = ""
                    Else
                        TextBoxAlarmAbovePercent7.Text = row("value")
                    End If

                Case "8"
                    If row("value") Is DBNull.Value Then
                        TextBoxAlarmBelowPercent8.Text = ""
                    Else
                        TextBoxAlarmBelowPercent8.Text = row("value")
                    End If

            End Select

        Next
    End Sub

    ' add test points to the listview
    Private Sub addTestPointsToListView(ByRef listViewNew As ListView, ByVal key As String)

        ' Each item shows the row's display text. Its ListViewTag carries the base type id, used
        ' as the key into q_belmemex_aa_mlocs_by_user_global, and the unit name, with DBNull
        ' turned into an empty string.
        listViewNew.Items.Clear()

        ' search for tmloc rows for specific motor section and insert them into the list view
        Dim testPointsList() As DataRow = originalDataSet.Tables("q_belmemex_aa_mlocs_grp_by_asset_type").Select("belmemex_as_sect_id = '" & key & "'")
        For Each testPointsRow As DataRow In testPointsList
            Dim listItem As New ListViewItem(testPointsRow("display").ToString)
            Dim tag As New ListViewTag
            tag.key = testPointsRow("belmemex_mloc_base_type_id")
            If testPointsRow("belmemex_eu_name") Is DBNull.Value Then
                tag.belmemex_eu_name = ""
            Else
                tag.belmemex_eu_name = testPointsRow("belmemex_eu_name")
            End If

            listItem.Tag = tag
            listViewNew.Items.Add(listItem)
        Next
    End Sub

    ''' <summary>
    ''' Fetches the asset's summary for the org site and UUID, then docks the nameplate panel built
    ''' from it into PanelNP.
    ''' </summary>
    Private Sub loadStatusListView()
        Dim tempDataSet As DataSet = pdo.getBelmeMexAssetSummaryList(asset_org_siteVal, asset_UUIDVal)
        Dim namePlatePanel As Panel = Spreads.CreateNamePlatePanel(_ui, tempDataSet, True, True, True, Nothing, True, Nothing)
        PanelNP.Controls.Add(namePlatePanel)
        namePlatePanel.Dock = DockStyle.Fill
    End Sub

    Private Sub ButtonExit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shared KeyUp for all eight threshold boxes. If a keystroke leaves the box non-numeric,
    ''' isChar undoes it and nothing is written back. Otherwise the whole chain in
    ''' upDateOriginalDataSet runs on every key release.
    ''' </summary>
    Private Sub TextBoxAlertAbove1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBoxAlertAbove1.KeyUp, TextBoxAlarmAbovePercent7.KeyUp, TextBoxAlarmBelowPercent8.KeyUp, TextBoxAlarmBelow6.KeyUp, TextBoxAlertBelowPercent4.KeyUp, TextBoxAlertBelow2.KeyUp, TextBoxAlertAbovePercent3.KeyUp, TextBoxAlarmAbove5.KeyUp
        Dim result As Boolean = isChar(sender)
        If result = True Then
            Exit Sub
        End If
        Call upDateOriginalDataSet()
    End Sub

    ''' <summary>
    ''' Runs on each accepted keystroke. It copies the boxes into the current test point's rows,
    ''' takes the rows Modified since the last AcceptChanges and stores them as updateDataSet.
    ''' Because the diff is always taken against that baseline, updateDataSet holds every edit made
    ''' to this template so far, not only the latest. The first three guards leave the form clean
    ''' while no test point is picked.
    ''' </summary>
    Private Sub upDateOriginalDataSet()
        If currentlySelectedListViewKey Is Nothing Then
            Exit Sub
        End If

        If currentlySelectedListViewKey = "" Then
            Exit Sub
        End If

        If currentlySelectedListView Is Nothing Then
            Exit Sub
        End If
        Me.isFormDirty = True

        Dim selectedlvi As ListViewItem = currentlySelectedListView.Items(currentlySelectedListView.SelectedIndices(0))
        Dim mlocTag As ListViewTag = CType(selectedlvi.Tag, ListViewTag)
        Call unLoadAAMLocTextBoxes(currentlySelectedListViewKey)

        If originalDataSet Is Nothing Then
            Exit Sub
        End If

        Dim changedDataSet As DataSet = getModifiedDataSet(originalDataSet)

        If changedDataSet Is Nothing Then
            Exit Sub
        End If

        updateDataSet = updateTheOtherTwoMlocRows(changedDataSet)

    End Sub

    ''' <summary>
    ''' Returns a copy that holds only the Modified rows, or Nothing when there are none. The copy
    ''' keeps the table names, which updateTheOtherTwoMlocRows looks up.
    ''' </summary>
    Private Function getModifiedDataSet(myDataSet As DataSet) As DataSet
        If myDataSet.HasChanges(DataRowState.Modified) Then

            Dim tempDataSet As DataSet = myDataSet.GetChanges(DataRowState.Modified)

            Return tempDataSet
        Else

            Return Nothing

        End If
    End Function

    ''' <summary>
    ''' Mirror of loadAAMLocTextBoxes: writes each box into the row of the key that has the matching
    ''' calc_type. If the column rejects a value, the empty Catch absorbs the error and that row
    ''' keeps its old value.
    ''' </summary>
    Private Sub unLoadAAMLocTextBoxes(ByVal key As String)
        Dim filter As String = "belmemex_mloc_base_type_id = '" & key & "'"
        Dim mlocUpDateSelectedRows() As DataRow = originalDataSet.Tables("q_belmemex_aa_mlocs_by_user_global").Select(filter)
        For Each row As DataRow In mlocUpDateSelectedRows

            Select Case CStr(row("calc_type"))
                Case "1"
                    Try
                        row("value") = TextBoxAlertAbove1.Text
                    Catch ex As Exception
                    End Try
                Case "2"
                    Try
                        row("value") = TextBoxAlertBelow2.Text
                    Catch ex As Exception
                    End Try
                Case "3"
                    Try
                        row("value") = TextBoxAlertAbovePercent3.Text
                    Catch ex As Exception
                    End Try
                Case "4"
                    Try
                        row("value") = TextBoxAlertBelowPercent4.Text
                    Catch ex As Exception
                    End Try
                Case "5"
                    Try
                        row("value") = TextBoxAlarmAbove5.Text
                    Catch ex As Exception
                    End Try
                Case "6"
                    Try
                        row("value") = TextBoxAlarmBelow6.Text
                    Catch ex As Exception
                    End Try
                Case "7"
                    Try
                        row("value") = TextBoxAlarmAbovePercent7.Text
                    Catch ex As Exception
                    End Try
                Case "8"
                    Try
                        row("value") = TextBoxAlarmBelowPercent8.Text
                    Catch ex As Exception
                    End Try
            End Select

        Next
    End Sub

    ''' <summary>
    ''' For each modified row in the copy, finds the originalDataSet rows with the same base type id
    ''' and calc_type and sets their value to the copy's. Both values go into the filter without
    ''' quotes, as numeric literals. The copy itself is returned and becomes updateDataSet.
    ''' </summary>
    Private Function updateTheOtherTwoMlocRows(newDataSet As DataSet) As DataSet

        If newDataSet Is Nothing Then
            Return Nothing
        End If

        For Each row As DataRow In newDataSet.Tables("q_belmemex_aa_mlocs_by_user_global").Rows

            Dim value As String = row("value")
            Dim key As String = row("belmemex_mloc_base_type_id")
            Dim calc_type As String = row("calc_type")

            Dim filter As String = "(belmemex_mloc_base_type_id = " & key & ") AND (calc_type = " & calc_type & ")"
            Dim mlocUpDateSelectedRows() As DataRow = originalDataSet.Tables("q_belmemex_aa_mlocs_by_user_global").Select(filter)

            For Each updateRow As DataRow In mlocUpDateSelectedRows

                updateRow("value") = value

            Next

        Next

        Return newDataSet
    End Function

    ''' <summary>
    ''' Once loading is done, a new asset type updates activeAsset's site, id and type code and
    ''' reloads the template list.
    ''' </summary>
    Private Sub ComboBoxAssetType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxAssetType.SelectedIndexChanged

        If Not isFormLoaded Then
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor
        mAsssetTypeListDataSet = ComboBoxAssetType.SelectedItem
        activeAsset.as_db_site = mAsssetTypeListDataSet.as_db_site
        activeAsset.as_db_id = mAsssetTypeListDataSet.as_db_id
        activeAsset.as_type_code = mAsssetTypeListDataSet.as_type_code
        loadComboBoxTemplate()

    End Sub

    ''' <summary>
    ''' The new template's data replaces originalDataSet and its tabs are rebuilt before the first
    ''' test point is selected. The save prompt comes afterwards, but updateDataSet is a separate
    ''' copy, so it still carries the edits made before the switch.
    ''' </summary>
    Private Sub ComboBoxTemplate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxTemplate.SelectedIndexChanged
        If Not isFormLoaded Then
            Exit Sub
        End If

        Call runComboBoxTemplate()
        Call setSelectedListView(False)

        If isFormDirty Then
            ' Asks whether to save the pending edits. The dirty flag and the edits are cleared
            ' whichever answer is given.
            Dim confirmation As New FormEditTempWarningConfirmation
            confirmation.ShowDialog(Me)
            If confirmation.isYes Then
                Cursor.Current = Cursors.WaitCursor
                ' With nothing to send, the handler leaves here and the dirty flag stays set.
                If updateDataSet Is Nothing Then
                    Exit Sub
                End If
                pdo.editUserAA(updateDataSet, UI.activeSelection.site.site_code)
                Cursor.Current = Cursors.AppStarting
            End If
            confirmation = Nothing
            Me.isFormDirty = False
            updateDataSet = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Fetches the selected template's thresholds into originalDataSet, resets its baseline with
    ''' AcceptChanges and records the template in mCurrentlySelectedValues, then rebuilds the
    ''' section tabs. If the fetch fails, the tabs are rebuilt from the data held before.
    ''' </summary>
    Private Sub runComboBoxTemplate()

        Cursor.Current = Cursors.WaitCursor

        Try

            Dim currentlySelectedTemplate As New UserTemplateList
            currentlySelectedTemplate = CType(ComboBoxTemplate.SelectedItem, UserTemplateList)

            Dim input As DataSet = BelmemexDataset.GetMultiDataSetForPDOCall("GetUserAAByTmpID")
            Dim newRow As DataRow = input.Tables("GetUserAAByTmpID").NewRow
            newRow("user_g_aa_id") = currentlySelectedTemplate.user_g_aa_id
            input.Tables("GetUserAAByTmpID").Rows.Add(newRow)
            originalDataSet = pdo.getUserAAByTmpID(input)

            originalDataSet.AcceptChanges()
            mCurrentlySelectedValues = currentlySelectedTemplate
            Debug.Write(currentlySelectedTemplate.lc_aa_tmp_id)  ' This must be here to work - somehow the combo box items are bound to the selected item
        Catch ex As Exception
            Debug.DisplayError(ex, "runComboBoxTemplate - e2")
            MessageBox.Show(MultiLang.Translate("An error occurred while trying to gather tamplate data - ") & ex.Message, MultiLang.Translate("Run Combobox Template Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Try
            Call loadMotorSelectionTabs()
        Catch ex As Exception
            Debug.DisplayError(ex, "runComboBoxTemplate - e3")
            MessageBox.Show(MultiLang.Translate("An error occurred while trying to gather motor tabs - ") & ex.Message, MultiLang.Translate("Run Combobox Template Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Cursor.Current = Cursors.AppStarting
    End Sub

    Private Sub FormAssetAA_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call setSelectedListView(True)
    End Sub

    ''' <summary>
    ''' With runFirstTime True it first runs init and stops if init returns False. It then selects
    ''' the first item of the first section with test points and loads its thresholds, so at least
    ''' one section must have a test point. The second load goes through SelectedIndices and reaches
    ''' the same item 0.
    ''' </summary>
    Private Sub setSelectedListView(runFirstTime As Boolean)
        If runFirstTime Then
            If Not init() Then
                Exit Sub
            End If
        End If
        Dim listViewNew As ListView = listViewPtrList(0)
        listViewNew.Select()
        listViewNew.Items(0).Selected = True

        Dim lvt0 As New ListViewTag
        lvt0 = CType(listViewNew.Items(0).Tag, ListViewTag)
        Call loadAAMLocTextBoxes(lvt0.key, lvt0.belmemex_eu_name)

        currentlySelectedListView = listViewNew
        Dim selectedlvi As ListViewItem = currentlySelectedListView.Items(currentlySelectedListView.SelectedIndices(0))
        Dim mlocTag As ListViewTag = CType(selectedlvi.Tag, ListViewTag)
        Call loadAAMLocTextBoxes(mlocTag.key, mlocTag.belmemex_eu_name)
        currentlySelectedListViewKey = mlocTag.key
    End Sub

    ''' <summary>
    ''' Saves the pending edits without closing. Only a successful save clears the dirty flag and
    ''' updateDataSet; after a failure both stay, so a later OK or template switch sends them again.
    ''' </summary>
    Private Sub ButtonAssign_Click(sender As Object, e As EventArgs) Handles ButtonAssign.Click
        Cursor.Current = Cursors.WaitCursor
        Try
            If updateDataSet Is Nothing Then
                Exit Sub
            End If
            pdo.editUserAA(updateDataSet, UI.activeSelection.site.site_code)
            MessageBox.Show(MultiLang.Translate("The Template Settings have been Updated"), MultiLang.Translate("Template"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.isFormDirty = False
            updateDataSet = Nothing
        Catch ex As Exception
            Debug.DisplayError(ex, "Assign Button")
            MessageBox.Show(MultiLang.Translate("An Error occurred while updating the Template Settings"), MultiLang.Translate("Template"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.isFormDirty = True
        End Try
        Cursor.Current = Cursors.AppStarting
    End Sub

    ''' <summary>
    ''' Closes without saving, so edits still held in updateDataSet are dropped.
    ''' </summary>
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Saves pending edits if there are any, then closes whether or not the save worked. When the
    ''' form is dirty but updateDataSet is Nothing, it closes without saving.
    ''' </summary>
    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        If isFormDirty Then
            Cursor.Current = Cursors.WaitCursor
            If updateDataSet Is Nothing Then
                Me.Close()
                Me.Dispose()
                Exit Sub
            End If

            Try
                pdo.editUserAA(updateDataSet, UI.activeSelection.site.site_code)
                MessageBox.Show(MultiLang.Translate("The Template Settings have been Updated"), MultiLang.Translate("Template"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.isFormDirty = False
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("An Error occurred while updating the Template Settings"), MultiLang.Translate("Template"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.isFormDirty = True
            End Try
            Cursor.Current = Cursors.AppStarting
        End If

        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Remembers the box's text on entry so isChar can restore it.
    ''' </summary>
    Private Sub TextBoxAlertAbove1_Enter(sender As Object, e As EventArgs) Handles TextBoxAlertAbove1.Enter, TextBoxAlertBelow2.Enter, TextBoxAlertAbovePercent3.Enter, TextBoxAlertBelowPercent4.Enter, TextBoxAlarmBelow6.Enter, TextBoxAlarmBelowPercent8.Enter, TextBoxAlarmAbove5.Enter, TextBoxAlarmAbovePercent7.Enter
        Me.lastValueInTheTextBox = sender.Text
    End Sub

    ''' <summary>
    ''' Returns True when the box text is not a number. The implicit String-to-Double conversion
    ''' throws for input such as 12a or an empty box, and the box is then reset to the text it had
    ''' on entry. Input such as 12 converts and returns False.
    ''' </summary>
    Private Function isChar(sender As Object) As Boolean
        Dim result As Double
        Dim inputString As String
        inputString = sender.Text
        Try
            result = inputString

            Return False
        Catch ex As Exception
            sender.Text = lastValueInTheTextBox
            Return True
        End Try

    End Function

End Class

End Namespace
