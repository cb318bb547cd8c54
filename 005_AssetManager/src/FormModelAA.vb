' Shows and edits alert and alarm threshold values for measurement locations, grouped by section
' and technology class. loadMotorSelectionTabs builds one outer tab per section and one inner tab
' per technology class, each holding a ListView of items from globalDS. Choosing an item (on Load,
' on inner-tab change, or by click or key in a list) calls loadAAMLocTextBoxes, which fills eight
' text boxes from originalDS and tags each box with its global and asset rows. Pressing Enter in a
' box goes through upDateOriginalDataSet and UpdateDataRow, which range-check the value and add,
' update or delete rows in originalDS's first table. CompairInnerDatasets_InsertMsg compares
' originalDS with compareDS per section and sends a summary through MsgCenter. The datasets must
' be filled and the tabs built before Load runs, because Load selects the first ListView in
' listViewPtrList.
Imports common = belmemex.common
Imports belmemex.util
Partial Public Class FormModelAA
    Inherits Global.belmemex.util.BelmemexForm

#Region "declarations"
    Public isPassed As Boolean = False
    Dim openFormData As Object
    ''' <summary>
    ''' Declared as Object, so the call to methodInterface in CompairInnerDatasets_InsertMsg is
    ''' resolved at run time; the message is skipped while this is Nothing.
    ''' </summary>
    Dim MsgCenter As Object
    ''' <summary>
    ''' Declared as Object; its TextBox_ComboBox_NumbersOnly is called late-bound on every key press
    ''' in a threshold box to decide whether the character is accepted.
    ''' </summary>
    Dim charting As Object


    Dim _mode As Integer = -1 '0=unit.1= train ,2= car
    Dim _modelDBSite As String = ""
    Dim _modelDBID As String = ""
    Dim _modelID As String = ""
    Dim _assetTypeCode As String = ""
    Dim _assetDBID As String = ""
    Dim _assetDBSite As String = ""
    ''' <summary>
    ''' Set only by DataSetHasBeenUpdated; ButtonApply_Click and ButtonOK_Click show their
    ''' confirmation only while it is True, and neither resets it.
    ''' </summary>
    Dim _dataSetUpdated As Boolean 'keeps track if edit has occurred
    ''' <summary>
    ''' Held True for the duration of CheckMinMax, so a nested call returns at once and leaves
    ''' DisplayVal as the caller passed it.
    ''' </summary>
    Dim _inMinMaxCheck As Boolean 'if this is true then dont reset since currectly within min max check
    ''' <summary>
    ''' Filled by checkRights and read right after it in loadMotorSelectionTabs to choose read-only
    ''' or editable inputs.
    ''' </summary>
    Dim _AARight As Boolean = False
    ''' <summary>
    ''' When False, loadMotorSelectionTabs makes every input read-only whatever the rights or
    ''' pending state are.
    ''' </summary>
    Dim _isEditable As Boolean = True
    ''' <summary>
    ''' Holds every ListView that received at least one item, in creation order; FormAssetAA_Load
    ''' selects element 0, so at least one must exist before Load.
    ''' </summary>
    Dim listViewPtrList As New ArrayList

    ''' <summary>
    ''' Together with the key below, this must be set before any edit is accepted;
    ''' upDateOriginalDataSet exits while either is Nothing or the key is empty.
    ''' </summary>
    Dim currentlySelectedListView As ListView
    ''' <summary>
    ''' The belmemex_mloc_base_type_id of the item whose values are shown in the text boxes.
    ''' </summary>
    Dim currentlySelectedListViewKey As String

    ''' <summary>
    ''' Reassigned to a new header for every ListView built in loadTabPage, so after loading it
    ''' refers to the column of the last list created.
    ''' </summary>
    Private WithEvents ColumnHeader1 As ColumnHeader    'the only column header
    Private WithEvents ColumnHeader2 As ColumnHeader

    ''' <summary>
    ''' Only Tables(0) is used; its rows are matched on belmemex_mloc_id, belmemex_as_sect_id and
    ''' calc_type_id, and AddRows, UpdateRows and DeleteRows change it in place.
    ''' </summary>
    Dim originalDS As DataSet   'holds the ALA data that user updates
    ''' <summary>
    ''' Also read here: q_belmemex_aa_mlocs_grp_by_asset_type supplies the list items, and
    ''' q_belmemex_aa_mlocs_by_belmemex_global supplies one row per location and calc type with
    ''' min_value, max_value and decimal_point.
    ''' </summary>
    Dim globalDS As DataSet 'holds the global data tables q_belmemex_aa_global_by_asset_id and q_belmemex_aa_global_by_asset_type 
    Dim assetAADS As DataSet 'holds the assetAA 
    ''' <summary>
    ''' Only the lc_IsPending column of the first row of q_belmemex_aa_user_global_by_model is read,
    ''' to decide whether inputs are editable.
    ''' </summary>
    Dim modelAADS As DataSet 'holds the modelAA 
    ''' <summary>
    ''' Tables(0) is the baseline that CompairInnerDatasets_InsertMsg compares against originalDS,
    ''' matched on the same three key columns.
    ''' </summary>
    Dim compareDS As DataSet 'holds the assetAA or modelAA for comparison
    ''' <summary>
    ''' Its section_by_asset_id table drives the per-section loop that builds change messages.
    ''' </summary>
    Dim dsSectionByAsset As DataSet  'hold the data set section by asset.

#End Region 'end region declaration
    ''' <summary>
    ''' Passes the references and True to the base form before the designer controls are created.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects)
        MyBase.New(references, True)
        InitializeComponent()
    End Sub
    Sub setOpenFormData(ByRef openFormData As Object)
        Me.openFormData = openFormData
    End Sub
    ''' <summary>
    ''' Each write-only setter stores its value unchanged in the matching private field, with no
    ''' check on the value.
    ''' </summary>
    Public WriteOnly Property Setas_db_id() As String
        Set(ByVal value As String)
            _assetDBID = value
        End Set
    End Property
    Public WriteOnly Property Setas_db_site() As String
        Set(ByVal value As String)
            _assetDBSite = value
        End Set
    End Property
    Public WriteOnly Property Setas_type_code() As String
        Set(ByVal value As String)
            _assetTypeCode = value
        End Set
    End Property
    ''' <summary>
    ''' Sent as asset_UUID in each composeWarningLevelChangeMsg built by
    ''' CompairInnerDatasets_InsertMsg.
    ''' </summary>
    Public WriteOnly Property model_id() As String
        Set(ByVal Value As String)
            _modelID = Value
        End Set
    End Property
    ''' <summary>
    ''' Sent as AssetOrgSite in each composeWarningLevelChangeMsg built by
    ''' CompairInnerDatasets_InsertMsg.
    ''' </summary>
    Public WriteOnly Property model_db_site() As String
        Set(ByVal Value As String)
            _modelDBSite = Value
        End Set
    End Property
    Public WriteOnly Property model_db_id() As String
        Set(ByVal Value As String)
            _modelDBID = Value
        End Set
    End Property
    ''' <summary>
    ''' Keeps the first row for each belmemex_as_sect_id and drops later ones, keeping the original
    ''' order. The returned set has only the section_by_asset_type table.
    ''' </summary>
    Private Function RemoveDuplicateSections(ByVal dsSectionByAsset As DataSet) As DataSet
        Dim dr As DataRow
        Dim sectionRows() As DataRow
        Dim belmemex_as_sect_id As String
        Dim dsNew As New DataSet
        ' Clone copies only the schema, so dsNew starts with an empty table that has the same
        ' columns, which copyDataRow relies on.
        dsNew.Tables.Add(dsSectionByAsset.Tables("section_by_asset_type").Clone)
        For Each dr In dsSectionByAsset.Tables("section_by_asset_type").Rows
            belmemex_as_sect_id = dr("belmemex_as_sect_id")
            ' Searches only rows already copied; for input ids A, B, A the first two rows are
            ' copied and the third is skipped, giving A, B.
            sectionRows = dsNew.Tables("section_by_asset_type").Select("belmemex_as_sect_id = '" & belmemex_as_sect_id & "'")
            If sectionRows.Length < 1 Then
                Dim newDR As DataRow = dsNew.Tables("section_by_asset_type").NewRow
                copyDataRow(dr, newDR)
                dsNew.Tables("section_by_asset_type").Rows.Add(newDR)
            End If
        Next
        Return dsNew
    End Function
    ''' <summary>
    ''' Copies all column values by position through ItemArray, so both rows need the same column
    ''' layout; the cloned table guarantees this.
    ''' </summary>
    Private Sub copyDataRow(ByVal row As DataRow, ByRef newRow As DataRow)
        newRow.ItemArray = row.ItemArray
    End Sub

    ''' <summary>
    ''' Builds the two-level tab UI. Each row of SectionByAsset becomes an outer tab. The rows of
    ''' dsSectionAndTechByAsset with the same section id become inner tabs inside it. The edit mode
    ''' is set first.
    ''' </summary>
    Private Sub loadMotorSelectionTabs(SectionByAsset As DataSet, ByVal dsSectionAndTechByAsset As DataSet)

        TabControlMotorSection.Alignment = TabAlignment.Left


        Dim sectionRow As DataRow
        Dim techNewTabPage As TabPage
        Dim techClassRow As DataRow
        Dim techClassRows() As DataRow
        Dim TabControlTech As TabControl

        Dim isPending As String = ""

        ' If the model dataset, table, row or column is missing, the exception is swallowed and
        ' the value is treated as "0".
        Try
            isPending = modelAADS.Tables("q_belmemex_aa_user_global_by_model").Rows(0).Item("lc_IsPending")
        Catch ex As Exception
            isPending = "0"
        End Try


        ' Inputs are editable only when _isEditable and _AARight are both True and it is not the
        ' case that isPending is "0" while getappMode returns 2. Example: editable, right granted
        ' and isPending "1" means editable; the same with isPending "0" in mode 2 means read-only.
        checkRights()
        If _isEditable Then
            If _AARight Then
                If isPending = "0" And UI.getappMode = 2 Then
                    disableUserInput(True)
                Else
                    disableUserInput(False)
                End If
            Else
                disableUserInput(True)
            End If

        Else
            disableUserInput(True)
        End If

        For Each sectionRow In SectionByAsset.Tables("section_by_asset_type").Rows

            Dim sectionTab As TabPage = New TabPage(sectionRow("belmemex_as_sect_name"))

            TabControlTech = New TabControl()
            TabControlTech.Alignment = TabAlignment.Top
            TabControlTech.Dock = DockStyle.Fill
            ' The id is left unquoted here, unlike the quoted id filter in
            ' RemoveDuplicateSections, so the comparison follows the column's own type.
            techClassRows = dsSectionAndTechByAsset.Tables("section_by_asset_type").Select("belmemex_as_sect_id = " & sectionRow("belmemex_as_sect_id"))
            For Each techClassRow In techClassRows
                techNewTabPage = New TabPage(techClassRow("belmemex_class_name"))
                ' The ListView is placed on the page either way; a page whose list stayed empty is
                ' simply not added to the inner tab control.
                If loadTabPage(techNewTabPage, sectionRow("belmemex_as_sect_id"), techClassRow("belmemex_tech_class_id")) Then  ' only adds tab if content items was true
                    TabControlTech.Controls.Add(techNewTabPage)
                End If
            Next
            ' The section tab is added even when none of its technology pages had items, in which
            ' case it holds an empty inner tab control.
            sectionTab.Controls.Add(TabControlTech)
            TabControlMotorSection.Controls.Add(sectionTab)
            ' Each inner tab control gets its own handler, so switching technology pages reloads
            ' the text boxes for that page's first item.
            AddHandler TabControlTech.SelectedIndexChanged, AddressOf Me.TabControlTech_SelectedIndexChanged

        Next
    End Sub
    ''' <summary>
    ''' When getAppMode returns anything other than 1, the right comes from
    ''' agentrights.checkRights(3, ""); in mode 1 it is always granted.
    ''' </summary>
    Private Sub checkRights()
        'rights check
        If UI.getAppMode() <> 1 Then
            _AARight = References.ActiveSelection.agentrights.checkRights(3, "")
        Else
            _AARight = True
        End If

    End Sub

    ''' <summary>
    ''' Passing True makes all eight threshold boxes read-only and disables OK and Apply; passing
    ''' False reverses both.
    ''' </summary>
    Private Sub disableUserInput(ByVal edit As Boolean)
        TextBoxAlertBelow2.ReadOnly = edit
        TextBoxAlarmBelow6.ReadOnly = edit
        TextBoxAlertAbove1.ReadOnly = edit
        TextBoxAlarmAbove5.ReadOnly = edit

        TextBoxAlertBelowPercent4.ReadOnly = edit
        TextBoxAlarmBelowPercent8.ReadOnly = edit
        TextBoxAlertAbovePercent3.ReadOnly = edit
        TextBoxAlarmAbovePercent7.ReadOnly = edit

        ButtonOK.Enabled = Not edit
        ButtonApply.Enabled = Not edit
    End Sub

    ''' <summary>
    ''' Builds a single-column, full-row, single-select ListView for one section and technology
    ''' class, and returns False when it ends up empty so the caller drops the page.
    ''' </summary>
    Private Function loadTabPage(ByRef tabPageNew As TabPage, ByVal key As String, ByVal belmemex_tech_class_id As String) As Boolean
        Dim itemsContentFlag As Boolean = True

        Dim listViewNew As New ListView
        ColumnHeader1 = New ColumnHeader
        ' The column spans the section tab control width minus 20 pixels, and the header is hidden
        ' below, so the list shows only item text.
        ColumnHeader1.Width = TabControlMotorSection.Width - 20
        listViewNew.Columns.AddRange(New ColumnHeader() {ColumnHeader1})
        listViewNew.HideSelection = False
        listViewNew.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        listViewNew.BorderStyle = BorderStyle.FixedSingle
        listViewNew.Dock = DockStyle.Fill
        listViewNew.View = System.Windows.Forms.View.Details
        listViewNew.FullRowSelect = True
        listViewNew.HeaderStyle = ColumnHeaderStyle.None
        listViewNew.MultiSelect = False
        ' Click and KeyUp both go to processEvent, so selecting an item with the mouse or the
        ' arrow keys reloads the text boxes.
        AddHandler listViewNew.Click, AddressOf listViewNew_Click
        AddHandler listViewNew.KeyUp, AddressOf listViewNew_KeyUp
        addTestPointsToListView(listViewNew, key, belmemex_tech_class_id)
        If listViewNew.Items.Count > 0 Then  ' only add listview if items in it
            listViewPtrList.Add(listViewNew)
        Else
            itemsContentFlag = False
        End If

        tabPageNew.Dock = DockStyle.Fill   'fill tab control cells with tabs
        tabPageNew.Controls.Add(listViewNew)

        Return itemsContentFlag
    End Function
    ''' <summary>
    ''' Adds one item per global row matching the section and technology class, sorted by
    ''' ordering_seq. Each item shows the display column, and its tag carries the base type id as
    ''' key, the section id and the unit name.
    ''' </summary>
    Private Sub addTestPointsToListView(ByRef listViewNew As ListView, ByVal key As String, ByVal belmemex_tech_class_id As String)
        listViewNew.Items.Clear()
        Dim globalRow As DataRow
        Dim globalRows() As DataRow
        globalRows = globalDS.Tables("q_belmemex_aa_mlocs_grp_by_asset_type").Select("belmemex_as_sect_id = '" & key & "' and belmemex_tech_class_id = '" & belmemex_tech_class_id & "'", "ordering_seq")
        For Each globalRow In globalRows
            Dim lvi As New ListViewItem(globalRow("display").ToString)

            Dim ltag As New ListViewTag
            ltag.key = globalRow("belmemex_mloc_base_type_id")
            ltag.belmemex_as_sect_id = key
            ' A DBNull unit name is stored as an empty string, so later label assignments always
            ' receive a String.
            If (globalRow("belmemex_eu_name") Is DBNull.Value) Then
                ltag.belmemex_eu_name = ""
            Else
                ltag.belmemex_eu_name = globalRow("belmemex_eu_name")
            End If
            lvi.Tag = ltag
            listViewNew.Items.Add(lvi)

        Next
    End Sub
    ''' <summary>
    ''' Resets all eight boxes, their tags and the four unit labels. Then, for each global row of
    ''' this base type and section, it finds the matching asset row and fills the box whose number
    ''' equals calc_type. Example: a global row with calc_type "5" and an asset value of 12.5 puts
    ''' 12.5 in TextBoxAlarmAbove5 and the unit name in LabelEu5.
    ''' </summary>
    Private Sub loadAAMLocTextBoxes(ByVal key As String, ByVal belmemex_eu_name As String, ByVal belmemex_as_sect_id As String)
        Dim assetKeyRow As DataRow
        Dim globalKeyRows() As DataRow
        Dim assetKeyRows() As DataRow
        globalKeyRows = globalDS.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" & key & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "'")
        TextBoxAlertAbove1.Text = ""
        TextBoxAlertBelow2.Text = ""
        TextBoxAlertAbovePercent3.Text = ""
        TextBoxAlertBelowPercent4.Text = ""

        TextBoxAlarmAbove5.Text = ""
        TextBoxAlarmBelow6.Text = ""
        TextBoxAlarmAbovePercent7.Text = ""
        TextBoxAlarmBelowPercent8.Text = ""

        ' Clearing tags matters: a box with no global row for this item keeps Nothing, and
        ' TextboxAlertKeyPress then rejects every key typed into it.
        TextBoxAlertAbove1.Tag = Nothing
        TextBoxAlertBelow2.Tag = Nothing
        TextBoxAlertAbovePercent3.Tag = Nothing
        TextBoxAlertBelowPercent4.Tag = Nothing
        TextBoxAlarmAbove5.Tag = Nothing
        TextBoxAlarmBelow6.Tag = Nothing
        TextBoxAlarmAbovePercent7.Tag = Nothing
        TextBoxAlarmBelowPercent8.Tag = Nothing

        LabelEu1.Text = ""
        LabelEu2.Text = ""

        LabelEu5.Text = ""
        LabelEu6.Text = ""

        For Each globalKeyRow As DataRow In globalKeyRows   'for each row in The globalKeyRows
            ' Rows whose value is an empty string are ignored, so such a box shows blank and
            ' behaves as if no asset row existed; if several rows match, the first is used.
            assetKeyRows = originalDS.Tables(0).Select("belmemex_mloc_id = '" & globalKeyRow("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type_id = '" & globalKeyRow("calc_type") & "' and value <> ''") 'can only be one result
            Dim tagForUpdate As New TextBoxTag
            Dim value As Single = 0
            If assetKeyRows.Length > 0 Then
                assetKeyRow = assetKeyRows(0)
                ' The stored text is parsed to a Single and then shown through implicit
                ' conversion, so the box displays the number in the current culture's format.
                value = global.belmemex.util.MultiLang.ParseNumberToInvariantCulture(assetKeyRow("value"))
            Else
                assetKeyRow = Nothing
            End If

            Select Case globalKeyRow("calc_type").ToString
                Case "1"
                    If assetKeyRow Is Nothing Then
                        TextBoxAlertAbove1.Text = ""
                    Else
                        TextBoxAlertAbove1.Text = value
                    End If

                    ' The tag keeps the global row even when no asset row exists, so key filtering
                    ' can read decimal_point and a first edit knows which global rows to add.
                    tagForUpdate.RowGlobal = globalKeyRow
                    tagForUpdate.RowAsset = assetKeyRow
                    TextBoxAlertAbove1.Tag = tagForUpdate
                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu1.Text = ""
                    Else
                        LabelEu1.Text = belmemex_eu_name
                    End If
                Case "2"
                    If assetKeyRow Is Nothing Then
                        TextBoxAlertBelow2.Text = ""
                    Else
                        TextBoxAlertBelow2.Text = value
                    End If

                    tagForUpdate.RowGlobal = globalKeyRow
                    tagForUpdate.RowAsset = assetKeyRow
                    TextBoxAlertBelow2.Tag = tagForUpdate
                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu2.Text = ""
                    Else
                        LabelEu2.Text = belmemex_eu_name
                    End If
                ' The percent boxes 3, 4, 7 and 8 have no unit label, so only the tag and text are
                ' set here.
                Case "3"
                    If assetKeyRow Is Nothing Then
                        TextBoxAlertAbovePercent3.Text = ""
                    Else
                        TextBoxAlertAbovePercent3.Text = value
                    End If

                    tagForUpdate.RowGlobal = globalKeyRow
                    tagForUpdate.RowAsset = assetKeyRow
                    TextBoxAlertAbovePercent3.Tag = tagForUpdate
                Case "4"
                    If assetKeyRow Is Nothing Then
                        TextBoxAlertBelowPercent4.Text = ""
                    Else
                        TextBoxAlertBelowPercent4.Text = value
                    End If

                    tagForUpdate.RowGlobal = globalKeyRow
                    tagForUpdate.RowAsset = assetKeyRow
                    TextBoxAlertBelowPercent4.Tag = tagForUpdate
                Case "5"
                    If assetKeyRow Is Nothing Then
                        TextBoxAlarmAbove5.Text = ""
                    Else
                        TextBoxAlarmAbove5.Text = value
                    End If
                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu5.Text = ""
                    Else
                        LabelEu5.Text = belmemex_eu_name
                    End If
                    tagForUpdate.RowGlobal = globalKeyRow
                    tagForUpdate.RowAsset = assetKeyRow
                    TextBoxAlarmAbove5.Tag = tagForUpdate
                Case "6"
                    If assetKeyRow Is Nothing Then
                        TextBoxAlarmBelow6.Text = ""
                    Else
                        TextBoxAlarmBelow6.Text = value
                    End If
                    If belmemex_eu_name Is DBNull.Value Then
                        LabelEu6.Text = ""
                    Else
                        LabelEu6.Text = belmemex_eu_name
                    End If
                    tagForUpdate.RowGlobal = globalKeyRow
                    tagForUpdate.RowAsset = assetKeyRow
                    TextBoxAlarmBelow6.Tag = tagForUpdate
                Case "7"
                    If assetKeyRow Is Nothing Then
                        TextBoxAlarmAbovePercent7.Text = ""
                    Else
                        TextBoxAlarmAbovePercent7.Text = value
                    End If

                    tagForUpdate.RowGlobal = globalKeyRow
                    tagForUpdate.RowAsset = assetKeyRow
                    TextBoxAlarmAbovePercent7.Tag = tagForUpdate
                Case "8"
                    If assetKeyRow Is Nothing Then
                        TextBoxAlarmBelowPercent8.Text = ""
                    Else
                        TextBoxAlarmBelowPercent8.Text = value
                    End If

                    tagForUpdate.RowGlobal = globalKeyRow
                    tagForUpdate.RowAsset = assetKeyRow
                    TextBoxAlarmBelowPercent8.Tag = tagForUpdate
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Marks the dataset as changed and re-enables Apply, regardless of whether disableUserInput
    ''' had disabled it.
    ''' </summary>
    Public Sub DataSetHasBeenUpdated()
        _dataSetUpdated = True
        ButtonApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Accepts an edit only after a list item has been chosen, meaning both
    ''' currentlySelectedListView and a non-empty key are set. The change itself is driven entirely
    ''' by CurrentTag.
    ''' </summary>
    Private Sub upDateOriginalDataSet(ByRef CurrentTag As TextBoxTag, _
                                ByVal Text As String, _
                                ByRef CurrentTextBox As TextBox, _
                                ByVal BoxNumber As Integer)
        If currentlySelectedListViewKey Is Nothing Then
            Exit Sub
        End If
        If currentlySelectedListViewKey = "" Then
            Exit Sub
        End If
        If currentlySelectedListView Is Nothing Then
            Exit Sub
        End If


        Dim lvi As ListViewItem

        Dim ltag As New ListViewTag
        If currentlySelectedListView.SelectedIndices.Count > 0 Then
            lvi = currentlySelectedListView.Items(currentlySelectedListView.SelectedIndices(0))
            ltag = lvi.Tag
        End If

        UpdateDataRow(CurrentTag, Text, CurrentTextBox)
    End Sub
    Private Sub UpdateDataRow(ByRef CurrentTag As TextBoxTag, _
                                ByVal Text As String, _
                                ByRef CurrentTextBox As TextBox)

        ' User has changed a value, if this is the first time for this 
        ' value then we need to create the row and then update, in other
        ' cases we just change the value.

        Dim oldVal As String = ""

        ' An emptied box removes the stored rows when they exist; emptying a box that had no value
        ' changes nothing.
        If Text = "" Then

            If CurrentTag.RowAsset IsNot Nothing Then
                DeleteRows(CurrentTag.RowGlobal("belmemex_mloc_base_type_id"), CurrentTag.RowGlobal("belmemex_as_sect_id"), CurrentTag.RowGlobal("calc_type"), CurrentTag.RowAsset)
            End If

        Else

            Dim CurValue As String

            If CurrentTag.RowAsset Is Nothing Then
                CurValue = ""
            Else
                CurValue = CurrentTag.RowAsset("value")
            End If

            ' Non-numeric text falls back to the current value, so typing "abc" over 10 restores
            ' 10 and leaves the data unchanged.
            If IsNumeric(Text) Then
                ' CheckMinMax writes back through ByRef either the value rounded to decimal_point
                ' places or CurValue when the value is out of range.
                CheckMinMax(oldVal, CSng(Text), CurrentTag.RowGlobal, CurValue) ' - global limits check
            Else
                oldVal = CurValue
            End If
            ' The box is rewritten with the accepted, rounded or reverted value, so it always
            ' shows what will be stored.
            CurrentTextBox.Text = oldVal
            If oldVal <> "" Then  ' not an error in the above check

                ' Is this new or an update.
                If CurrentTag.RowAsset Is Nothing Then
                    ' AddRows sets CurrentTag.RowAsset through ByRef; the caller must copy the tag
                    ' back to the TextBox for the next edit to be treated as an update.
                    AddRows(CurrentTag.RowGlobal("belmemex_mloc_base_type_id"), CurrentTag.RowGlobal("belmemex_as_sect_id"), CurrentTag.RowGlobal("calc_type"), CurrentTag.RowAsset, oldVal)
                ElseIf CurrentTag.RowAsset("value") <> oldVal Then
                    UpdateRows(CurrentTag.RowGlobal("belmemex_mloc_base_type_id"), CurrentTag.RowGlobal("belmemex_as_sect_id"), CurrentTag.RowGlobal("calc_type"), CurrentTag.RowAsset, oldVal)
                End If

            Else 'in the case that minmaxcheck failed text box reverted to old value
                If CurrentTag.RowAsset IsNot Nothing Then 'but valued was changed in past to blank value, need to delete since new value becomes old value
                    DeleteRows(CurrentTag.RowGlobal("belmemex_mloc_base_type_id"), CurrentTag.RowGlobal("belmemex_as_sect_id"), CurrentTag.RowGlobal("calc_type"), CurrentTag.RowAsset)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds one originalDS row for each global row with this base type, section and calc type, so a
    ''' base type mapped to several locations gets the same value for each. TagRowAsset ends up as
    ''' the last row added, or Nothing when no global row matched. The change is flagged either way.
    ''' </summary>
    Private Sub AddRows(ByVal belmemex_mloc_base_type_id As String, ByVal belmemex_as_sect_id As String, ByVal calc_type As String, ByRef TagRowAsset As DataRow, ByVal NewVal As String)
        Dim globalKeyRows() As DataRow
        Dim globalKeyRow As DataRow
        Dim assetKeyRow As DataRow = Nothing
        globalKeyRows = globalDS.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" & belmemex_mloc_base_type_id & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type ='" & calc_type & "'")
        For Each globalKeyRow In globalKeyRows
            assetKeyRow = originalDS.Tables(0).NewRow
            assetKeyRow("belmemex_mloc_id") = globalKeyRow("belmemex_mloc_id")
            assetKeyRow("calc_type_id") = globalKeyRow("calc_type")
            assetKeyRow("severity_rank_id") = globalKeyRow("severity_rank")
            assetKeyRow("belmemex_as_sect_id") = belmemex_as_sect_id
            ' The value is stored through ParseNumberToString, in the same textual form that
            ' loadAAMLocTextBoxes later parses back with ParseNumberToInvariantCulture.
            assetKeyRow("value") = MultiLang.ParseNumberToString(NewVal)
            assetKeyRow("rstat_type_code") = globalKeyRow("rstat_type_code")

            originalDS.Tables(0).Rows.Add(assetKeyRow)
        Next

        DataSetHasBeenUpdated()
        TagRowAsset = assetKeyRow
    End Sub
    ''' <summary>
    ''' For each matching global row, removes the first originalDS row with that location, section
    ''' and calc type, then clears the tag's asset row and flags the change.
    ''' </summary>
    Private Sub DeleteRows(ByVal belmemex_mloc_base_type_id As String, ByVal belmemex_as_sect_id As String, ByVal calc_type As String, ByRef TagRowAsset As DataRow)
        Dim globalKeyRows() As DataRow
        Dim globalKeyRow As DataRow
        Dim assetKeyRow As DataRow
        Dim rowCount As Integer
        globalKeyRows = globalDS.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" & belmemex_mloc_base_type_id & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type ='" & calc_type & "'")
        TagRowAsset = Nothing
        For Each globalKeyRow In globalKeyRows
            rowCount = originalDS.Tables(0).Select("belmemex_mloc_id = '" & globalKeyRow("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type_id = '" & globalKeyRow("calc_type") & "'").Length
            If rowCount > 0 Then
                assetKeyRow = originalDS.Tables(0).Select("belmemex_mloc_id = '" & globalKeyRow("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type_id = '" & globalKeyRow("calc_type") & "'")(0)
                ' Rows.Remove takes the row out of the table entirely rather than marking it
                ' deleted, so it no longer appears in any later Select, including the comparison
                ' in CompairInnerDatasets_InsertMsg.
                originalDS.Tables(0).Rows.Remove(assetKeyRow)
            End If
        Next

        DataSetHasBeenUpdated()
    End Sub
    ''' <summary>
    ''' Writes the new value into the first originalDS row found for each matching global row. It
    ''' expects such a row to exist for each one, because indexing an empty Select result with (0)
    ''' throws.
    ''' </summary>
    Private Sub UpdateRows(ByVal belmemex_mloc_base_type_id As String, ByVal belmemex_as_sect_id As String, ByVal calc_type As String, ByRef TagRowAsset As DataRow, ByVal NewVal As String)
        Dim globalKeyRows() As DataRow
        Dim globalKeyRow As DataRow
        Dim assetKeyRow As DataRow = Nothing
        globalKeyRows = globalDS.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = '" & belmemex_mloc_base_type_id & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type ='" & calc_type & "'")
        For Each globalKeyRow In globalKeyRows
            assetKeyRow = originalDS.Tables(0).Select("belmemex_mloc_id = '" & globalKeyRow("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & belmemex_as_sect_id & "' and calc_type_id = '" & calc_type & "'")(0)
            ' Keeps the column's stored type: a String cell receives the ParseNumberToString form,
            ' and any other cell receives the invariant-culture number.
            If TypeOf assetKeyRow("value") Is String Then
                assetKeyRow("value") = MultiLang.ParseNumberToString(NewVal)
            Else
                assetKeyRow("value") = MultiLang.ParseNumberToInvariantCulture(NewVal)
            End If

        Next

        DataSetHasBeenUpdated()
        TagRowAsset = assetKeyRow
    End Sub

    ''' <summary>
    ''' Rounds the value to the global row's decimal_point places before checking it, and the bounds
    ''' are inclusive. Example: with min 0, max 100 and 1 decimal, 12.34 is accepted as 12.3, while
    ''' 150 keeps OldVal and shows the error. With 0 decimals, 100.4 rounds to 100 and passes.
    ''' </summary>
    Private Sub CheckMinMax(ByRef DisplayVal As String, _
                            ByVal value As Single, _
                            ByVal Row As DataRow, _
                            ByVal OldVal As String)

        If _inMinMaxCheck Then
            Return
        End If
        _inMinMaxCheck = True
        Dim min As Single = Row("min_value")
        Dim max As Single = Row("max_value")
        Dim decimalPt As Integer = Row("decimal_point")
        value = FormatNumber(value, decimalPt)
        If min > value Or max < value Then
            DisplayVal = OldVal
            MessageBox.Show(MultiLang.TranslateFormat("Value must be between {0} and {1}", min, max), MultiLang.Translate("Invalid Number"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            DisplayVal = value
        End If
        _inMinMaxCheck = False
    End Sub

    ''' <summary>
    ''' For each section, compares originalDS, the edited values, against compareDS, the baseline,
    ''' for every global row of that section. It builds added, removed and changed lines and sends
    ''' them, joined by vbCr, as one composeWarningLevelChangeMsg per section.
    ''' </summary>
    Private Sub CompairInnerDatasets_InsertMsg()
        Dim GlobalDR() As DataRow
        Dim DR As DataRow

        Dim AssetDR() As DataRow
        Dim ModelDR() As DataRow

        Dim sectionRow As DataRow

        Dim msgRow As DataRow

        Dim ModelDS As New DataSet
        Dim msgTxt As String
        Dim prefix As String = ""
        Dim msgcomplete As String

        ' This local table records each base type, section and calc type combination already
        ' handled, so that combination is skipped when it appears again.
        ModelDS.Tables.Add("check")
        ModelDS.Tables("check").Columns.Add("belmemex_mloc_base_type_id", GetType(System.String))
        ModelDS.Tables("check").Columns.Add("belmemex_as_sect_id", GetType(System.String))
        ModelDS.Tables("check").Columns.Add("calc_type", GetType(System.String))

        For Each sectionRow In dsSectionByAsset.Tables("section_by_asset_id").Rows
            Dim sectId As String = sectionRow("belmemex_as_sect_id")
            Dim firstMsgFlag As Boolean
            msgcomplete = ""
            firstMsgFlag = False
            GlobalDR = globalDS.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_as_sect_id = '" & sectId & "'")
            For Each DR In GlobalDR
                AssetDR = ModelDS.Tables("check").Select("belmemex_mloc_base_type_id = " & DR("belmemex_mloc_base_type_id") & "and belmemex_as_sect_id = " & DR("belmemex_as_sect_id") & "and calc_type = " & DR("calc_type"))

                If AssetDR.Length > 0 Then
                Else
                    ' Msg does not exist create one.
                    msgTxt = ""
                    ' The calc_type selects the text that begins each line; for a value outside 1
                    ' to 8 the prefix keeps whatever it held from the previous row.
                    Select Case DR("calc_type").ToString
                        Case "1"
                            prefix = MultiLang.Translate("Warning caution above")
                        Case "2"
                            prefix = MultiLang.Translate("Warning caution below")
                        Case "3"
                            prefix = MultiLang.Translate("Change from baseline caution above")
                        Case "4"
                            prefix = MultiLang.Translate("Change from baseline caution below")
                        Case "5"
                            prefix = MultiLang.Translate("Warning alarm above")
                        Case "6"
                            prefix = MultiLang.Translate("Warning alarm below")
                        Case "7"
                            prefix = MultiLang.Translate("Change from baseline alarm above")
                        Case "8"
                            prefix = MultiLang.Translate("Change from baseline alarm below")
                    End Select

                    ModelDR = originalDS.Tables(0).Select("belmemex_mloc_id = '" & DR("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & DR("belmemex_as_sect_id") & "' and calc_type_id = '" & DR("calc_type") & "'")
                    AssetDR = compareDS.Tables(0).Select("belmemex_mloc_id = '" & DR("belmemex_mloc_id") & "' and belmemex_as_sect_id = '" & DR("belmemex_as_sect_id") & "' and calc_type_id = '" & DR("calc_type") & "'")

                    ' A value present only in originalDS is reported as added, one present only in
                    ' compareDS as removed, and one present in both with a different value as
                    ' changed.
                    If ModelDR.Length > 0 And AssetDR.Length <= 0 Then
                        ' Add MSG
                        msgTxt = prefix + MultiLang.TranslateFormat(" value {0} added for {1} on section {2}", ModelDR(0)("value"), DR("display"), sectionRow("belmemex_as_sect_name"))
                        If firstMsgFlag Then
                            msgcomplete = msgcomplete & vbCr & msgTxt
                        Else
                            msgcomplete = msgTxt
                        End If
                        firstMsgFlag = True

                    ElseIf ModelDR.Length <= 0 And AssetDR.Length > 0 Then
                        '  Delete
                        msgTxt = prefix + MultiLang.TranslateFormat(" value {0} removed for {1} on section {2}", AssetDR(0)("value"), DR("display"), sectionRow("belmemex_as_sect_name"))
                        If firstMsgFlag Then
                            msgcomplete = msgcomplete & vbCr & msgTxt
                        Else
                            msgcomplete = msgTxt
                        End If
                        firstMsgFlag = True

                    ElseIf ModelDR.Length > 0 And AssetDR.Length > 0 Then
                        'Update
                        If ModelDR(0)("value") <> AssetDR(0)("value") Then
                            ' Example: baseline 10 and edited 12 for calc_type 5 gives a line like
                            ' "Warning alarm above value changed from 10 to 12 for" followed by
                            ' the item's display text and the section name.
                            msgTxt = MultiLang.TranslateFormat("{0} {1} on section {2}", prefix, MultiLang.TranslateFormat(" value changed from {0} to {1} for", AssetDR(0)("value"), ModelDR(0)("value")) & " " & DR("display").ToString, sectionRow("belmemex_as_sect_name"))
                            If firstMsgFlag Then
                                msgcomplete = msgcomplete & vbCr & msgTxt
                            Else
                                msgcomplete = msgTxt
                            End If
                            firstMsgFlag = True
                        End If
                    End If

                    ' The combination is recorded even when no line was produced, so later global
                    ' rows with the same combination are not compared.
                    msgRow = ModelDS.Tables("check").NewRow
                    msgRow("belmemex_mloc_base_type_id") = DR("belmemex_mloc_base_type_id")
                    msgRow("belmemex_as_sect_id") = DR("belmemex_as_sect_id")
                    msgRow("calc_type") = DR("calc_type")
                    ModelDS.Tables("check").Rows.Add(msgRow)
                End If

            Next
            ' Only sections with at least one line send a message, and only while MsgCenter is
            ' set; section rows with no differences produce nothing.
            If firstMsgFlag Then
                If MsgCenter IsNot Nothing Then
                    Dim mdl5 As New Global.belmemex.util.methodInterfaceObjects.composeWarningLevelChangeMsg()
                    mdl5.msgText = msgcomplete
                    mdl5.AssetOrgSite = _modelDBSite
                    mdl5.asset_UUID = _modelID
                    mdl5.belmemex_as_sect_id = sectId
                    MsgCenter.methodInterface("composeWarningLevelChangeMsg", mdl5)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' When an edit has been flagged, disables Apply and shows the confirmation. The flag is not
    ''' cleared, so Apply is enabled again only by a later edit, which also leads to the
    ''' confirmation being shown again.
    ''' </summary>
    Private Sub ButtonApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonApply.Click
        Try
            If _dataSetUpdated = True Then
                ButtonApply.Enabled = False
                MessageBox.Show(MultiLang.Translate("Alert Alarm Settings have been Updated"), MultiLang.Translate("Alert Alarm"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An Error occurred while updating Alert Alarm"), MultiLang.Translate("Alert Alarm"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the same confirmation as Apply when an edit has been flagged, then closes and disposes
    ''' the form.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click

        Try
            If _dataSetUpdated = True Then
                ButtonApply.Enabled = False
                MessageBox.Show(MultiLang.Translate("Alert Alarm Settings have been Updated"), MultiLang.Translate("Alert Alarm"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An Error occurred while updating Alert Alarm"), MultiLang.Translate("Alert Alarm"), MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub ButtonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Selects the first item of the first non-empty list and fills the text boxes for it. This
    ''' fails unless loadMotorSelectionTabs has produced at least one ListView before the form
    ''' loads.
    ''' </summary>
    Private Sub FormAssetAA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lv1 As ListView = CType(listViewPtrList(0), ListView)
        lv1.Select()
        lv1.Items(0).Selected = True
        currentlySelectedListView = lv1

        Dim lvi As ListViewItem

        lvi = currentlySelectedListView.Items(currentlySelectedListView.SelectedIndices(0))
        Dim ltag As New ListViewTag
        ltag = lvi.Tag
        loadAAMLocTextBoxes(ltag.key, ltag.belmemex_eu_name, ltag.belmemex_as_sect_id)
        ' The key is set only after the boxes and their tags are loaded, so edits become possible
        ' only once the tags exist.
        currentlySelectedListViewKey = ltag.key

    End Sub
    ''' <summary>
    ''' Only Enter commits an edit. The tag is a Structure, so it is copied out of Tag, changed
    ''' during the update, and written back afterwards; without the write-back, a newly added or
    ''' deleted asset row would be lost and the next edit would act on stale rows.
    ''' </summary>
    Private Sub TextBoxAlertKeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByVal boxNumber As Integer)
        If e.KeyCode = Keys.Enter Then
            Dim textValue As String = sender.text
            Dim CurrentTag As New TextBoxTag

            CurrentTag = sender.tag

            upDateOriginalDataSet(CurrentTag, textValue, CType(sender, TextBox), boxNumber)
            sender.tag = CurrentTag
        End If
    End Sub

    ''' <summary>
    ''' Each box passes its own number, 1 to 8, the same numbering loadAAMLocTextBoxes uses for
    ''' calc_type.
    ''' </summary>
    Private Sub TextBoxAlertAbove1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAlertAbove1.KeyUp
        TextBoxAlertKeyUp(sender, e, 1)
    End Sub

    Private Sub TextBoxAlertBelow2_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAlertBelow2.KeyUp
        TextBoxAlertKeyUp(sender, e, 2)
    End Sub

    Private Sub TextBoxAlertAbovePercent3_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAlertAbovePercent3.KeyUp
        TextBoxAlertKeyUp(sender, e, 3)
    End Sub

    Private Sub TextBoxAlertBelowPercent4_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAlertBelowPercent4.KeyUp
        TextBoxAlertKeyUp(sender, e, 4)
    End Sub

    Private Sub TextBoxAlarmAbove5_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAlarmAbove5.KeyUp
        TextBoxAlertKeyUp(sender, e, 5)
    End Sub

    Private Sub TextBoxAlarmBelow6_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAlarmBelow6.KeyUp
        TextBoxAlertKeyUp(sender, e, 6)
    End Sub

    Private Sub TextBoxAlarmAbovePercent7_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAlarmAbovePercent7.KeyUp
        TextBoxAlertKeyUp(sender, e, 7)
    End Sub

    Private Sub TextBoxAlarmBelowPercent8_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAlarmBelowPercent8.KeyUp
        TextBoxAlertKeyUp(sender, e, 8)
    End Sub

    ''' <summary>
    ''' Rejects every key while the box has no global row. Otherwise it asks charting to accept or
    ''' reject the character using the given length limit and the row's decimal_point, and sets
    ''' Handled to the opposite of that answer.
    ''' </summary>
    Private Sub TextboxAlertKeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs, ByVal numberLimit As Integer)
        Const NumericOnly As Boolean = True       ' Only with "integer" are additional characters like "." allowed
        Dim CurrentTag As New TextBoxTag

        CurrentTag = sender.tag


        If CurrentTag.RowGlobal Is Nothing Then
            e.Handled = True
            Exit Sub
        End If
        Dim decimalPt As Integer = CurrentTag.RowGlobal("decimal_point")

        e.Handled = Not charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, numberLimit, decimalPt, NumericOnly)

    End Sub


    ''' <summary>
    ''' The absolute-value boxes, 1, 2, 5 and 6, allow a limit of 5.
    ''' </summary>
    Private Sub TextBoxAlertAbove1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxAlertAbove1.KeyPress
        TextboxAlertKeyPress(sender, e, 5)
    End Sub
    Private Sub TextBoxAlertBelow2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxAlertBelow2.KeyPress
        TextboxAlertKeyPress(sender, e, 5)
    End Sub

    ''' <summary>
    ''' The percent boxes, 3, 4, 7 and 8, allow a limit of 3.
    ''' </summary>
    Private Sub TextBoxAlertAbovePercent3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxAlertAbovePercent3.KeyPress
        TextboxAlertKeyPress(sender, e, 3)
    End Sub

    Private Sub TextBoxAlertBelowPercent4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxAlertBelowPercent4.KeyPress
        TextboxAlertKeyPress(sender, e, 3)
    End Sub

    Private Sub TextBoxAlarmAbove5_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxAlarmAbove5.KeyPress
        TextboxAlertKeyPress(sender, e, 5)
    End Sub
    Private Sub TextBoxAlarmBelow6_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxAlarmBelow6.KeyPress
        TextboxAlertKeyPress(sender, e, 5)
    End Sub

    Private Sub TextBoxAlarmAbovePercent7_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxAlarmAbovePercent7.KeyPress
        TextboxAlertKeyPress(sender, e, 3)
    End Sub
    Private Sub TextBoxAlarmBelowPercent8_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxAlarmBelowPercent8.KeyPress
        TextboxAlertKeyPress(sender, e, 3)
    End Sub
    ''' <summary>
    ''' Finds the first ListView on the newly selected technology page, focuses it, selects its
    ''' first item and reloads the text boxes from that item's tag.
    ''' </summary>
    Private Sub TabControlTech_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tabChildElement As Object
        Dim listViewAid As ListView = Nothing

        If sender.tabcount < 1 Then 'probably a barcode window.
            Exit Sub
        End If

        For Each tabChildElement In sender.SelectedTab.Controls
            If TypeOf tabChildElement Is ListView Then
                listViewAid = CType(tabChildElement, ListView)
                Exit For
            End If

        Next
        listViewAid.Select()

        ' When the page's list is empty, the current list, key and text boxes stay on the
        ' previously selected item.
        If listViewAid.Items.Count > 0 Then  ' only add listview if items in it
            listViewAid.Items(0).Selected = True
            currentlySelectedListView = listViewAid

            Dim lvi As ListViewItem

            lvi = currentlySelectedListView.Items(currentlySelectedListView.SelectedIndices(0))
            Dim ltag As New ListViewTag
            ltag = lvi.Tag
            loadAAMLocTextBoxes(ltag.key, ltag.belmemex_eu_name, ltag.belmemex_as_sect_id)
            currentlySelectedListViewKey = ltag.key

        End If
    End Sub
    Private Sub listViewNew_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        processEvent(sender)
    End Sub

    Private Sub listViewNew_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        processEvent(sender)
    End Sub

    ''' <summary>
    ''' Ignores events with no selected item, such as a click on empty space, so the boxes keep
    ''' showing the last item; otherwise it makes this list current and reloads the boxes.
    ''' </summary>
    Private Sub processEvent(ByVal sender As Object)
        If CType(sender, ListView).SelectedIndices.Count = 0 Then
            Exit Sub
        End If
        currentlySelectedListView = sender

        Dim lvi As ListViewItem

        lvi = currentlySelectedListView.Items(currentlySelectedListView.SelectedIndices(0))
        Dim ltag As New ListViewTag
        ltag = lvi.Tag
        loadAAMLocTextBoxes(ltag.key, ltag.belmemex_eu_name, ltag.belmemex_as_sect_id)
        currentlySelectedListViewKey = ltag.key
    End Sub
    ''' <summary>
    ''' The value placed in each threshold TextBox's Tag. RowGlobal holds the global definition row
    ''' with calc_type, the limits and decimal_point. RowAsset holds the matching originalDS row, or
    ''' Nothing while no value is stored.
    ''' </summary>
    Private Structure TextBoxTag
        Dim RowGlobal As DataRow
        Dim RowAsset As DataRow
    End Structure
End Class
