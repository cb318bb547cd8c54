Imports BELMEMEXLibrary = belmemex.util
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormAdvancedSearch
    Inherits BelmemexForm

    ''' <summary>
    ''' These names are shared by every dynamic row panel and by the criticality controls.
    ''' CheckBox_CheckedChanged and GetControlBasedOnName can then find a row's sibling controls by
    ''' name within one parent.
    ''' </summary>
    Const checkBoxLessThanName As String = "cbLess"
    Const checkBoxEqualName As String = "cbEqual"
    Const checkBoxGreaterThanName As String = "cbGreater"
    Const testComboBoxName As String = "testComboBox"
    Const textBoxValueName As String = "txtValue"

    ''' <summary>
    ''' Bound late as Object. btnBack_Click shows it again and OnClosing calls CloseFromChild on it,
    ''' so whatever is assigned must expose Show, BringToFront, Refresh and CloseFromChild.
    ''' </summary>
    Public FormSearchRef As Object
    ''' <summary>
    ''' Fetched in forminitialize and used only by TextBoxNum_KeyPress. It must be set before any
    ''' numeric value box receives a key.
    ''' </summary>
    Private _charting As Object

    Private _assetManagerChildRef As Object
    Private _cboTestGroupBoxControl As ComboBox  'this dynamically adds to the screen

    ''' <summary>
    ''' An empty string in these search ids means no selection. The combo box handlers set them from
    ''' the Tag row of the chosen item and reset them to "" when the blank item is chosen.
    ''' </summary>
    Private _belmemex_as_type_idsearch As String = ""
    Private _serial_numbersearch As String = ""
    Private _model_numbersearch As String = ""
    Private _lc_manu_idsearch As String = ""
    Private _belmemex_as_sect_idsearch As String = ""
    Private _test_type_idsearch As String = ""
    ''' <summary>
    ''' Holds the last test type passed to BuildGroupBox. The reset handlers leave it as it is, and
    ''' fillSearchCriteria reads it to look up the test options.
    ''' </summary>
    Private _test_type_id As String = ""
    Private _gmt_eventsearch As String = ""
    Private _site_code_val As String
    Private _site_name As String
    Private _datesearchtypesearch As Integer = 0
    Private _match_allsearch As Boolean = False
    Private _search_allsearch As Boolean = True
    ''' <summary>
    ''' Set to True only by CloseFromParent, so that OnClosing does not call back into the parent
    ''' that started the close. forminitialize resets it to False.
    ''' </summary>
    Private _closeFromParent_val As Boolean
    ''' <summary>
    ''' Filled by forminitialize from the definition XML. Its tables chrData, criticality, numData,
    ''' asset_num_data, options and mlocs drive the limits on key presses and the dynamic rows.
    ''' </summary>
    Private _dsAdvanceSearchSetup As System.Data.DataSet = New DataSet
    Private _dsSearchTemplate As DataSet
    ''' <summary>
    ''' Checked by TextBox_preventIllegalChar, which is wired through Handles to txtCriticality
    ''' only.
    ''' </summary>
    Private _disallowedSpecialCharacters As Char() = {" "c, "'"c, """"c, "<"c, ">"c, "%"c, "\"c}

    ''' <summary>
    ''' Only builds the designer controls. No data is loaded and no dynamic handlers are attached
    ''' until forminitialize is called.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects)
        MyBase.New(references, True)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The setter discards every value, so the form always reports the base MaximumSize, and
    ''' assignments from the designer or from callers have no effect.
    ''' </summary>
    Public Overrides Property MaximumSize() As System.Drawing.Size
        Get
            Return MyBase.MaximumSize
        End Get
        Set(ByVal value As System.Drawing.Size)
        End Set
    End Property
    ''' <summary>
    ''' AssemblyLocation is the folder under which forminitialize and fillSearchCriteria each read
    ''' Req\AdvancedSearchDef.xml.
    ''' </summary>
    Public WriteOnly Property setlocation() As String
        Set(ByVal value As String)
            AssemblyLocation = value
        End Set
    End Property

    Public WriteOnly Property setSearchRef() As Object
        Set(ByVal value As Object)
            FormSearchRef = value
        End Set
    End Property


    Public WriteOnly Property setSiteCode() As String
        Set(ByVal value As String)
            _site_code_val = value
        End Set
    End Property
    ''' <summary>
    ''' forminitialize copies this name into lblsite, so it has to be set before that call.
    ''' </summary>
    Public WriteOnly Property setSiteName() As String
        Set(ByVal value As String)
            _site_name = value
        End Set
    End Property

    ''' <summary>
    ''' Runs the setup steps in dependency order. The XML is read first because the name-plate
    ''' builder, the Tag rows and the criticality limits all read its tables. Any exception is
    ''' passed to Debug.DisplayError and skips every step after the one that failed.
    ''' </summary>
    Public Sub forminitialize()
        Try

            ' The site-only option starts checked and hidden. It becomes visible only when the
            ' enterprise override check passes for the licensed enterprise.
            searchSiteOnlyCB.Checked = True
            searchSiteOnlyCB.Visible = False
            _dsAdvanceSearchSetup.ReadXml(System.IO.Path.Combine(AssemblyLocation, "Req", "AdvancedSearchDef.xml"))
            If Global.belmemex.util.enterpriseOverride.isIDAEnterpriseOverride(UI.licensing.EnterpriseID) Then
                searchSiteOnlyCB.Visible = True
            End If


            lblsite.Text = MultiLang.TranslateFormat("Site Name: {0}", _site_name)
            _closeFromParent_val = False

            _charting = UI.getComponentRef("Charting")

            Dim allSnTypes As DataSet = PdO.getBelmeMexAssetTypesList
            Dim manualBuilded As DataRow()

            ' Needs _dsAdvanceSearchSetup already loaded, because it reads the asset_num_data and
            ' numData tables.
            BuildNamePlateNCType()


            FillAssetTypeComboBox(allSnTypes)
            FillManufacturerComboBox()
            ' All three text fields share the first chrData row as their Tag. TextBoxChar_KeyPress
            ' reads its max column as the length limit. If chrData has no rows, indexing (0)
            ' throws, and the outer Catch handles it.
            manualBuilded = _dsAdvanceSearchSetup.Tables("chrData").Select()


            txtSerialNumber.Tag = manualBuilded(0)
            txtModelNumber.Tag = manualBuilded(0)
            txtFrame.Tag = manualBuilded(0)
            AddHandler txtSerialNumber.KeyPress, New KeyPressEventHandler(AddressOf TextBoxChar_KeyPress)
            AddHandler txtModelNumber.KeyPress, New KeyPressEventHandler(AddressOf TextBoxChar_KeyPress)
            AddHandler txtFrame.KeyPress, New KeyPressEventHandler(AddressOf TextBoxChar_KeyPress)

            SetUpDateTimePicker()

            manualBuilded = _dsAdvanceSearchSetup.Tables("criticality").Select()
            ' txtCriticality gets the criticality row for its length limit. It also already runs
            ' TextBox_preventIllegalChar through Handles, so both key handlers act on each key
            ' press.
            txtCriticality.Tag = manualBuilded(0)

            ' Setting Checked to False raises no CheckedChanged when it is already False, so the
            ' date controls are disabled explicitly here.
            useDateCB.Checked = False
            enableDisableSearchAfterDate(False)

            AddHandler txtCriticality.KeyPress, New KeyPressEventHandler(AddressOf TextBoxChar_KeyPress)

            ' The criticality check boxes and value box are renamed to the shared row names so
            ' that CheckBox_CheckedChanged handles them like a dynamic row. This relies on all
            ' four controls sharing one parent container.
            cbCritLess.Name = checkBoxLessThanName
            AddHandler cbCritLess.CheckedChanged, AddressOf CheckBox_CheckedChanged
            cbCritEqual.Name = checkBoxEqualName
            AddHandler cbCritEqual.CheckedChanged, AddressOf CheckBox_CheckedChanged
            cbCritGreater.Name = checkBoxGreaterThanName
            AddHandler cbCritGreater.CheckedChanged, AddressOf CheckBox_CheckedChanged

            txtCriticality.Name = textBoxValueName

            ' The drive fields stay disabled until hasDriveDB is checked.
            enableDisableDriveOnAssetFields(False)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Each item is a throwaway ComboBox used only as a holder: DisplayMember "Text" shows its
    ''' Text, and its Tag carries the asset type DataRow. The leading blank item has a Nothing Tag,
    ''' which ComboBoxAssetType_SelectedIndexChanged treats as no asset type.
    ''' </summary>
    Private Sub FillAssetTypeComboBox(asset_type_dataset As DataSet)
        ComboBoxAssetType.Items.Clear()
        ComboBoxAssetType.DisplayMember = "Text"
        ComboBoxAssetType.Visible = True

        Dim row As DataRow
        Dim cmb As ComboBox

        cmb = New ComboBox
        cmb.Text = ""
        cmb.Tag = Nothing
        ComboBoxAssetType.Items.Add(cmb)

        For Each row In asset_type_dataset.Tables("asset_type_list").Rows
            cmb = New ComboBox
            cmb.Text = row("name")
            cmb.Tag = row
            ComboBoxAssetType.Items.Add(cmb)
        Next

    End Sub

    ''' <summary>
    ''' Uses the same holder pattern as the asset type list: company_name is displayed, the
    ''' manufacturer row is kept in Tag, and the blank first item means any manufacturer.
    ''' </summary>
    Private Sub FillManufacturerComboBox()
        Dim all_manuf As DataSet = PdO.getManufList

        ComboBoxManufacturer.Items.Clear()
        ComboBoxManufacturer.DisplayMember = "Text"
        ComboBoxManufacturer.Visible = True

        Dim row As DataRow
        Dim cmb As ComboBox

        cmb = New ComboBox
        cmb.Text = ""
        cmb.Tag = Nothing
        ComboBoxManufacturer.Items.Add(cmb)
        For Each row In all_manuf.Tables("manufacturer").Rows
            cmb = New ComboBox
            cmb.Text = row("company_name")
            cmb.Tag = row
            ComboBoxManufacturer.Items.Add(cmb)
        Next

    End Sub

    ''' <summary>
    ''' If fetching the NC type list fails, a message is shown and execution continues, so
    ''' LoadControlsFor_As_NP is still called with a Nothing dataset.
    ''' </summary>
    Private Sub BuildNamePlateNCType()
        Dim as_nc_type_dataset As DataSet = Nothing

        Try
            pnl_NP_NC.Controls.Clear()
            as_nc_type_dataset = PdO.GetAssetNCTypeList
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Failed to load NamePlateNCTypeIdDef.xml"))
        End Try

        LoadControlsFor_As_NP(_dsAdvanceSearchSetup, as_nc_type_dataset)
    End Sub

    ''' <summary>
    ''' Uses the application's first date and time patterns unless UseLocal is set, in which case it
    ''' uses the current culture's short date and long time patterns. The default value is midnight
    ''' three months before today, because Today carries no time part.
    ''' </summary>
    Private Sub SetUpDateTimePicker()
        dtpTestDate.Format = DateTimePickerFormat.Custom
        If UI.DateTimeFormat.UseLocal = False Then
            dtpTestDate.CustomFormat = UI.DateTimeFormat.DatePattern(0) + " " + UI.DateTimeFormat.TimePattern(0)
        Else
            Dim m_dateTimeFormatInfo As New Globalization.DateTimeFormatInfo
            dtpTestDate.CustomFormat = Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern & " " & Globalization.DateTimeFormatInfo.CurrentInfo.LongTimePattern
        End If

        dtpTestDate.Value = Today.AddMonths(-3)
    End Sub

    Private Sub btnSearch_Click(sender As System.Object, e As System.EventArgs) Handles btnSearch.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Exceptions from the search are reported here; Finally restores the cursor in every
            ' case.
            DoAdvancedSearch()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Error running advanced search: ") & ex.Message, MultiLang.Translate("Advanced Search"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The form is hidden instead of closed, so every criterion and dynamic row survives until the
    ''' parent shows this form again.
    ''' </summary>
    Private Sub btnBack_Click(sender As System.Object, e As System.EventArgs) Handles btnBack.Click

        Me.Hide()
        FormSearchRef.Show()
        FormSearchRef.BringToFront()
        FormSearchRef.Refresh()
    End Sub

    ''' <summary>
    ''' Adds one row panel per asset_num_data definition, each docked to the top of pnl_NP_NC. Each
    ''' row holds a point name label, less, equal and greater check boxes at fixed x offsets, a
    ''' value box that starts grey to mark it as unused, and an optional units label. The panel's
    ''' panelTag records where GetDynamicPanelData writes the row.
    ''' </summary>
    Private Sub LoadControlsFor_As_NP(ByVal asset_num_data_dataset As DataSet, ByVal as_nc_type_dataset As DataSet)
        Dim dr As DataRow
        Dim rowTagCollection As panelTag
        Dim pnl As Panel
        Dim point_name_lbl As Label
        Dim units_name_lbl As Label
        Dim cbLess As CheckBox
        Dim cbEqual As CheckBox
        Dim cbGreater As CheckBox
        Dim tb As TextBox


        ' Every value box is given the first numData row as its Tag. That row's max_digits and
        ' decimal_point limit typing in TextBoxNum_KeyPress.
        Dim serachTemplateRows As DataRow() = asset_num_data_dataset.Tables("numData").Select


        For Each dr In asset_num_data_dataset.Tables("asset_num_data").Rows

            rowTagCollection = New panelTag

            ' Each definition row must have a matching NC type row, because nocDataRow(0) is read
            ' without checking the length. The id is placed unquoted into the filter, so it is
            ' compared as a number.
            Dim nocDataRow As DataRow() = as_nc_type_dataset.Tables("q_belmemex_as_nc_type_list").Select("belmemex_as_nc_type_id = " & dr("belmemex_as_nc_type_id"))
            pnl = New Panel
            pnl.Height = 20
            pnl.Dock = DockStyle.Top

            pnl_NP_NC.Controls.Add(pnl)

            point_name_lbl = New Label
            point_name_lbl.Height = 20
            point_name_lbl.Top = 0
            point_name_lbl.Left = 0

            point_name_lbl.Text = nocDataRow(0)("belmemex_point_name")
            point_name_lbl.Tag = dr
            point_name_lbl.TextAlign = ContentAlignment.MiddleLeft
            point_name_lbl.AutoSize = True
            pnl.Controls.Add(point_name_lbl)

            cbLess = New CheckBox
            cbLess.Top = 0
            cbLess.Left = 134
            cbLess.Width = 20
            cbLess.Height = 20
            cbLess.Name = checkBoxLessThanName
            AddHandler cbLess.CheckedChanged, AddressOf CheckBox_CheckedChanged
            pnl.Controls.Add(cbLess)

            cbEqual = New CheckBox
            cbEqual.Top = 0
            cbEqual.Left = 158
            cbEqual.Width = 20
            cbEqual.Height = 20
            cbEqual.Name = checkBoxEqualName
            AddHandler cbEqual.CheckedChanged, AddressOf CheckBox_CheckedChanged
            pnl.Controls.Add(cbEqual)

            cbGreater = New CheckBox
            cbGreater.Top = 0
            cbGreater.Left = 182
            cbGreater.Width = 20
            cbGreater.Height = 20
            cbGreater.Name = checkBoxGreaterThanName
            AddHandler cbGreater.CheckedChanged, AddressOf CheckBox_CheckedChanged
            pnl.Controls.Add(cbGreater)

            tb = New TextBox
            tb.Top = 0
            tb.Left = 206
            tb.Width = 80
            tb.Height = 20
            tb.Name = textBoxValueName
            tb.Tag = serachTemplateRows(0)

            tb.BackColor = Color.LightGray
            AddHandler tb.KeyPress, AddressOf TextBoxNum_KeyPress
            pnl.Controls.Add(tb)



            ' The units label is added only when the abbreviation is neither DBNull nor Nothing.
            ' Otherwise the value box is the last control in the row.
            If nocDataRow(0)("belmemex_eu_name_abbr") Is DBNull.Value Then
                'do Nothing
            Else
                'Don't Show () 
                If nocDataRow(0)("belmemex_eu_name_abbr") Is Nothing Then
                    'Do Nothing
                Else
                    units_name_lbl = New Label
                    units_name_lbl.Top = 0
                    units_name_lbl.Left = 289
                    units_name_lbl.Width = 40
                    units_name_lbl.Height = 20
                    units_name_lbl.Text = nocDataRow(0)("belmemex_eu_name_abbr")
                    units_name_lbl.TextAlign = ContentAlignment.MiddleLeft
                    pnl.Controls.Add(units_name_lbl)
                End If

            End If

            ' The search template keeps the operator in its constraint column and the typed value
            ' in data_value. The ID is matched against IDColumn when the row is written.
            rowTagCollection.rowTag = dr
            rowTagCollection.constraintColumn = "constraint"

            ' The search template keys name-plate rows by as_nc_type_id, while the definition row
            ' uses belmemex_as_nc_type_id.
            rowTagCollection.IDColumn = "as_nc_type_id"
            rowTagCollection.ID = dr("belmemex_as_nc_type_id")

            ' The comparison ignores case, so both "n" and "N" send the row to dsNPNum. Any other
            ' value, including "c", sends it to dsNPChr.
            If dr("num_or_chr").tolower() = "n" Then
                rowTagCollection.searchTable = "dsNPNum"
            Else
                rowTagCollection.searchTable = "dsNPChr"
            End If
            rowTagCollection.ValueColumn = "data_value"

            pnl.Tag = rowTagCollection

        Next
    End Sub

    ''' <summary>
    ''' A generic builder for test rows. It takes the definition rows of table_name whose section
    ''' and test_type_id match the given strings and adds one row panel each to main_panel. The
    ''' layout and handlers match the name-plate rows, with wider label spacing. The panelTag is
    ''' filled from the key and search table names passed in.
    ''' </summary>
    Private Sub LoadControlsForTestPanels(ByRef main_panel As Panel, ByVal advanced_search_setup_dataset As DataSet, ByVal table_name As String, ByVal label_column_name As String, ByVal units_column_name As String, ByVal search_table_name As String, ByVal key_column_name As String, ByVal key_column_row_name As String, ByVal section_value As String, ByVal test_type_id As String)
        Dim dr As DataRow
        Dim pnl As Panel
        Dim mloc_name_lbl As Label
        Dim units_name_lbl As Label
        Dim cbLess As CheckBox
        Dim cbEqual As CheckBox
        Dim cbGreater As CheckBox
        Dim tb As TextBox
        Dim rowTagCollection As panelTag

        ' Both values are quoted in the filter, so section and test_type_id are compared as
        ' strings.
        Dim testRows As DataRow() = advanced_search_setup_dataset.Tables(table_name).Select("section = '" & section_value & "' and test_type_id = '" & test_type_id & "'")
        ' As with the name-plate rows, every value box takes the first numData row as its Tag for
        ' digit and decimal limits.
        Dim numDataRows As DataRow() = advanced_search_setup_dataset.Tables("numData").Select

        For Each dr In testRows
            rowTagCollection = New panelTag

            pnl = New Panel
            pnl.Height = 20
            pnl.Dock = DockStyle.Top

            main_panel.Controls.Add(pnl)

            mloc_name_lbl = New Label
            mloc_name_lbl.Width = 150
            mloc_name_lbl.Height = 16
            mloc_name_lbl.Top = 0
            mloc_name_lbl.Left = 0

            mloc_name_lbl.Text = MultiLang.Translate(dr(label_column_name))
            mloc_name_lbl.Tag = dr
            mloc_name_lbl.TextAlign = ContentAlignment.MiddleLeft
            pnl.Controls.Add(mloc_name_lbl)


            cbLess = New CheckBox
            cbLess.Top = 0
            cbLess.Left = 290
            cbLess.Width = 20
            cbLess.Height = 20
            cbLess.Name = checkBoxLessThanName
            AddHandler cbLess.CheckedChanged, AddressOf CheckBox_CheckedChanged
            pnl.Controls.Add(cbLess)


            cbEqual = New CheckBox
            cbEqual.Top = 0
            cbEqual.Left = 312
            cbEqual.Width = 20
            cbEqual.Height = 20
            cbEqual.Name = checkBoxEqualName
            AddHandler cbEqual.CheckedChanged, AddressOf CheckBox_CheckedChanged
            pnl.Controls.Add(cbEqual)

            cbGreater = New CheckBox
            cbGreater.Top = 0
            cbGreater.Left = 338
            cbGreater.Width = 20
            cbGreater.Height = 20
            cbGreater.Name = checkBoxGreaterThanName
            AddHandler cbGreater.CheckedChanged, AddressOf CheckBox_CheckedChanged
            pnl.Controls.Add(cbGreater)

            tb = New TextBox
            tb.Top = 0
            tb.Left = 362
            tb.Width = 80
            tb.Height = 20
            tb.Name = textBoxValueName
            tb.Tag = numDataRows(0)

            AddHandler tb.KeyPress, AddressOf TextBoxNum_KeyPress
            pnl.Controls.Add(tb)

            ' A units label is added only when units_column_name exists in the table and holds a
            ' value. Both callers pass an empty name, which Contains does not find, so those rows
            ' get no units label.
            If Not advanced_search_setup_dataset.Tables(table_name).Columns.Contains(units_column_name) Then
                'do Nothing
            Else
                'Don't Show () 
                If dr(units_column_name) Is DBNull.Value Then
                    'Do Nothing
                Else
                    'Don't Show () 
                    If dr(units_column_name) Is Nothing Then
                        'Do Nothing
                    Else
                        units_name_lbl = New Label
                        units_name_lbl.Top = 0
                        units_name_lbl.Left = 191
                        units_name_lbl.Width = 40
                        units_name_lbl.Height = 20
                        units_name_lbl.Text = dr(units_column_name)
                        units_name_lbl.TextAlign = ContentAlignment.MiddleLeft
                        pnl.Controls.Add(units_name_lbl)
                    End If
                End If
            End If

            rowTagCollection.rowTag = dr
            rowTagCollection.constraintColumn = "constraint"
            ' For the mlocs rows, both the key column and the row column are
            ' belmemex_mloc_base_type_id. With the dsNumData search table, GetDynamicPanelData
            ' also writes multi_mloc_type for these rows.
            rowTagCollection.IDColumn = key_column_name
            rowTagCollection.ID = dr(key_column_row_name)
            rowTagCollection.searchTable = search_table_name
            rowTagCollection.ValueColumn = "data_value"
            pnl.Tag = rowTagCollection
        Next
    End Sub

    ''' <summary>
    ''' Changing the asset type clears the rows, sections and test types that depended on the
    ''' previous choice. The blank item disables both dependent lists. A real type loads its
    ''' sections but leaves the test type list disabled until a section is chosen.
    ''' </summary>
    Private Sub ComboBoxAssetType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxAssetType.SelectedIndexChanged

        resetNumDataPanels()
        cboAssetSection.Items.Clear()
        cboAssetSection.Text = ""
        _belmemex_as_sect_idsearch = ""
        ComboBoxTestType.Items.Clear()
        ComboBoxTestType.Text = ""
        _test_type_idsearch = ""


        If ComboBoxAssetType.SelectedItem.tag Is Nothing Then
            _belmemex_as_type_idsearch = ""
            cboAssetSection.Enabled = False
            ComboBoxTestType.Enabled = False
        Else
            Dim asset_datarow As DataRow = ComboBoxAssetType.SelectedItem.tag
            loadcboAssetSection(asset_datarow)
            cboAssetSection.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Choosing a section loads its test types. The blank item empties the test list and clears the
    ''' section and test ids.
    ''' </summary>
    Private Sub ComboBoxAssetSelection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssetSection.SelectedIndexChanged
        resetNumDataPanels()
        If Not cboAssetSection.SelectedItem.tag Is Nothing Then
            Dim test_datarow As DataRow = cboAssetSection.SelectedItem.tag
            loadComboBoxTestType(test_datarow)
            ComboBoxTestType.Enabled = True
        Else
            ComboBoxTestType.Items.Clear()
            _test_type_idsearch = ""
            _belmemex_as_sect_idsearch = ""
            ComboBoxTestType.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Choosing a real test type builds its row panels. The blank item only clears the test id,
    ''' since resetNumDataPanels has already removed the rows.
    ''' </summary>
    Private Sub ComboBoxTestType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxTestType.SelectedIndexChanged

        resetNumDataPanels()
        If Not ComboBoxTestType.SelectedItem.tag Is Nothing Then
            Dim test_datarow As DataRow = ComboBoxTestType.SelectedItem.tag
            BuildGroupBox(test_datarow)
        Else
            _test_type_idsearch = ""
        End If
    End Sub

    ''' <summary>
    ''' Records the test type, then rebuilds both test panels. If the options table has rows for
    ''' this test, an option combo is created; selecting its first option fills pnlNumData1 with
    ''' that section's rows. pnlNumData2 always gets the rows of section "common". For example, a
    ''' test with options A and B shows A selected, pnlNumData1 holds section A rows and pnlNumData2
    ''' holds the common rows.
    ''' </summary>
    Private Sub BuildGroupBox(ByRef test_type_datarow As DataRow)
        Dim search_type_datarows As DataRow()

        Try
            _test_type_idsearch = test_type_datarow("test_type_id")
            pnlNumData1.Controls.Clear()
            pnlNumData2.Controls.Clear()
            gbTest.Text = test_type_datarow("test_name")
            gbTestData.Text = ""
            gbTestData.Hide()

            _test_type_id = test_type_datarow("test_type_id")

            'checks for test options and builds the option combobox
            search_type_datarows = _dsAdvanceSearchSetup.Tables("options").Select("test_type_id = " & _test_type_id)
            If search_type_datarows.Length > 0 Then
                gbTestData.Visible = True
                addAComboBoxToTestData(search_type_datarows)
            Else
                gbTestData.Visible = False
            End If

            'loads second panel
            LoadControlsForTestPanels(pnlNumData2, _dsAdvanceSearchSetup, "mlocs", "belmemex_mloc_type_name", "", "dsNumData", "belmemex_mloc_base_type_id", "belmemex_mloc_base_type_id", "common", _test_type_id)

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error setting up test options for advanced search: ") & ex.Message, MultiLang.Translate("Advanced Search"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try



    End Sub

    ''' <summary>
    ''' Raised by the option combo created in addAComboBoxToTestData, which is reached late-bound
    ''' through sender. It rebuilds only pnlNumData1, for the chosen section, and shows the section
    ''' name as the gbTestData title. The local _test_type_id hides the field of the same name.
    ''' </summary>
    Private Sub cboTestGroupBoxControl_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim search_type_row As DataRow
        Dim _test_type_id As String
        Dim _section As String

        pnlNumData1.Controls.Clear()
        search_type_row = sender.SelectedItem.tag
        _test_type_id = search_type_row("test_type_id")
        _section = search_type_row("section")
        gbTestData.Text = _section
        LoadControlsForTestPanels(pnlNumData1, _dsAdvanceSearchSetup, "mlocs", "belmemex_mloc_type_name", "", "dsNumData", "belmemex_mloc_base_type_id", "belmemex_mloc_base_type_id", _section, _test_type_id)

    End Sub

    ''' <summary>
    ''' The option combo is emptied and hidden but kept, and addAComboBoxToTestData replaces it
    ''' later. Both test panels are cleared together with their dynamic handlers' controls. Errors
    ''' are reported as an information message.
    ''' </summary>
    Private Sub resetNumDataPanels()
        Try
            If _cboTestGroupBoxControl IsNot Nothing Then
                _cboTestGroupBoxControl.Items.Clear()
                _cboTestGroupBoxControl.Text = ""
                _cboTestGroupBoxControl.Hide()
            End If

            pnlNumData1.Controls.Clear()
            pnlNumData2.Controls.Clear()
            gbTest.Text = ""
            gbTestData.Text = ""
            gbTestData.Hide()

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Unable to Reset the ComboBoxes: ") & ex.Message, MultiLang.Translate("Combo Box Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' The previous combo is unhooked, removed and disposed before the new one is built, so its
    ''' events stop firing. The handler is attached before SelectedIndex is set to 0, which builds
    ''' the first option's rows at once. The caller must pass at least one row, or setting index 0
    ''' throws.
    ''' </summary>
    Private Sub addAComboBoxToTestData(test_search_options_datarow As DataRow())
        lblLessGreater2.Width = 64
        If _cboTestGroupBoxControl IsNot Nothing Then
            RemoveHandler _cboTestGroupBoxControl.SelectedIndexChanged, AddressOf cboTestGroupBoxControl_SelectedIndexChanged
            gbTest.Controls.Remove(_cboTestGroupBoxControl)
            _cboTestGroupBoxControl.Dispose()
        End If
        _cboTestGroupBoxControl = New ComboBox

        _cboTestGroupBoxControl.DisplayMember = "Text"
        _cboTestGroupBoxControl.Name = testComboBoxName
        _cboTestGroupBoxControl.Width = 80
        _cboTestGroupBoxControl.Top = 16
        _cboTestGroupBoxControl.Left = 370
        ' DropDownList limits the choice to listed options, so SelectedItem always holds a Tag row
        ' after the first selection.
        _cboTestGroupBoxControl.DropDownStyle = ComboBoxStyle.DropDownList

        AddHandler _cboTestGroupBoxControl.SelectedIndexChanged, AddressOf cboTestGroupBoxControl_SelectedIndexChanged
        gbTest.Controls.Add(_cboTestGroupBoxControl)

        For Each row In test_search_options_datarow
            Dim cmb = New ComboBox
            cmb.Text = row("section")
            cmb.Tag = row
            _cboTestGroupBoxControl.Items.Add(cmb)
        Next
        _cboTestGroupBoxControl.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Sets the asset type id, then fetches this type's sections. It lists each section name once,
    ''' keeping the first row for each name as the item's Tag. Rows named A, B, A yield the items
    ''' blank, A and B.
    ''' </summary>
    Private Sub loadcboAssetSection(ByRef asset_datarow As DataRow)
        Dim arraySection As New ArrayList
        Dim sectionName As String
        _belmemex_as_sect_idsearch = ""
        cboAssetSection.Items.Clear()
        cboAssetSection.DisplayMember = "Text"

        _belmemex_as_type_idsearch = asset_datarow("belmemex_as_type_id")
        Dim dsAsSection As DataSet
        dsAsSection = PdO.getBelmeMexSectionsByAsTypeList(asset_datarow("as_db_site"), asset_datarow("as_db_id"), asset_datarow("as_type_code"))

        Dim cmb = New ComboBox
        cmb.Text = ""
        cmb.Tag = Nothing
        cboAssetSection.Items.Add(cmb)
        For Each row As DataRow In dsAsSection.Tables("section_by_asset_type").Rows
            sectionName = row("belmemex_as_sect_name")
            If Not arraySection.Contains(sectionName) Then
                arraySection.Add(sectionName)

                cmb = New ComboBox
                cmb.Text = sectionName
                cmb.Tag = row
                cboAssetSection.Items.Add(cmb)
            End If
        Next
    End Sub

    Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)

        ' When the user closes this form, the parent (the search window, none when the menu opened it) is told
        ' through CloseFromChild. CloseFromParent sets the flag before Close so the parent is not called back.
        If Not _closeFromParent_val AndAlso FormSearchRef IsNot Nothing Then
            FormSearchRef.CloseFromChild()
        End If

    End Sub

    ''' <summary>
    ''' The flag is set before Close so that OnClosing skips the CloseFromChild callback. Dispose
    ''' then releases the form and its dynamic controls.
    ''' </summary>
    Public Sub CloseFromParent()
        _closeFromParent_val = True
        Me.Close()
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Blocks any key once the text length reaches the max value of the Tag row, except backspace
    ''' (Chr(8)). With max 10 and ten characters entered, "a" is rejected while backspace still
    ''' deletes. A missing Tag or column raises an exception, which blocks the key.
    ''' </summary>
    Private Sub TextBoxChar_KeyPress(sender As System.Object, e As KeyPressEventArgs)
        Dim sender_row As DataRow

        Try
            sender_row = sender.tag
            If sender.Text.Length >= sender_row("max") And Not e.KeyChar = Chr(8) Then
                e.Handled = True
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            e.Handled = True
        End Try


    End Sub

    ''' <summary>
    ''' Rejects each character in _disallowedSpecialCharacters. It runs in addition to the length
    ''' check that forminitialize attached to the same box.
    ''' </summary>
    Private Sub TextBox_preventIllegalChar(sender As System.Object, e As KeyPressEventArgs) Handles txtCriticality.KeyPress
        For Each illegal_char As Char In _disallowedSpecialCharacters
            If e.KeyChar = illegal_char Then
                e.Handled = True
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' The charting component decides whether the key fits the max_digits and decimal_point limits.
    ''' A True result lets the key through, because Handled is its negation. Errors inside the Try
    ''' block the key.
    ''' </summary>
    Private Sub TextBoxNum_KeyPress(sender As System.Object, e As KeyPressEventArgs)
        Dim sender_row As DataRow

        sender_row = sender.tag

        Try
            e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, sender_row("max_digits"), sender_row("decimal_point"))
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            e.Handled = True
        End Try
    End Sub

    ''' <summary>
    ''' Enforces the operator rules within one row: greater and less exclude each other, and equal
    ''' can combine with either. The value box turns white while any box is checked. When all three
    ''' are unchecked, it turns grey and is cleared.
    ''' </summary>
    Private Sub CheckBox_CheckedChanged(sender As Object, e As System.EventArgs)
        Dim parent_panel As Panel
        Dim tempBoxGreater As CheckBox = Nothing
        Dim tempBoxLess As CheckBox = Nothing
        Dim tempBoxEqual As CheckBox = Nothing

        parent_panel = sender.Parent

        If sender.Name = checkBoxGreaterThanName Then
            tempBoxGreater = sender
            tempBoxEqual = GetControlBasedOnName(parent_panel, checkBoxEqualName)
            tempBoxLess = GetControlBasedOnName(parent_panel, checkBoxLessThanName)
            If tempBoxGreater.Checked And tempBoxLess.Checked Then
                ' Unchecking the less box raises this handler again for that box. The nested call
                ' sees only greater checked and leaves the value box white.
                tempBoxLess.Checked = False
            End If
        ElseIf sender.Name = checkBoxLessThanName Then
            tempBoxLess = sender
            tempBoxEqual = GetControlBasedOnName(parent_panel, checkBoxEqualName)
            tempBoxGreater = GetControlBasedOnName(parent_panel, checkBoxGreaterThanName)
            If tempBoxGreater.Checked And tempBoxLess.Checked Then
                tempBoxGreater.Checked = False
            End If
        ElseIf sender.Name = checkBoxEqualName Then
            tempBoxEqual = sender
            tempBoxGreater = GetControlBasedOnName(parent_panel, checkBoxGreaterThanName)
            tempBoxLess = GetControlBasedOnName(parent_panel, checkBoxLessThanName)
        End If

        ' White is set first. The nested checks below reach the grey branch only when none of the
        ' three boxes is checked.
        parent_panel.Controls(textBoxValueName).BackColor = Color.White

        If tempBoxGreater.Checked And tempBoxEqual.Checked Then
            'Do nothing
        Else
            If tempBoxLess.Checked And tempBoxEqual.Checked Then
                'Do nothing
            Else
                If tempBoxGreater.Checked Then
                    ' Do nothing
                Else
                    If tempBoxLess.Checked Then
                        'Do nothing
                    Else
                        If tempBoxEqual.Checked Then
                            'Do nothing
                        Else
                            parent_panel.Controls(textBoxValueName).BackColor = Color.LightGray
                            parent_panel.Controls(textBoxValueName).Text = ""
                        End If
                    End If
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Turns every row panel in main_panel into search template rows. Greater plus equal gives
    ''' "&gt;=", less plus equal gives "&lt;=", otherwise the single checked box gives "&gt;",
    ''' "&lt;" or "=". A row with an operator but no value triggers one Yes/No prompt, and No
    ''' returns False to stop the search. A row with a value but no operator is skipped.
    ''' </summary>
    Private Function GetDynamicPanelData(ByVal main_panel As Panel, ByRef search_template_dataset As DataSet, ByRef empty_vals_found As Boolean) As Boolean

        Try
            For Each child_panel As Panel In main_panel.Controls
                Dim child_panel_tag As panelTag = child_panel.Tag
                Dim cboInEqualEqual As CheckBox = GetControlBasedOnName(child_panel, checkBoxEqualName)
                Dim cboInEqualGreat As CheckBox = GetControlBasedOnName(child_panel, checkBoxGreaterThanName)
                Dim cboInEqualLess As CheckBox = GetControlBasedOnName(child_panel, checkBoxLessThanName)
                Dim tbxValue As TextBox = GetControlBasedOnName(child_panel, textBoxValueName)

                Dim inequalityString As String
                Dim valueString As String
                If cboInEqualGreat.Checked And cboInEqualEqual.Checked Then
                    inequalityString = ">="
                ElseIf cboInEqualLess.Checked And cboInEqualEqual.Checked Then
                    inequalityString = "<="
                ElseIf cboInEqualGreat.Checked Then
                    inequalityString = ">"
                ElseIf cboInEqualLess.Checked Then
                    inequalityString = "<"
                ElseIf cboInEqualEqual.Checked Then
                    inequalityString = "="
                Else
                    inequalityString = ""
                End If

                valueString = tbxValue.Text.Trim

                If inequalityString <> "" And valueString = "" Then
                    ' empty_vals_found is ByRef, so the prompt appears at most once across all
                    ' panels and calls that share the flag.
                    If Not empty_vals_found Then
                        empty_vals_found = True
                        Dim dialog_result As DialogResult = MessageBox.Show(MultiLang.Translate("Some fields are only partially filled out.  Do you wish to continue the search without these fields?"), MultiLang.Translate("Advanced Search"), MessageBoxButtons.YesNo, MessageBoxIcon.Stop)
                        If dialog_result = Windows.Forms.DialogResult.No Then
                            Return False
                        End If
                    End If
                ElseIf inequalityString <> "" And valueString <> "" Then
                    If child_panel_tag.searchTable = "dsNumData" Then

                        ' Number rows also set multi_mloc_type to "0". For example, greater and
                        ' equal checked with "12.5" adds a row with data_value 12.5 and constraint
                        ' ">=".
                        AddChangeRow(child_panel_tag.searchTable, child_panel_tag.IDColumn, child_panel_tag.ID, search_template_dataset, child_panel_tag.ValueColumn, valueString, True, child_panel_tag.constraintColumn, inequalityString, True, "multi_mloc_type", 0)
                    Else

                        AddChangeRow(child_panel_tag.searchTable, child_panel_tag.IDColumn, child_panel_tag.ID, search_template_dataset, child_panel_tag.ValueColumn, valueString, True, child_panel_tag.constraintColumn, inequalityString)

                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Error setting up search: ") & ex.Message, MultiLang.Translate("Advanced Search"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks one row panel. It returns True only when both an operator and a value are present. A
    ''' row with only one of the two triggers a single Yes/No prompt, and No sets do_search to
    ''' False. Unlike GetDynamicPanelData, a value with no operator also counts as partial here.
    ''' </summary>
    Private Function EmptyValuesCheck(ByVal parent_panel As Panel, ByRef empty_vals_found As Boolean, ByRef do_search As Boolean) As Boolean
        Dim valueString As String

        Try
            EmptyValuesCheck = False
            do_search = True

            Dim child_panel_tag As panelTag = parent_panel.Tag
            Dim tbxValue As TextBox = GetControlBasedOnName(parent_panel, textBoxValueName)

            Dim inequalityString = GetInEqualityString(parent_panel)
            valueString = tbxValue.Text.Trim

            ' And binds tighter than Or, so this reads (no operator and a value) or (an operator
            ' and no value).
            If inequalityString = "" And valueString <> "" Or inequalityString <> "" And valueString = "" Then
                If Not empty_vals_found Then
                    empty_vals_found = True
                    Dim dialog_result As DialogResult = MessageBox.Show(MultiLang.Translate("Some fields are only partially filled out.  Do you wish to continue the search without these fields?"), MultiLang.Translate("Advanced Search"), MessageBoxButtons.YesNo, MessageBoxIcon.Stop)
                    If dialog_result = Windows.Forms.DialogResult.No Then
                        do_search = False
                    End If
                End If
            ElseIf inequalityString <> "" And valueString <> "" Then
                Return True
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the same operator mapping as GetDynamicPanelData. Any failure, such as a row panel
    ''' missing one of the check boxes, returns "".
    ''' </summary>
    Private Function GetInEqualityString(ByVal parent_panel As Panel) As String
        Dim valueString As String
        Try
            Dim childPanelTag As panelTag = parent_panel.Tag
            Dim ctrlEqual As CheckBox = GetControlBasedOnName(parent_panel, checkBoxEqualName)
            Dim ctrlGreater As CheckBox = GetControlBasedOnName(parent_panel, checkBoxGreaterThanName)
            Dim ctrlLess As CheckBox = GetControlBasedOnName(parent_panel, checkBoxLessThanName)

            If ctrlGreater.Checked And ctrlEqual.Checked Then
                valueString = ">="
            ElseIf ctrlLess.Checked And ctrlEqual.Checked Then
                valueString = "<="
            ElseIf ctrlGreater.Checked Then
                valueString = ">"
            ElseIf ctrlLess.Checked Then
                valueString = "<"
            ElseIf ctrlEqual.Checked Then
                valueString = "="
            Else
                valueString = ""
            End If
        Catch ex As Exception
            Return ""
        End Try

        Return valueString
    End Function

    ''' <summary>
    ''' Each checked box adds a dshealthLevel row whose key and value are the same id: 0
    ''' Un-Assigned, 5 Good, 4 Observe, 3 Caution, 2 Severe, as fillSearchCriteria labels them.
    ''' Running again updates rather than duplicates rows. Rows are added or updated here and never
    ''' removed.
    ''' </summary>
    Private Sub GetAssetHealth(ByRef search_template_dataset As DataSet)
        If cbNotAssigned.Checked Then
            AddChangeRow("dshealthLevel", "lc_health_level_id", "0", search_template_dataset, "lc_health_level_id", "0")
        End If

        If cbGood.Checked Then
            AddChangeRow("dshealthLevel", "lc_health_level_id", "5", search_template_dataset, "lc_health_level_id", "5")
        End If

        If cbObserve.Checked Then
            AddChangeRow("dshealthLevel", "lc_health_level_id", "4", search_template_dataset, "lc_health_level_id", "4")
        End If

        If cbCaution.Checked Then
            AddChangeRow("dshealthLevel", "lc_health_level_id", "3", search_template_dataset, "lc_health_level_id", "3")
        End If

        If cbSevere.Checked Then
            AddChangeRow("dshealthLevel", "lc_health_level_id", "2", search_template_dataset, "lc_health_level_id", "2")
        End If
    End Sub


    ''' <summary>
    ''' Builds the readable summary of the current search as "|"-separated entries. It reads a fresh
    ''' copy of the definition XML to look up names. It reads the dsNPNum and dsNumData tables of
    ''' _dsSearchTemplate, which therefore must exist before this is called.
    ''' </summary>
    Public Function fillSearchCriteria() As String

        Dim criteria As String = ""
        Dim delimiter_char As Char = "|"
        Dim dataTable As DataSet = New Data.DataSet
        Dim block As ArrayList = New ArrayList
        Dim tempString As String = ""

        dataTable.ReadXml(System.IO.Path.Combine(AssemblyLocation, "Req", "AdvancedSearchDef.xml"))

        ' The operator is built in the fixed order <, =, >. Less plus equal gives "<=", but
        ' greater plus equal gives "=>", so greater, equal and 5 appear as "Criticality: => 5|".
        If cbCritLess.Checked Then
            tempString = tempString + "<"
        End If
        If cbCritEqual.Checked Then
            tempString = tempString + "="
        End If
        If cbCritGreater.Checked Then
            tempString = tempString + ">"
        End If

        If tempString <> "" And txtCriticality.Text <> "" Then
            criteria = MultiLang.TranslateFormat("{0}Criticality: {1} {2}", criteria, tempString, txtCriticality.Text) & delimiter_char
        End If
        If ComboBoxAssetType.Text <> "" Then
            ' The delimiter is placed inside the format after a space, giving entries such as
            ' "Asset Type: X |".
            criteria = MultiLang.TranslateFormat("{0}Asset Type: {1} {2}", criteria, ComboBoxAssetType.Text, delimiter_char)
        End If

        If ComboBoxManufacturer.Text <> "" Then
            criteria = MultiLang.TranslateFormat("{0}Manufacturer: {1} {2}", criteria, ComboBoxManufacturer.Text, delimiter_char)
        End If


        If txtSerialNumber.Text <> "" Then
            criteria = MultiLang.TranslateFormat("{0}Serial Number: {1} {2}", criteria, txtSerialNumber.Text, delimiter_char)
        End If
        If txtModelNumber.Text <> "" Then
            criteria = MultiLang.TranslateFormat("{0}Model Number: {1} {2}", criteria, txtModelNumber.Text, delimiter_char)
        End If
        If txtFrame.Text <> "" Then
            criteria = MultiLang.TranslateFormat("{0}Frame Number: {1} {2}", criteria, txtFrame.Text, delimiter_char)
        End If


        ' Only numeric name-plate rows (dsNPNum) are listed. Each row's point name is found
        ' through its as_nc_type_id, and rows without a matching definition are left out.
        If _dsSearchTemplate.Tables("dsNPNum").Rows.Count > 0 Then

            For Each row As DataRow In _dsSearchTemplate.Tables("dsNPNum").Rows
                Dim tempAsNpText As String = ""
                Dim rowsii As DataRow() = dataTable.Tables("asset_num_data").Select("belmemex_as_nc_type_id='" & row("as_nc_type_id") & "'")
                If rowsii.Length > 0 Then
                    tempAsNpText = rowsii(0)("belmemex_point_name") & " " & row("constraint") & " " & row("data_value")
                    block.Add(tempAsNpText)
                End If
            Next

        End If

        ' The entries are appended in the reverse order of the rows in the template table.
        block.Reverse()

        For i As Integer = 0 To block.Count - 1 Step 1
            criteria = criteria & block(i) & delimiter_char
        Next

        If cboAssetSection.Text <> "" Then
            criteria = MultiLang.TranslateFormat("{0}Asset Section: {1}{2}", criteria, cboAssetSection.Text, delimiter_char)
        End If
        If ComboBoxTestType.Text <> "" Then
            ' The format string does not use {0}, so only the test type text is appended to
            ' criteria, followed by a trailing space.
            criteria = criteria & MultiLang.TranslateFormat("Test Type: {1}{2} ", criteria, ComboBoxTestType.Text, delimiter_char)
        End If
        If useDateCB.Checked Then
            If RadioButtonNotTested.Checked Then
                criteria = MultiLang.TranslateFormat("{0}Not Tested After: ", criteria)
            Else
                criteria = MultiLang.TranslateFormat("{0}Tested After: ", criteria)

            End If
            ' The date is taken as shown in the picker, using the custom format from
            ' SetUpDateTimePicker.
            criteria = criteria & dtpTestDate.Text & delimiter_char
        End If
        If cbNotAssigned.Checked Then
            criteria = MultiLang.TranslateFormat("{0}Asset Health Level: Un-Assigned {1}", criteria, delimiter_char)
        End If
        If cbGood.Checked Then
            criteria = MultiLang.TranslateFormat("{0}Asset Health Level: Good {1}", criteria, delimiter_char)
        End If
        If cbObserve.Checked Then
            criteria = MultiLang.TranslateFormat("{0}Asset Health Level: Observe {1}", criteria, delimiter_char)
        End If
        If cbCaution.Checked Then
            criteria = MultiLang.TranslateFormat("{0}Asset Health Level: Caution {1}", criteria, delimiter_char)
        End If
        If cbSevere.Checked Then
            criteria = MultiLang.TranslateFormat("{0}Asset Health Level: Severe {1}", criteria, delimiter_char)
        End If

        ' The option section is listed only when this test type has options and the option combo
        ' has a selected item.
        Dim rows = dataTable.Tables("options").Select("test_type_id='" & _test_type_id & "'")
        If rows.Length > 0 Then
            If Not _cboTestGroupBoxControl.SelectedItem Is Nothing Then
                If Not _cboTestGroupBoxControl.SelectedItem.tag Is Nothing Then
                    Dim rowOptions As DataRow = _cboTestGroupBoxControl.SelectedItem.tag

                    criteria = MultiLang.TranslateFormat("{0}Test Criteria: {1}{2}", criteria, rowOptions("section"), delimiter_char)
                End If
            End If
        End If

        block.Clear()

        For Each row As DataRow In _dsSearchTemplate.Tables("dsNumData").Rows
            Dim tempMlocNumText As String = ""
            Dim rowsMloc As DataRow() = dataTable.Tables("mlocs").Select("belmemex_mloc_base_type_id='" & row("belmemex_mloc_base_type_id") & "'")

            If rowsMloc.Length > 0 Then

                ' A measurement row is labelled by belmemex_ml_name, falling back to
                ' belmemex_mloc_type_name when that is DBNull.
                If Not rowsMloc(0)("belmemex_ml_name") Is DBNull.Value Then
                    tempMlocNumText = rowsMloc(0)("belmemex_ml_name") & " " & row("constraint") & " " & row("data_value")

                Else
                    tempMlocNumText = rowsMloc(0)("belmemex_mloc_type_name") & " " & row("constraint") & " " & row("data_value")
                End If

                block.Add(tempMlocNumText)
            End If

        Next

        block.Reverse()
        For i As Integer = 0 To block.Count - 1 Step 1

            criteria = criteria & block(i) & delimiter_char

        Next

        ' Trim removes only leading and trailing pipes, so "A|B|" becomes "A|B" while the inner
        ' separators stay.
        Return criteria.Trim("|")
    End Function
    ''' <summary>
    ''' Updates or inserts a single row keyed on key_column = 'key_val'. An existing row gets only
    ''' column_1 updated. Columns 2 and 3 are written only when a new row is added. For example, a
    ''' second "&gt;" entry for an id first stored with "=" changes data_value but keeps "=".
    ''' </summary>
    Private Sub AddChangeRow(ByVal table_name As String, ByVal key_column As String, ByVal key_val As String, ByRef incoming_dataset As DataSet, ByVal column_1_name As String, ByVal column_1_value As String, Optional ByVal set_column_2 As Boolean = False, Optional ByVal column_2_name As String = "", Optional ByVal column_2_value As String = "", Optional ByVal set_column_3 As Boolean = False, Optional ByVal column_3_name As String = "", Optional ByVal column_3_value As String = "")
        Dim res() As DataRow

        res = incoming_dataset.Tables(table_name).Select(key_column & " = '" & key_val & "'")
        If res.Length > 0 Then
            res(0)(column_1_name) = column_1_value
        Else
            Dim row As DataRow = incoming_dataset.Tables(table_name).NewRow
            row(key_column) = key_val
            row(column_1_name) = column_1_value
            If set_column_2 Then
                row(column_2_name) = column_2_value
            End If
            If set_column_3 Then
                row(column_3_name) = column_3_value
            End If
            incoming_dataset.Tables(table_name).Rows.Add(row)
        End If
    End Sub


    ''' <summary>
    ''' Returns the first direct child whose Name matches; nested containers are not searched. It
    ''' returns Nothing when no child matches or when the loop throws, so callers that dereference
    ''' the result need the control to exist.
    ''' </summary>
    Public Function GetControlBasedOnName(ByVal parent_panel As Object, ByVal control_name As String) As Control
        Dim ctrl As Control

        Try
            For Each ctrl In parent_panel.Controls
                If ctrl.Name = control_name Then
                    Return ctrl
                End If
            Next
            Return Nothing
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Resets the fixed criteria and every name-plate row. Unchecking a row's boxes raises
    ''' CheckBox_CheckedChanged, which also greys the value box. The test panels pnlNumData1 and
    ''' pnlNumData2 are not touched here.
    ''' </summary>
    Private Sub clearCriteria()
        cbCritLess.Checked = False
        cbCritEqual.Checked = False
        cbCritGreater.Checked = False
        txtCriticality.Text = ""

        ComboBoxAssetType.Text = ""
        ComboBoxManufacturer.Text = ""

        txtSerialNumber.Text = ""
        txtModelNumber.Text = ""
        txtFrame.Text = ""

        cboAssetSection.Text = ""
        ComboBoxTestType.Text = ""

        dtpTestDate.Text = ""
        cbNotAssigned.Checked = False
        cbGood.Checked = False
        cbObserve.Checked = False
        cbCaution.Checked = False
        cbSevere.Checked = False

        useDateCB.Checked = False
        enableDisableSearchAfterDate(False)

        'Clean up the value fields in the NP,NC panel fields
        For Each child_panel As Panel In pnl_NP_NC.Controls

            Dim cboInEqualEqual As CheckBox = GetControlBasedOnName(child_panel, checkBoxEqualName)
            Dim cboInEqualGreat As CheckBox = GetControlBasedOnName(child_panel, checkBoxGreaterThanName)
            Dim cboInEqualLess As CheckBox = GetControlBasedOnName(child_panel, checkBoxLessThanName)
            Dim tbxValue As TextBox = GetControlBasedOnName(child_panel, textBoxValueName)

            cboInEqualEqual.Checked = False
            cboInEqualGreat.Checked = False
            cboInEqualLess.Checked = False
            tbxValue.Text = ""

        Next
    End Sub


    ''' <summary>
    ''' Shows how many rows the results form currently holds, read from its q_belmemex_motor_search
    ''' table.
    ''' </summary>
    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        ' When no results form exists, the text is cleared and Visible is left as it was.
        If Not clsFormRef.FormAdvancedSearchResults Is Nothing Then
            resultsCounterLabel.Text = MultiLang.Translate("Current Result Count: ") & clsFormRef.FormAdvancedSearchResults.dsSearchResult.Tables("q_belmemex_motor_search").Rows.Count
            resultsCounterLabel.Visible = True
        Else
            resultsCounterLabel.Text = ""
        End If

    End Sub


    ''' <summary>
    ''' Both no selection (-1) and the blank first item give an empty manufacturer id. Any other
    ''' item gives the lc_manu_id of its Tag row.
    ''' </summary>
    Private Sub ComboBoxManufacturer_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxManufacturer.SelectedIndexChanged
        Dim datarow As DataRow
        Dim parent As Object

        If ComboBoxManufacturer.SelectedIndex = -1 Then
            _lc_manu_idsearch = ""
        Else
            parent = ComboBoxManufacturer.SelectedItem
            If parent.tag Is Nothing Then
                _lc_manu_idsearch = ""
            Else
                datarow = parent.tag
                _lc_manu_idsearch = datarow("lc_manu_id")
            End If
        End If

    End Sub


    ''' <summary>
    ''' Clones the table structure, then copies each source row whose org-site and UUID match a row
    ''' of the asset list. The output follows the list order, and a list row repeated twice copies
    ''' its matches twice. Values are copied by column index, which relies on Clone keeping the
    ''' column order. Any exception returns the original dataset unfiltered.
    ''' </summary>
    Private Function FilterForAssetList(ByRef original_asset_dataset As DataSet, ByVal table_name As String, ByVal asset_UUID_column As String, ByVal asset_org_site_column As String, ByVal asset_list_dataset As DataSet, ByVal asset_list_table_name As String, ByVal list_asset_UUID_Column As String, ByVal list_asset_org_site_Column As String) As DataSet
        Dim result_dataset As DataSet
        Dim c As Integer

        Try
            result_dataset = original_asset_dataset.Clone
            For Each list_asset_row As DataRow In asset_list_dataset.Tables(asset_list_table_name).Rows
                Dim rows() As DataRow = original_asset_dataset.Tables(table_name).Select(asset_org_site_column & " = '" & list_asset_row(list_asset_org_site_Column) & "' and " & asset_UUID_column & " = '" & list_asset_row(list_asset_UUID_Column) & "'")
                Dim row As DataRow
                For Each row In rows
                    Dim new_row As DataRow = result_dataset.Tables(table_name).NewRow
                    For c = 0 To original_asset_dataset.Tables(table_name).Columns.Count - 1 Step 1
                        new_row(c) = row(c)
                    Next
                    result_dataset.Tables(table_name).Rows.Add(new_row)
                Next
            Next
            Return result_dataset
        Catch ex As Exception
            Return original_asset_dataset
        End Try
    End Function

    ''' <summary>
    ''' Enables or disables the Tested and Not Tested choice, the date picker and its label
    ''' together.
    ''' </summary>
    Private Sub enableDisableSearchAfterDate(ByVal enable_control As Boolean)
        RadioButtonTested.Enabled = enable_control
        RadioButtonNotTested.Enabled = enable_control
        dtpTestDate.Enabled = enable_control
        Label2.Enabled = enable_control
    End Sub


    Private Sub ButtonClearCriteria_Click(sender As System.Object, e As System.EventArgs) Handles ButtonClearCriteria.Click

        clearCriteria()

    End Sub


    ''' <summary>
    ''' Selects Tested when neither radio button is set, so fillSearchCriteria always has a Tested
    ''' or Not Tested wording once the date is used.
    ''' </summary>
    Private Sub useDateCB_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles useDateCB.CheckedChanged
        If Not RadioButtonTested.Checked And Not RadioButtonNotTested.Checked Then
            RadioButtonTested.Checked = True
        End If
        enableDisableSearchAfterDate(useDateCB.Checked)
    End Sub

    Public WriteOnly Property setAssetManagerChildRef As Object
        Set(ByVal value As Object)
            _assetManagerChildRef = value
        End Set
    End Property

    Private Sub hasDriveDB_CheckedChanged(sender As Object, e As EventArgs) Handles hasDriveDB.CheckedChanged
        enableDisableDriveOnAssetFields(hasDriveDB.Checked)
    End Sub

    ''' <summary>
    ''' Enables or disables all four drive fields as one group, following hasDriveDB.
    ''' </summary>
    Private Sub enableDisableDriveOnAssetFields(ByVal enable_control As Boolean)
        tbDriveManufacturer.Enabled = enable_control
        tbDriveSerial.Enabled = enable_control
        tbDriveAssetID.Enabled = enable_control
        tbDriveVoltage.Enabled = enable_control
    End Sub

    ''' <summary>
    ''' Stored in each dynamic row panel's Tag. It holds the definition row, the template table
    ''' (searchTable), the key column and key value (IDColumn, ID), and the value and operator
    ''' columns that AddChangeRow writes for that row.
    ''' </summary>
    Private Class panelTag
        Public rowTag As DataRow
        Public ID As String
        Public IDColumn As String
        Public ValueColumn As String
        Public searchTable As String
        Public constraintColumn As String
    End Class
End Class
End Namespace
