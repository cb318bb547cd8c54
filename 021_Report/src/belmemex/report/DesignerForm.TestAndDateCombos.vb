' Fills a chain of dependent combo boxes on the report designer form: the chosen section decides
' which tests appear, and the chosen test decides which available objects and event dates appear.
' Each list entry is a ComboBox instance used only to hold a Text, shown through DisplayMember
' "Text", and a Tag, which holds either a DataRow or a string code, where "-1" marks the
' placeholder entry. The loaders read shared form state: the selected items of ComboBoxSection,
' ComboBoxTest, ComboBoxType and ComboBoxAvailable, and the event table in
' _dsTestEventsByAssetList. A combo must therefore be filled before the combos that read its
' selection. Every method catches and discards all exceptions, so a failure leaves a combo as far
' as it had been filled.
Imports C1.Win.C1Chart
Imports System.Runtime.InteropServices
Imports Belmemex.util
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.SectionReportModel
Imports GrapeCity.ActiveReports.Data
Imports GrapeCity.ActiveReports.Export.Pdf.Page
Imports GrapeCity.ActiveReports.Document.Section
Imports System.Security
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export
Imports GrapeCity.ActiveReports.Export.Pdf

Namespace belmemex.report
Partial Public Class DesignerForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists the tests of the selected section that have at least one recorded event for the asset,
    ''' leaving out test types 16, 17 and 18, sorted by test_type_id.
    ''' </summary>
    Private Sub LoadComboBoxTest()
        Dim sectionRow As DataRow
        Dim selection As DataTable
        Dim fields() As String
        Dim distinctSections As DataTable
        Dim counter As Short
        Dim filter As String
        Dim sample As DataSet
        Dim distinctTests As DataTable
        Dim availableTests As DataTable
        Try
            If ComboBoxSection.SelectedItem.Tag.ToString() = "-1" Then
                LoadEmptyComboBox(ComboBoxTest, "Select One")
            Else
                sectionRow = CType(ComboBoxSection.SelectedItem.Tag, DataRow)
                ' Copies only the rows of section_by_asset_type for the chosen section; the
                ' distinct step below reduces them to one row per section id, so the loop normally
                ' adds a single section.
                selection = General.copySelectionToTable("belmemex_as_sect_id='" & sectionRow("belmemex_as_sect_id") & "'", _dsSectionTypes.Tables("section_by_asset_type"), Nothing)
                fields = New String() {"belmemex_as_sect_id"}
                distinctSections = General.SelectDistinct_fromDatatable(selection, fields)
                filter = ""
                For Each sectionRow In distinctSections.Rows
                    If filter = "" Then filter &= "("
                    filter += "belmemex_as_sect_id='" & sectionRow("belmemex_as_sect_id") & "'"
                    ' counter starts at 0, so " OR " goes after every section except the last,
                    ' which closes the group. Example with two sections: "(belmemex_as_sect_id='A'
                    ' OR belmemex_as_sect_id='B') AND (NOT test_type_id='16' AND NOT
                    ' test_type_id='17' AND NOT test_type_id='18')".
                    If distinctSections.Rows.Count - 1 > counter Then
                        filter &= " OR "
                    Else
                        filter &= ")"
                    End If
                    counter += 1S
                Next
                ' The exclusion group is joined with AND, so a test must match a section and also
                ' be none of the three listed types.
                If filter <> "" Then filter &= " AND ("
                filter &= "NOT test_type_id='16'"
                filter &= " AND NOT test_type_id='17'"
                filter &= " AND NOT test_type_id='18'"
                filter &= ")"
                selection = General.copySelectionToTable(filter, _dsTestTypes.Tables("q_belmemex_test_type_by_asset_section"), Nothing)
                ' Adding selection to a DataSet makes that set its owner; sample is not read again
                ' in this method.
                sample = New DataSet("SAMPLE")
                sample.Tables.Add(selection)
                fields = New String(2) {}
                fields(0) = "test_type_id"
                fields(1) = "test_name"
                fields(2) = "belmemex_tech_class_id"
                distinctTests = General.SelectDistinct_fromDatatable(selection, fields)
                ' Rows are removed from a copy while the loop walks distinctTests, so the
                ' collection being enumerated is never changed. Example: distinct tests 4, 7 and
                ' 9, with events only for 7, leave just 7 in availableTests.
                availableTests = distinctTests.Copy()
                If _dsTestEventsByAssetList.Tables("q_belmemex_test_event_by_asset").Rows.Count > 0 Then
                    For Each testRow As DataRow In distinctTests.Rows
                        If _dsTestEventsByAssetList.Tables("q_belmemex_test_event_by_asset").Select("test_type_id='" & testRow("test_type_id") & "'").Length = 0 Then
                            availableTests.Rows.Remove(availableTests.Select("test_type_id='" & testRow("test_type_id") & "'")(0))
                        End If
                    Next
                End If
                ' When the asset has no events, ComboBoxTest is not touched here and keeps
                ' whatever it held before.
                If _dsTestEventsByAssetList.Tables("q_belmemex_test_event_by_asset").Rows.Count <> 0 Then
                    LoadDataRowsIntoComboBox(ComboBoxTest, availableTests.Select("", "test_type_id ASC"), "test_name")
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills ComboBoxAvailable with the objects that the selected test's component offers, matched
    ''' on the test type and on the type chosen in ComboBoxType.
    ''' </summary>
    Private Sub LoadComboBoxAvailable()
        Try
            If ComboBoxTest.SelectedItem.Tag IsNot Nothing Then
                Dim isEmpty As Boolean = False
                ' A string Tag is the placeholder; a DataRow Tag whose test_type_id is 5 is also
                ' treated as having no available objects.
                If ComboBoxTest.SelectedItem.Tag.GetType() Is GetType(String) Then
                    If ComboBoxTest.SelectedItem.Tag.ToString() = "-1" Then isEmpty = True
                ElseIf ComboBoxTest.SelectedItem.Tag.GetType() Is GetType(DataRow) Then
                    If ComboBoxTest.SelectedItem.Tag.Item("test_type_id") = 5 Then isEmpty = True
                End If
                If isEmpty Then
                    LoadEmptyComboBox(ComboBoxAvailable, "Select One")
                Else
                    Dim typeId As String = ComboBoxType.SelectedItem.Tag.ToString()
                    Dim testRow As DataRow = CType(ComboBoxTest.SelectedItem.Tag, DataRow)
                    Dim component As Object
                    Dim availableObjects As DataSet
                    ' The component is looked up by the test's technology class and called late
                    ' bound, so getAvailableObjectsDef is resolved at run time.
                    component = _uiRef.getcomponentref(ComboBoxTest.SelectedItem.Tag("belmemex_tech_class_id"))
                    availableObjects = CType(component.getAvailableObjectsDef(), DataSet)
                    If availableObjects IsNot Nothing Then
                        Dim rows() As DataRow
                        ' typeId is a string compared with the number 3, so Visual Basic converts
                        ' it; type 3 leaves typeId out of the filter and takes object type 1 with
                        ' object ids 1314 or 2114 only.
                        If typeId = 3 Then
                            rows = availableObjects.Tables("object").Select("test_type_id='" & testRow("test_type_id") & "' AND object_type_id='1' AND (object_id='1314' OR object_id='2114')", "object_id ASC")
                        Else
                            rows = availableObjects.Tables("object").Select("test_type_id='" & testRow("test_type_id") & "' AND object_type_id='" & typeId & "'", "object_id ASC")
                        End If
                        LoadDataRowsIntoComboBox(ComboBoxAvailable, rows, "object_name")
                    Else
                        LoadEmptyComboBox(ComboBoxAvailable, MultiLang.Translate("Not Available"))
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills ComboBoxDate with the events of the selected test in the selected section.
    ''' </summary>
    Private Sub LoadComboBoxDate()
        Try
            ' ToString on a DataRow Tag gives its type name, so only the placeholder string
            ' matches "-1".
            If ComboBoxTest.SelectedItem.Tag.ToString() = "-1" Then
                LoadEmptyComboBox(ComboBoxDate, "Select One")
            Else
                Dim sectionRow As DataRow = CType(ComboBoxSection.SelectedItem.Tag, DataRow)
                Dim testRow As DataRow = CType(ComboBoxTest.SelectedItem.Tag, DataRow)
                Dim eventRows() As DataRow = Nothing
                ' Events are sorted newest first. Column 2 of the section row must hold the
                ' section id, because it is compared to belmemex_as_sect_id.
                If _dsTestEventsByAssetList IsNot Nothing Then eventRows = _dsTestEventsByAssetList.Tables("q_belmemex_test_event_by_asset").Select("test_type_id='" & testRow("test_type_id") & "' AND belmemex_as_sect_id='" & sectionRow(2) & "'", "gmt_event DESC")
                ' When the event DataSet is Nothing, eventRows stays Nothing and the date loader
                ' shows only the fixed Baseline Test and Last Test Taken entries.
                LoadDataRowsIntoComboBoxDate(ComboBoxDate, eventRows, "gmt_event", CStr(testRow("test_type_id")))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds combo_box from the rows, showing display_field; columns 1, 4 and 5 are read by
    ''' position, so callers must pass rows laid out like the object table.
    ''' </summary>
    Private Sub LoadDataRowsIntoComboBox(ByRef combo_box As ComboBox, ByVal incoming_datarow_array As DataRow(), ByVal display_field As String)
        Try
            combo_box.Items.Clear()
            combo_box.DisplayMember = "Text"
            Dim item As New ComboBox
            ' The placeholder is added only when rows exist; with an empty array the combo ends up
            ' with no items and no selection.
            If incoming_datarow_array.Length > 0 Then
                item.Text = MultiLang.Translate("Select One")
                item.Tag = "-1"
                combo_box.Items.Add(item)
            End If
            For Each row As DataRow In incoming_datarow_array
                If ComboBoxAvailable.SelectedText = "Result" Then
                    ' And and Or here do not short-circuit, so all three columns are read for each
                    ' row.
                    If row(1) = "Chart" And (row(4) = "1314" Or row(4) = "2114") And row(5) = "Result" Then
                        ' spreadRow refers to the same DataRow, so setting column 1 to "Spread"
                        ' also writes into the source table row, and later reads of that row see
                        ' "Spread".
                        Dim spreadRow As DataRow = row
                        spreadRow(1) = "Spread"
                        item = New ComboBox
                        item.Text = row(display_field).ToString()
                        item.Tag = spreadRow
                        combo_box.Items.Add(item)
                    Else
                        item = New ComboBox
                        item.Text = row(display_field).ToString()
                        item.Tag = row
                        combo_box.Items.Add(item)
                    End If
                Else
                    Dim columnCount As Integer = row.Table.Columns.Count
                    ' A row whose column 4 is 1202 is kept only when at least one event of the
                    ' selected test and section has "Six Channels" as the caption of its fifth
                    ' scalar data row; Exit For stops at the first match, so the row is added
                    ' once.
                    If row.Table.Columns.Count >= 6 AndAlso row(4).ToString() = "1202" Then
                        Dim found As Boolean = False
                        Dim scalarData As New DataSet
                        Dim sectionRow As DataRow = CType(ComboBoxSection.SelectedItem.Tag, DataRow)
                        Dim testRow As DataRow = CType(ComboBoxTest.SelectedItem.Tag, DataRow)
                        Dim eventRows() As DataRow = Nothing
                        If _dsTestEventsByAssetList IsNot Nothing Then
                            eventRows = _dsTestEventsByAssetList.Tables("q_belmemex_test_event_by_asset").Select("test_type_id='" & testRow("test_type_id") & "' AND belmemex_as_sect_id='" & sectionRow(2) & "'", "gmt_event DESC")
                            For Each eventRow As DataRow In eventRows
                                Dim caption As String
                                ' One data request is made per event until a match is found; an
                                ' exception from this call falls outside the inner Try, so it ends
                                ' the whole load through the outer handler.
                                scalarData = CType(_pdo.getBelmeMexTestScalarDataDataSet(eventRow("asset_org_site"), eventRow("asset_UUID").ToString(), eventRow("belmemex_as_sect_id"), eventRow("test_type_id"), eventRow("gmt_event"), eventRow("gmt_event")), DataSet)
                                ' An event whose scalar data has fewer than five rows is skipped,
                                ' and the load goes on with the next event.
                                Try
                                    caption = CStr(scalarData.Tables("q_belmemex_test_event_num_data").Rows(4)("ts_caption"))
                                    If caption = "Six Channels" Then
                                        item = New ComboBox
                                        item.Text = row(display_field).ToString()
                                        item.Tag = row
                                        combo_box.Items.Add(item)
                                        Exit For
                                    End If
                                Catch
                                End Try
                            Next
                        End If
                    Else
                        item = New ComboBox
                        item.Text = row(display_field).ToString()
                        item.Tag = row
                        combo_box.Items.Add(item)
                    End If
                End If
            Next
            If combo_box.Items.Count > 0 Then combo_box.SelectedIndex = 0
            ' This always checks ComboBoxAvailable, whichever combo was filled: when it holds
            ' exactly the placeholder and one object, the object is selected directly.
            If ComboBoxAvailable.Items.Count = 2 Then ComboBoxAvailable.SelectedIndex = 1
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Works like LoadDataRowsIntoComboBox, but the text joins two fields with two spaces, and the
    ''' placeholder is always added, so setting SelectedIndex to 0 works even for an empty array.
    ''' </summary>
    Private Sub LoadDataRowsIntoComboBox2String(ByRef combo_box As ComboBox, ByVal incoming_datarow_array As DataRow(), ByVal display_field_1 As String, ByVal display_field_2 As String)
        Try
            combo_box.Items.Clear()
            combo_box.DisplayMember = "Text"
            Dim item As New ComboBox
            item.Text = MultiLang.Translate("Select One")
            item.Tag = "-1"
            combo_box.Items.Add(item)
            For Each row As DataRow In incoming_datarow_array
                If ComboBoxAvailable.SelectedText = "Result" Then
                    If row(1) = "Chart" And (row(4) = "1314" Or row(4) = "2114") And row(5) = "Result" Then
                        Dim spreadRow As DataRow = row
                        spreadRow(1) = "Spread"
                        item = New ComboBox
                        item.Text = row(display_field_1).ToString() & "  " & row(display_field_2).ToString()
                        item.Tag = spreadRow
                        combo_box.Items.Add(item)
                    Else
                        item = New ComboBox
                        item.Text = row(display_field_1).ToString() & "  " & row(display_field_2).ToString()
                        item.Tag = row
                        combo_box.Items.Add(item)
                    End If
                Else
                    item = New ComboBox
                    item.Text = row(display_field_1).ToString() & "  " & row(display_field_2).ToString()
                    item.Tag = row
                    combo_box.Items.Add(item)
                End If
            Next
            combo_box.SelectedIndex = 0
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the date list: the placeholder, an optional Baseline Test entry (Tag "0"), an
    ''' optional Last Test Taken entry (Tag "1"), then one entry per event shown in local time.
    ''' </summary>
    Private Sub LoadDataRowsIntoComboBoxDate(ByRef combo_box As ComboBox, ByVal incoming_datarow As DataRow(), ByVal display_field As String, ByVal test_type_id As String)
        Try
            Dim sectionRow As DataRow = CType(ComboBoxSection.SelectedItem.Tag, DataRow)
            ' The cast happens before Items.Clear, so when ComboBoxAvailable holds the string
            ' placeholder the cast fails and the date combo keeps its old items.
            Dim availableRow As DataRow = CType(ComboBoxAvailable.SelectedItem.tag, DataRow)
            combo_box.Items.Clear()
            combo_box.DisplayMember = "Text"
            Dim item As New ComboBox
            item.Text = MultiLang.Translate("Select One")
            item.Tag = "-1"
            combo_box.Items.Add(item)
            ' With no event rows, both fixed entries are offered without checking the data.
            If incoming_datarow Is Nothing Then
                item = New ComboBox
                item.Text = MultiLang.Translate("Baseline Test")
                item.Tag = "0"
                combo_box.Items.Add(item)
                item = New ComboBox
                item.Text = MultiLang.Translate("Last Test Taken")
                item.Tag = "1"
                combo_box.Items.Add(item)
            Else
                ' The baseline check filters only on test type, not on section, so a baseline in
                ' another section still adds the entry.
                Dim matches() As DataRow = _dsTestEventsByAssetList.Tables("q_belmemex_test_event_by_asset").Select("test_type_id='" & test_type_id & "' AND baseline='True'", "gmt_event DESC")
                If matches.Length > 0 Then
                    item = New ComboBox
                    item.Text = MultiLang.Translate("Baseline Test")
                    item.Tag = "0"
                    combo_box.Items.Add(item)
                End If
                ' Last Test Taken appears only when the selected section has an event for this
                ' test type.
                matches = _dsTestEventsByAssetList.Tables("q_belmemex_test_event_by_asset").Select("test_type_id='" & test_type_id & "' AND belmemex_as_sect_id='" & sectionRow(2) & "'", "gmt_event DESC")
                If matches.Length > 0 Then
                    item = New ComboBox
                    item.Text = MultiLang.Translate("Last Test Taken")
                    item.Tag = "1"
                    combo_box.Items.Add(item)
                End If
                For Each eventRow As DataRow In incoming_datarow
                    ' For test 12 with a "Time Domain" object, only events whose fifth scalar row
                    ' has the caption "Six Channels" are listed; an event with fewer than five
                    ' rows fails inside the Try and is skipped.
                    If test_type_id = "12" And availableRow(5) = "Time Domain" Then
                        Dim scalarData As New DataSet
                        Dim caption As String
                        scalarData = CType(_pdo.getBelmeMexTestScalarDataDataSet(eventRow("asset_org_site"), eventRow("asset_UUID"), eventRow("belmemex_as_sect_id"), eventRow("test_type_id"), eventRow("gmt_event"), eventRow("gmt_event")), DataSet)
                        Try
                            caption = CStr(scalarData.Tables("q_belmemex_test_event_num_data").Rows(4)("ts_caption"))
                            If caption = "Six Channels" Then
                                item = New ComboBox
                                item.Text = BelmemexTimeZoneInformation.DisplayDTForGMT_Event_UseLocal(_uiRef, eventRow(display_field).ToString()).ToString()
                                item.Tag = eventRow
                                combo_box.Items.Add(item)
                            End If
                        Catch
                        End Try
                    Else
                        item = New ComboBox
                        item.Text = BelmemexTimeZoneInformation.DisplayDTForGMT_Event_UseLocal(_uiRef, eventRow(display_field).ToString()).ToString()
                        item.Tag = eventRow
                        combo_box.Items.Add(item)
                    End If
                Next
            End If
            ' Index 0 is always the placeholder, since it is added right after the clear and
            ' before any event is read.
            combo_box.SelectedIndex = 0
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows a single placeholder entry with Tag "-1" and disables the combo; none of the loaders
    ''' in this file set Enabled back to True.
    ''' </summary>
    Private Sub LoadEmptyComboBox(ByRef combo_box As ComboBox, Optional ByVal combo_box_text As String = "Select One")
        Try
            combo_box.Items.Clear()
            combo_box.DisplayMember = "Text"
            Dim item As New ComboBox
            item.Text = combo_box_text
            item.Tag = "-1"
            combo_box.Items.Add(item)
            combo_box.SelectedIndex = 0
            combo_box.Enabled = False
        Catch ex As Exception
        End Try
    End Sub

End Class

End Namespace
