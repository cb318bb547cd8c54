' Handlers behind the report designer form, covering several jobs. They retype the selected shape
' through radio buttons and keep the bold, italic and underline buttons in step with the shared
' rich text box. They resize the text area against a picture and remove a designer page. They copy
' report-header controls between pages and fill the section and type combo boxes from a cached
' test-event dataset. Pages live in DesignerCollection and line up by index with the tabs of
' TabControlDesignerPages, so page removal must keep both in step. The flags
' _isLoadingSelectedTypes, _isLoadingRichTextBox and _isRemovingPage mark periods when the form is
' changing itself. Most methods swallow exceptions silently.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.SectionReportModel
Imports belmemex.util

Namespace belmemex.report
Partial Public Class DesignerForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' sender is used late-bound, so Checked, Name, Tag and BringToFront are resolved at run time.
    ''' A radio change raises this event twice, once for the button being unchecked and once for the
    ''' one being checked, and the Checked test keeps only the second. Nothing happens while
    ''' _isLoadingSelectedTypes is set, so loading a shape's saved type does not write it back.
    ''' </summary>
    Private Sub RadioButtonTypes_CheckedChanged(sender As Object, e As EventArgs)
        ' Fires when a radio button type is clicked - not necessarily only as a result of selection of a radio button
        If Not _isLoadingSelectedTypes _
        And sender.checked = True _
        And Not sender.name = "RadioButtonType1" _
        And Not sender.name = "RadioButtonType5" Then
            ' RadioButtonType1 never reaches either branch, so choosing it changes neither the
            ' shape's Tag nor the designer.
            sender.bringtofront()
            ' The radio button's Tag becomes the shape's Tag, and UpdateDesigner then redraws from
            ' that value. The insert-last-message link is hidden for every type except
            ' RadioButtonType5.
            _selectedARCShape.Tag = sender.tag
            UpdateDesigner(_selectedARCShape)
            LinkLabelInsertLastMessage.Visible = False
        ElseIf Not _isLoadingSelectedTypes _
        And sender.name = "RadioButtonType5" _
        And sender.checked = True Then
            ' Same steps as the branch above, except the insert-last-message link is shown for
            ' this type.
            sender.bringtofront()
            LinkLabelInsertLastMessage.Visible = True
            _selectedARCShape.Tag = sender.tag
            UpdateDesigner(_selectedARCShape)
        End If
    End Sub

    ''' <summary>
    ''' RichTextBox.SelectionFont is Nothing when the selection mixes fonts. The resulting exception
    ''' is swallowed and the toolbar buttons keep their previous pushed state.
    ''' </summary>
    Private Sub RichTextBoxShared_SelectionChanged(sender As Object, e As EventArgs) Handles RichTextBoxShared.SelectionChanged
        Try
            ToolBarButtonBold.Pushed = RichTextBoxShared.SelectionFont.Bold
            ToolBarButtonItalic.Pushed = RichTextBoxShared.SelectionFont.Italic
            ToolBarButtonUnderline.Pushed = RichTextBoxShared.SelectionFont.Underline
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The picture absorbs the text area's change with its bottom edge fixed. For example, height
    ''' 2.0 set to 1.5 gives an offset of 0.5, so the picture grows by 0.5 and its top moves up by
    ''' 0.5. Top plus height is therefore unchanged. This is skipped while _isLoadingRichTextBox is
    ''' set, so loading a value does not move anything.
    ''' </summary>
    Private Sub NumericUpDownTextAreaHeight_ValueChanged(sender As Object, e As EventArgs)
        Try
            If _isLoadingRichTextBox = False Then
                Dim offset = CSng(_selectedARCRtf.Height) - CSng(NumericUpDownTextAreaHeight.Value)
                _selectedARCRtf.Height = CSng(NumericUpDownTextAreaHeight.Value)
                _selectedARCPicture.Height += offset
                _selectedARCPicture.Top -= offset
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ButtonRemovePage_Click(sender As System.Object, e As System.EventArgs)
        Try

            If DesignerCollection(0) Is Nothing Then
                Exit Sub
            End If
            ' The flag stays True from here until the Finally block, including both early exits.
            _isRemovingPage = True

            Dim index = CShort(TabControlDesignerPages.SelectedIndex)
            Dim tabPage = TabControlDesignerPages.TabPages(index)
            ' The tab is removed first, so afterwards tab positions match the compacted
            ' DesignerCollection positions written in the loop below.
            TabControlDesignerPages.TabPages.Remove(tabPage)

            ' Removing the only page resets the array to one empty slot instead of a zero-length
            ' array.
            If DesignerCollection.Length = 1 Then
                ReDim DesignerCollection(0)
                Exit Sub
            End If

            ' tmpDesigner keeps the old array, because ReDim without Preserve makes a new, empty
            ' array one element shorter.
            Dim tmpDesigner() As belmemexDesigner
            tmpDesigner = DesignerCollection
            ReDim DesignerCollection(DesignerCollection.GetUpperBound(0) - 1)
            tmpDesigner(index) = Nothing
            Dim i As Short
            Dim newIndex As Short
            ' The loop compacts the pages. For example, [A, B, C] with index 1 removed becomes tmp
            ' [A, Nothing, C], then DesignerCollection [A, C], with the tabs retitled "Page 1" and
            ' "Page 2".
            For i = 0 To CShort(tmpDesigner.GetUpperBound(0))
                If tmpDesigner(i) IsNot Nothing Then
                    DesignerCollection(newIndex) = tmpDesigner(i)
                    TabControlDesignerPages.TabPages(newIndex).Title = MultiLang.TranslateFormat("Page {0}", newIndex + 1)
                    TabControlDesignerPages.TabPages(newIndex).ToolTip = MultiLang.TranslateFormat("Page {0}", newIndex + 1)
                    newIndex += 1
                End If
            Next

            setPageNumbers()
        Catch ex As Exception

        Finally
            _isRemovingPage = False
        End Try
    End Sub

    ''' <summary>
    ''' When copy_all is False, controls on the selected page whose name contains item_name, in any
    ''' case, are copied to the same-named controls on every other page. When copy_all is True, strt
    ''' stays 0, so page 0 becomes the source and all its controls are copied.
    ''' </summary>
    Private Sub HeaderSync_ItemChanged(ByVal item_name As String, Optional ByVal copy_all As Boolean = False)

        Try
            Dim curr_page = CType(CurrentDesigner.Report.Sections(GrapeCity.ActiveReports.Document.Section.SectionType.ReportHeader), GrapeCity.ActiveReports.SectionReportModel.Section)
            Dim strt As Short

            If copy_all = False Then strt = CShort(TabControlDesignerPages.SelectedIndex)
            curr_page = CType(DesignerCollection(CInt(strt)).Report.Sections(GrapeCity.ActiveReports.Document.Section.SectionType.ReportHeader), GrapeCity.ActiveReports.SectionReportModel.Section)
            For i As Short = 0 To DesignerCollection.GetUpperBound(0)
                If i <> strt Then
                    Dim trgt_page = CType(DesignerCollection(i).Report.Sections(GrapeCity.ActiveReports.Document.Section.SectionType.ReportHeader), GrapeCity.ActiveReports.SectionReportModel.Section)
                    For j As Short = 0 To CShort(curr_page.Controls.Count - 1)
                        ' InStr does a substring match. For example, "logo" matches both "logo"
                        ' and "header_logo", so every such control is synced.
                        If InStr(curr_page.Controls(j).Name.ToLower, item_name.ToLower) > 0 _
                            Or copy_all = True Then
                            Dim obj_name = curr_page.Controls(j).Name
                            ' The dispatch uses the lowercased full type name. Only Picture,
                            ' RichTextBox, Label and Shape are copied, and any other control type
                            ' is skipped. Each target must have a control of the same name and
                            ' type. Otherwise the exception ends the copy for every remaining
                            ' control and page.
                            Select Case CType(curr_page.Controls(j), Object).GetType.ToString.ToLower
                                Case "GrapeCity.ActiveReports.SectionReportModel.Picture".ToLower
                                    Dim header_obj As GrapeCity.ActiveReports.SectionReportModel.Picture = CType(curr_page.Controls(j), GrapeCity.ActiveReports.SectionReportModel.Picture)
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Picture).Height = header_obj.Height
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Picture).Width = header_obj.Width
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Picture).Top = header_obj.Top
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Picture).Left = header_obj.Left
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Picture).Tag = header_obj.Tag
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Picture).Image = header_obj.Image
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Picture).SizeMode = header_obj.SizeMode
                                    header_obj = Nothing
                                Case "GrapeCity.ActiveReports.SectionReportModel.RichTextBox".ToLower
                                    Dim header_obj As GrapeCity.ActiveReports.SectionReportModel.RichTextBox = CType(curr_page.Controls(j), GrapeCity.ActiveReports.SectionReportModel.RichTextBox)
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.RichTextBox).RTF = header_obj.RTF
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.RichTextBox).Height = header_obj.Height
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.RichTextBox).Width = header_obj.Width
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.RichTextBox).Top = header_obj.Top
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.RichTextBox).Left = header_obj.Left
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.RichTextBox).Tag = header_obj.Tag
                                    header_obj = Nothing
                                Case "GrapeCity.ActiveReports.SectionReportModel.Label".ToLower
                                    Dim header_obj As GrapeCity.ActiveReports.SectionReportModel.Label = CType(curr_page.Controls(j), GrapeCity.ActiveReports.SectionReportModel.Label)
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Label).Text = header_obj.Text
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Label).Height = header_obj.Height
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Label).Width = header_obj.Width
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Label).Top = header_obj.Top
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Label).Left = header_obj.Left
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Label).Tag = header_obj.Tag
                                    header_obj = Nothing
                                Case "GrapeCity.ActiveReports.SectionReportModel.Shape".ToLower

                                    Dim header_obj As GrapeCity.ActiveReports.SectionReportModel.Shape = CType(curr_page.Controls(j), GrapeCity.ActiveReports.SectionReportModel.Shape)
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Shape).Height = header_obj.Height
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Shape).Width = header_obj.Width
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Shape).Top = header_obj.Top
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Shape).Left = header_obj.Left
                                    CType(trgt_page.Controls(obj_name), GrapeCity.ActiveReports.SectionReportModel.Shape).Tag = header_obj.Tag
                                    header_obj = Nothing
                            End Select
                        End If
                    Next
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The asset test-event dataset is cached and refetched only when needed. A refetch happens
    ''' when it is forced, when the cache is Nothing, or when its table has no rows. For a report
    ''' that is not single-motor, it also happens when the first row's asset_org_site or asset_UUID
    ''' differs from the current selection.
    ''' </summary>
    Private Sub getdsTestEventsByAssetList(Optional ByVal force_refresh As Boolean = False)
        Try

            ' The current selection is updated first, so the comparison and the fetch use the
            ' selection as it is now.
            _currentSelection.UpdateCurrentSelectionType(_uiRef, _pdo)

            If Not force_refresh Then

                If _dsTestEventsByAssetList Is Nothing Then
                    force_refresh = True
                ElseIf _dsTestEventsByAssetList.Tables("q_belmemex_test_event_by_asset").Rows.Count = 0 Then
                    force_refresh = True
                ElseIf Not _reportDetails.isSingleMotor _
                    AndAlso Not (_dsTestEventsByAssetList.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("asset_org_site") = _currentSelection.s_assetOrgSite _
                                                         And _dsTestEventsByAssetList.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("asset_UUID").ToString = _currentSelection.s_assetUUID) Then
                    force_refresh = True
                End If
            End If

            If force_refresh Then

                If Not _reportDetails.isSingleMotor Then
                    _dsTestEventsByAssetList = _pdo.getTestEventsByAssetList(_currentSelection.s_assetOrgSite, _currentSelection.s_assetUUID)
                ElseIf _currentSelection.CurrentSelection = clsCurrentSelection.currentSelectionType.SingleSelect Then
                    _dsTestEventsByAssetList = _pdo.getTestEventsByAssetList(_reportDetails.asset_org_site, _reportDetails.asset_UUID)
                Else
                    _dsTestEventsByAssetList = Nothing
                End If
            End If
        Catch ex As Exception
            ' A failed fetch leaves the cache as Nothing, so the next call refetches.
            _dsTestEventsByAssetList = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' The dataset is refreshed before the combo boxes load, and the test combo loads before the
    ''' type combo because LoadComboBoxType reads ComboBoxTest's selected item. One failure skips
    ''' all later loads.
    ''' </summary>
    Private Sub initFromDataCombBoxes()
        Try
            getdsTestEventsByAssetList()
            LoadComboBoxSection()
            LoadComboBoxTest()
            LoadComboBoxType()
            LoadComboBoxAvailable()
            LoadComboBoxDate()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' i is the upper bound of the rows in arr. Test types 13 and 21 get four choices, ending with
    ''' Power Results. Type 5 gets only Test History. Any other type gets Select One, Graph and Test
    ''' History.
    ''' </summary>
    Private Sub LoadComboBoxType()

        Try

            With ComboBoxType
                .Items.Clear()
                .DisplayMember = "Text"

                Dim i As Integer = 2

                ' With no selected test, SelectedItem is Nothing and the exception leaves the
                ' combo cleared and empty.
                If ComboBoxTest.SelectedItem.tag.item("test_type_id") = 13 Then
                    i = 3
                ElseIf ComboBoxTest.SelectedItem.tag.item("test_type_id") = 5 Then
                    i = 0
                ElseIf ComboBoxTest.SelectedItem.tag.item("test_type_id") = 21 Then
                    i = 3
                End If

                ' The array has i + 1 rows of (display text, tag code). Select One carries -1,
                ' Graph 1, Test History 2 and Power Results 3.
                Dim arr(i, 1) As String

                If i = 0 Then
                    If ComboBoxTest.SelectedItem.tag.item("test_type_id") = 5 Then
                        arr(0, 0) = MultiLang.Translate("Test History")
                        arr(0, 1) = "2"
                    Else
                        arr(0, 0) = MultiLang.Translate("Graph")
                        arr(0, 1) = "1"
                    End If

                ElseIf i = 2 Then
                    arr(0, 0) = MultiLang.Translate("Select One")
                    arr(0, 1) = "-1"
                    arr(1, 0) = MultiLang.Translate("Graph")
                    arr(1, 1) = "1"
                    arr(2, 0) = MultiLang.Translate("Test History")
                    arr(2, 1) = "2"
                ElseIf i = 3 Then
                    arr(0, 0) = MultiLang.Translate("Select One")
                    arr(0, 1) = "-1"
                    arr(1, 0) = MultiLang.Translate("Graph")
                    arr(1, 1) = "1"
                    arr(2, 0) = MultiLang.Translate("Test History")
                    arr(2, 1) = "2"
                    arr(3, 0) = MultiLang.Translate("Power Results")
                    arr(3, 1) = "3"
                End If

                For j As Short = 0 To CShort(arr.GetUpperBound(0))
                    ' Each item is a ComboBox object used only to hold Text and Tag. DisplayMember
                    ' "Text" makes the list show its Text.
                    Dim item As New System.Windows.Forms.ComboBox
                    item.Text = arr(j, 0).ToString
                    item.Tag = arr(j, 1).ToString
                    .Items.Add(item)
                Next

                ' Preselects the first row, which is Select One except for test type 5, where it
                ' is Test History.
                .SelectedIndex = 0

            End With

        Catch ex As Exception

        End Try

    End Sub

    Private Sub LoadComboBoxSection()

        Try
            Dim ra As DataRow()
            ' The empty filter keeps every row of Table1. The rows are sorted by
            ' ref_belmemex_as_sect_id ascending and displayed by belmemex_as_sect_name.
            ra = _dsDistinctSectionTypeIDs.Tables("Table1").Select("", "ref_belmemex_as_sect_id ASC")
            LoadDataRowsIntoComboBox(ComboBoxSection, ra, "belmemex_as_sect_name")
        Catch ex As Exception

        End Try

    End Sub


End Class
End Namespace
