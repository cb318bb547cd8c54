' Provides a settings dialog that loads the PDP export options from a sync_options.xml file, shows
' them in controls, and writes them back. Callers must set the location, give the object that
' supplies test types through setPdoRef, and then call formInitialize. That method reads the
' test-type table, creates a default options row if the XML has none, fills the lists and combo
' boxes, and then copies the saved row into the controls. A shared flag records unsaved edits so
' that closing the form can prompt for them.
Imports belmemex.util

Public Class FormPDPExportSettings

    Private _ui As Object
    Private _pdl As Object
    ''' <summary>
    ''' Folder combined with "Req" and the XML file name in formInitialize; it must be assigned
    ''' through setLocation before that call.
    ''' </summary>
    Private _assemblyLocation As String
    Private _syncOptionsXMLLocation As String
    Private _syncOptionsXMLName As String = "sync_options.xml"
    Private _syncOptionsDS As DataSet
    Private _testTypesDS As DataSet
    ''' <summary>
    ''' Set by control event handlers and cleared after loading and after a successful save;
    ''' FormClosing reads it to decide whether to prompt.
    ''' </summary>
    Private _changesMadeToForm As Boolean = False

    WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            _assemblyLocation = Value
        End Set
    End Property


    Public Sub setUiRef(ByRef incoming_ui As Object)
        _ui = incoming_ui
    End Sub
    Public Sub setPdoRef(ByRef incoming_pdl As Object)
        _pdl = incoming_pdl
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' The order matters. The test types must be loaded before the options dataset, because a
    ''' default options row lists every test type id. The dataset must exist before the list is
    ''' built, because the saved order comes from it. The ItemCheck handler is attached after
    ''' filling so that restoring checks does not count as an edit. The flag is still cleared at the
    ''' end, because Handles-bound CheckedChanged and SelectedIndexChanged events fire while the
    ''' controls are filled.
    ''' </summary>
    Public Sub formInitialize()
        _syncOptionsXMLLocation = IO.Path.Combine(_assemblyLocation, "Req", _syncOptionsXMLName)
        _testTypesDS = _pdl.getTableDataList("ref_BelmeMex_test_type",, "where test_type_id not in (16,17,18,23)")
        maxDataUsageTB.Enabled = False
        getLastTestTB.Enabled = False

        initilaizeExportSettingsDataSet()
        initializeTestTypeCLB()
        initializeTestTypePriorityCLB()
        initializeTechTypeComboBox()
        initializeTestOriginsComboBox()

        AddHandler maxDataUsageTB.KeyPress, AddressOf numTB_KeyPress
        AddHandler getLastTestTB.KeyPress, AddressOf numTB_KeyPress

        fillFormWithDataSetSettings()

        AddHandler testTypeCLB.ItemCheck, AddressOf testTypeCLB_ItemCheck

        _changesMadeToForm = False
        Me.CenterToScreen()
    End Sub

    ''' <summary>
    ''' Linear exact string comparison, so "5" matches "5" but not " 5" or "05".
    ''' </summary>
    Private Function doesTestTypeIDExistInArray(ByVal test_type_id_to_test As String, ByVal test_type_id_array As String()) As Boolean
        Dim retVal As Boolean = False

        For Each test_type_id As String In test_type_id_array
            If test_type_id = test_type_id_to_test Then
                retVal = True
                Exit For
            End If
        Next

        Return retVal
    End Function

    ''' <summary>
    ''' Assumes the options table has at least one row, which initilaizeExportSettingsDataSet
    ''' guarantees when the XML lacks the table. Each stored "-1" means the option is off, so the
    ''' control keeps its initialized default.
    ''' </summary>
    Private Sub fillFormWithDataSetSettings()
        Dim r As DataRow = _syncOptionsDS.Tables("pdp_export_options").Rows(0)

        Dim test_types() As String = r("test_types").ToString.Split(",")

        For i As Integer = 0 To testTypeCLB.Items.Count - 1
            ' Only the first token is checked for the sentinels, so the default value "-1,3,7"
            ' checks every item.
            Select Case test_types(0)
                Case "-1" 'All Tests
                    testTypeCLB.SetItemChecked(i, True)
                Case "-2" 'No tests
                    testTypeCLB.SetItemChecked(i, False)
                Case Else
                    Dim testItem As testTypeListItem = testTypeCLB.Items.Item(i)
                    testTypeCLB.SetItemChecked(i, doesTestTypeIDExistInArray(testItem.getTestID, test_types))
            End Select
            Application.DoEvents()
        Next

        'Check for tech type filter
        If CInt(r("tech_class_filter").ToString) > -1 Then
            ' The stored value is the combo index itself: SaveExportSettings writes 1 or 2 for a
            ' filter and "-1" for All, which leaves index 0 selected.
            testTechTypeCB.SelectedIndex = CInt(r("tech_class_filter").ToString)
        End If

        'check for last tests settings
        If CInt(r("get_last_x_test").ToString) > -1 Then
            getLastTestsCB.Checked = True
            getLastTestTB.Text = r("get_last_x_test").ToString
        End If

        'check for baseline option
        If CInt(r("baseline_option").ToString) = 1 Then
            getBaseLineOnlyCB.Checked = True
        End If

        'Check for test source option
        Select Case r("test_origin_filter").ToString
            ' These are the reverse of the mapping in SaveExportSettings: "!=3" is index 1, "=3"
            ' is index 2, and anything else, including "-1", is index 0.
            Case "!=3"
                testSourceCB.SelectedIndex = 1
            Case "=3"
                testSourceCB.SelectedIndex = 2
            Case Else
                testSourceCB.SelectedIndex = 0
        End Select

        'Check for max data usage limit
        If CInt(r("max_data_usage_in_mbs").ToString) > -1 Then
            ' Setting Checked raises maxDataUsageLimitCB_CheckedChanged, which enables the text
            ' box that formInitialize disabled; getLastTestsCB above works the same way.
            maxDataUsageLimitCB.Checked = True
            maxDataUsageTB.Text = r("max_data_usage_in_mbs").ToString
        End If

        r = Nothing
    End Sub

    ''' <summary>
    ''' List entry that keeps the test type id for saving, while the list box shows only the name
    ''' returned by toString.
    ''' </summary>
    Private Class testTypeListItem
        Private _testTypeID As String
        Private _testName As String

        Public Sub New(ByVal test_type_id As String, ByVal test_name As String)
            _testTypeID = test_type_id
            _testName = test_name
        End Sub

        Public Function getTestID() As String
            Return _testTypeID
        End Function

        Public Overrides Function toString() As String
            Return _testName
        End Function

    End Class

    ''' <summary>
    ''' Adds the numbers 1 to N, one per test-type row, so combo index k lines up with list position
    ''' k, because the list is built from the same table.
    ''' </summary>
    Private Sub initializeTestTypePriorityCLB()
        testPriorityCB.Items.Clear()

        For i As Integer = 0 To _testTypesDS.Tables(0).Rows.Count - 1
            testPriorityCB.items.add(i + 1)
        Next
    End Sub

    ''' <summary>
    ''' Builds the list in priority order. If the saved first token is negative, all types are added
    ''' sorted by name. Otherwise the saved ids are added first, in their saved order, and the rest
    ''' follow sorted by name.
    ''' </summary>
    Private Sub initializeTestTypeCLB()
        testTypeCLB.Items.Clear()

        Dim r As DataRow = _syncOptionsDS.Tables("pdp_export_options").Rows(0)
        Dim test_types() As String = r("test_types").ToString.Split(",")

        If CInt(test_types(0)) < 0 Then
            'Add everything
            For Each testRow As DataRow In _testTypesDS.Tables(0).Select("", "test_name asc")
                Dim newListItem As New testTypeListItem(testRow("test_type_id").ToString, testRow("test_name").ToString)
                testTypeCLB.Items.Add(newListItem)

                Application.DoEvents()
            Next
        Else
            'Add tests from settings first

            Dim secondSelectCriteria As String = ""

            For i As Integer = 0 To test_types.Length - 1

                ' Ids that no longer exist in the test-type table are skipped, but they are still
                ' excluded in the second query.
                Dim curTestType As DataRow() = _testTypesDS.Tables(0).Select("test_type_id='" & test_types(i) & "'", "test_name asc")

                If curTestType.Length > 0 Then
                    Dim newListItem As New testTypeListItem(curTestType(0)("test_type_id").ToString, curTestType(0)("test_name").ToString)
                    testTypeCLB.Items.Add(newListItem)
                    Application.DoEvents()
                End If

                ' For saved "5,2" this builds "test_type_id<>'5'  and test_type_id<>'2' ", so the
                ' second Select returns only the types not already added.
                secondSelectCriteria &= "test_type_id<>'" & test_types(i) & "' "
                If i < test_types.Length - 1 Then secondSelectCriteria &= " and "
                Application.DoEvents()
            Next

            For Each testRow As DataRow In _testTypesDS.Tables(0).Select(secondSelectCriteria, "test_name asc")
                Dim newListItem As New testTypeListItem(testRow("test_type_id").ToString, testRow("test_name").ToString)
                testTypeCLB.Items.Add(newListItem)
                Application.DoEvents()
            Next

        End If


        r = Nothing


    End Sub
    Private Sub initializeTechTypeComboBox()
        testTechTypeCB.Items.Clear()
        testTechTypeCB.Items.Add(MultiLang.Translate("All"))
        testTechTypeCB.Items.Add(MultiLang.Translate("MCE Tests Only"))
        testTechTypeCB.Items.Add(MultiLang.Translate("EMax Tests Only"))

        testTechTypeCB.selectedIndex = 0
    End Sub
    Private Sub initializeTestOriginsComboBox()
        testSourceCB.Items.Clear()
        testSourceCB.Items.Add(MultiLang.Translate("All"))
        testSourceCB.Items.Add(MultiLang.Translate("MCEGold Tests Only"))
        testSourceCB.Items.Add(MultiLang.Translate("PdMAEYE Tests Only"))

        testSourceCB.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' ReadXml loads whatever tables the file holds. Only a missing pdp_export_options table is
    ''' created here, with one row in which every option is "-1" (off).
    ''' </summary>
    Private Sub initilaizeExportSettingsDataSet()
        _syncOptionsDS = New DataSet
        _syncOptionsDS.ReadXml(_syncOptionsXMLLocation)

        If Not _syncOptionsDS.Tables.Contains("pdp_export_options") Then
            'make table

            Dim newTable As New DataTable("pdp_export_options")
            newTable.Columns.Add("test_types")
            newTable.Columns.Add("tech_class_filter")
            newTable.Columns.Add("get_last_x_test")
            newTable.Columns.Add("test_origin_filter")
            newTable.Columns.Add("baseline_option")
            newTable.Columns.Add("max_data_usage_in_mbs")

            Dim newRow As DataRow = newTable.NewRow
            ' The leading "-1" makes fillFormWithDataSetSettings and initializeTestTypeCLB treat
            ' this as "all tests". For ids 3 and 7 the result is "-1,3,7".
            Dim test_types As String = "-1,"
            Try
                For i As Integer = 0 To _testTypesDS.Tables(0).Rows.Count - 1
                    test_types &= _testTypesDS.Tables(0).Rows(i).Item("test_type_id").ToString

                    If i < _testTypesDS.Tables(0).Rows.Count - 1 Then test_types &= ","
                    Application.DoEvents()
                Next

            Catch ex As Exception

            End Try

            newRow("test_types") = test_types
            newRow("tech_class_filter") = "-1"
            newRow("get_last_x_test") = "-1"
            newRow("test_origin_filter") = "-1"
            newRow("baseline_option") = "-1"
            newRow("max_data_usage_in_mbs") = "-1"

            newTable.Rows.Add(newRow)
            _syncOptionsDS.Tables.Add(newTable)

        End If

    End Sub
    ''' <summary>
    ''' Writes the whole dataset, including any other tables read from the file, back to the same
    ''' XML path. The row is updated in place, and the flag is cleared only after WriteXml succeeds.
    ''' </summary>
    Private Sub SaveExportSettings()

        Try
            Dim test_types As String = "-1", test_techno_type As String = "-1", last_x_test As String = "-1", testSourceType As String = "-1", baseline_only As String = "-1", max_data_usage As String = "-1"
            If testTypeCLB.CheckedItems.Count > 0 Then
                test_types = ""

                ' CheckedItems keeps list order, so the saved string records priority. Checked ids
                ' 5 then 2 give "5,2," and the trailing comma is cut off to leave "5,2".
                For Each curTest As testTypeListItem In testTypeCLB.CheckedItems
                    test_types &= curTest.getTestID & ","
                    Application.DoEvents()
                Next
                test_types = test_types.Trim.Substring(0, test_types.Trim.Length - 1)
            Else
                ' "-2" is the sentinel that fillFormWithDataSetSettings reads as "no tests
                ' checked".
                test_types = "-2"
            End If

            ' Index 0 (All) is left as "-1"; indexes 1 and 2 are saved as numbers that load back
            ' as the same selection.
            If testTechTypeCB.SelectedIndex > 0 Then
                test_techno_type = testTechTypeCB.SelectedIndex
            End If

            If getLastTestsCB.Checked Then
                last_x_test = getLastTestTB.Text
            End If

            If getBaseLineOnlyCB.Checked Then
                baseline_only = "1"
            End If

            Select Case testSourceCB.SelectedIndex
                Case 0
                    testSourceType = "-1"
                Case 1
                    testSourceType = "!=3"
                Case 2
                    testSourceType = "=3"
            End Select

            If maxDataUsageLimitCB.Checked Then
                max_data_usage = maxDataUsageTB.Text
            End If

            Dim r As DataRow = _syncOptionsDS.Tables("pdp_export_options").Rows(0)
            r("test_types") = test_types
            r("tech_class_filter") = test_techno_type
            r("get_last_x_test") = last_x_test
            r("test_origin_filter") = testSourceType
            r("baseline_option") = baseline_only
            r("max_data_usage_in_mbs") = max_data_usage

            r = Nothing

            _syncOptionsDS.WriteXml(_syncOptionsXMLLocation)
            _changesMadeToForm = False

            MessageBox.Show(MultiLang.Translate("Export settings saved successfully"), MultiLang.Translate("Save Status"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

        Catch ex As Exception
            MessageBox.Show(MultiLang.TranslateFormat("An error occurred while trying to save the settings - {0}", ex.Message), MultiLang.Translate("Save Status"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

        End Try

    End Sub

    Private Sub cancelBtn_Click(sender As Object, e As EventArgs) Handles cancelBtn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' A checked option with an empty amount blocks the save. The key filter already limits typing
    ''' to digits, so an empty box is the case left to catch here.
    ''' </summary>
    Private Sub saveBtn_Click(sender As Object, e As EventArgs) Handles saveBtn.Click
        'Validation
        Dim titleMsg As String = MultiLang.Translate("Missing Values")
        If getLastTestsCB.Checked Then
            If getLastTestTB.Text.Trim.Length = 0 Then
                MessageBox.Show(MultiLang.Translate("Please enter last test amount"), titleMsg, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End If
        End If
        If maxDataUsageLimitCB.Checked Then
            If maxDataUsageTB.Text.Trim.Length = 0 Then
                MessageBox.Show(MultiLang.Translate("Please enter data usage amount"), titleMsg, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End If
        End If
        SaveExportSettings()
    End Sub

    Private Sub maxDataUsageLimitCB_CheckedChanged(sender As Object, e As EventArgs) Handles maxDataUsageLimitCB.CheckedChanged
        _changesMadeToForm = True
        maxDataUsageTB.Enabled = maxDataUsageLimitCB.Checked
    End Sub

    ''' <summary>
    ''' Each SetItemChecked raises ItemCheck, which marks the form as changed.
    ''' </summary>
    Private Sub chaeckAllTestCB_CheckedChanged(sender As Object, e As EventArgs) Handles chaeckAllTestCB.CheckedChanged
        For i As Integer = 0 To testTypeCLB.Items.Count - 1
            testTypeCLB.SetItemChecked(i, chaeckAllTestCB.Checked)
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Accepts backspace (8) and the characters '0' to '9' (48 to 57) and swallows every other key.
    ''' Only accepted keys mark the form as changed.
    ''' </summary>
    Private Sub numTB_KeyPress(sender As Object, e As KeyPressEventArgs)
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
        If Not e.Handled Then _changesMadeToForm = True
    End Sub

    ''' <summary>
    ''' Keeps the priority combo showing the 1-based position of the selected list item.
    ''' </summary>
    Private Sub testTypeCLB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles testTypeCLB.SelectedIndexChanged
        testPriorityCB.SelectedIndex = testTypeCLB.SelectedIndex
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Moves the selected test to the position chosen in the priority combo. For example, choosing
    ''' priority 1 for the item at index 4 removes it and inserts it at index 0, which shifts the
    ''' others down. The check state is read before removal and reapplied, because Insert adds the
    ''' item unchecked. CBool maps only Unchecked (0) to False.
    ''' </summary>
    Private Sub changePriorityBtn_Click(sender As Object, e As EventArgs) Handles changePriorityBtn.Click
        If testPriorityCB.SelectedIndex <> testTypeCLB.selectedIndex AndAlso testTypeCLB.SelectedIndex > -1 Then
            Dim itemState As Boolean = CBool(testTypeCLB.GetItemCheckState(testTypeCLB.SelectedIndex))
            Dim newIndex As Integer = testPriorityCB.selectedIndex
            Dim selectedObj As Object = testTypeCLB.SelectedItem

            testTypeCLB.Items.Remove(selectedObj)
            testTypeCLB.Items.Insert(newIndex, selectedObj)

            testTypeCLB.setItemChecked(newIndex, itemState)

            testTypeCLB.SelectedIndex = newIndex
            _changesMadeToForm = True
        End If
    End Sub

    Private Sub testTechTypeCB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles testTechTypeCB.SelectedIndexChanged
        _changesMadeToForm = True
    End Sub

    Private Sub testSourceCB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles testSourceCB.SelectedIndexChanged
        _changesMadeToForm = True
    End Sub

    Private Sub getBaseLineOnlyCB_CheckedChanged(sender As Object, e As EventArgs) Handles getBaseLineOnlyCB.CheckedChanged
        _changesMadeToForm = True
    End Sub

    Private Sub getLastTestsCB_CheckedChanged(sender As Object, e As EventArgs) Handles getLastTestsCB.CheckedChanged
        _changesMadeToForm = True
        getLastTestTB.Enabled = getLastTestsCB.Checked
    End Sub

    Private Sub testTypeCLB_ItemCheck(sender As Object, e As EventArgs)
        _changesMadeToForm = True
    End Sub

    ''' <summary>
    ''' Prompts only when there are unsaved edits. Answering No cancels the close; Yes lets it go
    ''' ahead and discards the edits.
    ''' </summary>
    Private Sub FormPDPExportSettings_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If _changesMadeToForm Then
            If MessageBox.Show(MultiLang.TranslateFormat("Changes were made to the settings.{0}Are you sure you want to close without saving them?", Environment.NewLine), MultiLang.Translate("Unsaved Changes"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

End Class
