Imports belmemex.util
Imports Report.belmemex.report.util.reporthelper

Namespace belmemex.report
Partial Public Class DesignerForm
    Inherits Form

#Region "Private Worker Routines - Non interactive work, pure internal processing"

#Region "Load and Support Routines"

    Private Sub LoadHeaderComboSelection()
        Dim str_items_array(,) As String
        Dim item_counter As Short

        Try

            ' Setting SelectedItem below raises SelectedIndexChanged. While this flag is True,
            ' UpdateHeaderSelection restores the caption and value already stored in the layout
            ' instead of the defaults.
            _isLoadingHeaderCombo = True

            If _reportDetails.isSingleMotor Or _reportDetails.isBatch Then
                'These are the default caption and values for Report Header Selection
                ReDim str_items_array(8, 1)
                ' item_counter starts at 0 and is passed ByRef, so each call fills the next row.
                LoadComboItemIntoStringArray(str_items_array, item_counter, MultiLang.Translate("Nothing"), TAG_NOT_NOTHING)
                LoadComboItemIntoStringArray(str_items_array, item_counter, MultiLang.Translate("User Defined"), TAG_NOT_USER_DEFINED)
                LoadComboItemIntoStringArray(str_items_array, item_counter, MultiLang.Translate("Create Date"), TAG_NOT_CREATE_DATE)
                LoadComboItemIntoStringArray(str_items_array, item_counter, MultiLang.Translate("Submitted By"), TAG_NOT_SUBMITTED_BY)
                LoadComboItemIntoStringArray(str_items_array, item_counter, MultiLang.Translate("Asset Name"), TAG_NOT_ASSET_NAME)
                LoadComboItemIntoStringArray(str_items_array, item_counter, MultiLang.Translate("User Asset ID"), TAG_NOT_USER_ASSET_ID)
                LoadComboItemIntoStringArray(str_items_array, item_counter, MultiLang.Translate("Report Title"), TAG_NOT_REPORT_TITLE)
                LoadComboItemIntoStringArray(str_items_array, item_counter, MultiLang.Translate("Asset Location"), TAG_NOT_ASSET_LOCATION)
                LoadComboItemIntoStringArray(str_items_array, item_counter, MultiLang.Translate("Asset Condition"), TAG_NOT_ASSET_CONDITION)

                LoadComboBoxFromStringArray(ComboBoxHeaderComboSelection, str_items_array)
            Else
                'These are the default caption and values for Report Header Selection
                ReDim str_items_array(3, 1)
                LoadComboItemIntoStringArray(str_items_array, item_counter, MultiLang.Translate("Nothing"), TAG_NOT_NOTHING)
                LoadComboItemIntoStringArray(str_items_array, item_counter, MultiLang.Translate("User Defined"), TAG_NOT_USER_DEFINED)
                LoadComboItemIntoStringArray(str_items_array, item_counter, MultiLang.Translate("Create Date"), TAG_NOT_CREATE_DATE)
                LoadComboItemIntoStringArray(str_items_array, item_counter, MultiLang.Translate("Submitted By"), TAG_NOT_SUBMITTED_BY)

                LoadComboBoxFromStringArray(ComboBoxHeaderComboSelection, str_items_array)
            End If

            'Set the value of the combo box based on the currently selected shape.  Look up to see if it is found.  If 
            'it is not found, select the first item of the combo box
            Dim tag_value = TAG_NOT_NOTHING.ToLower
            Dim found_match As Boolean = False
            If Not _selectedARCShape.Tag Is Nothing Then
                tag_value = _selectedARCShape.Tag.ToString.ToLower
            End If

            For Each x As ComboBox In ComboBoxHeaderComboSelection.Items
                ' Tags are compared in lower case on both sides, so a stored tag matches
                ' regardless of case.
                If x.Tag.ToString.ToLower = tag_value.ToLower Then
                    ComboBoxHeaderComboSelection.SelectedItem = x
                    found_match = True
                    Exit For
                End If
            Next

            ' An untagged shape, or one whose tag is not in the list, falls back to the first
            ' item, "Nothing".
            If Not found_match Then
                ComboBoxHeaderComboSelection.SelectedItem = ComboBoxHeaderComboSelection.Items(0)
            End If

        Catch ex As Exception

        Finally
            _isLoadingHeaderCombo = False
        End Try
    End Sub

    Private Sub LoadComboBoxFromStringArray(ByVal combo_box As ComboBox, ByVal str_items(,) As String)
        Dim index_counter As Short
        Dim max_array_size As Short

        Try

            'Remove any existing combo box items
            combo_box.Items.Clear()
            combo_box.DisplayMember = "Text"

            max_array_size = str_items.GetUpperBound(0)

            'Loop through each these values and load them into the combo box.  In the combo box, display the caption and assign
            'the variable value to the Tag of the item
            For index_counter = 0 To max_array_size
                ' A ComboBox instance is used only to hold a Text/Tag pair. DisplayMember "Text"
                ' makes the list show the caption, and the Tag carries the keyword.
                Dim new_item As New ComboBox
                new_item.Text = str_items(index_counter, 0).ToString
                new_item.Tag = str_items(index_counter, 1).ToString
                combo_box.Items.Add(new_item)
            Next

        Catch ex As Exception

        End Try
    End Sub

    Private Sub LoadComboItemIntoStringArray(ByRef str_items(,) As String, ByRef index_counter As Short, ByVal default_caption As String, ByVal str_var As String)
        Try

            str_items(index_counter, 0) = default_caption
            str_items(index_counter, 1) = str_var

            index_counter += 1

        Catch ex As Exception

        End Try
    End Sub

    Private Sub LoadRadioButtonTypes(ByVal radio_button As RadioButton, ByVal is_visible As Boolean, Optional ByVal default_caption As String = "", Optional ByVal tag_value As String = "")
        Try
            ' The empty defaults clear both the caption and the tag, which suits hidden buttons.
            radio_button.Text = default_caption
            radio_button.Tag = tag_value
            radio_button.Visible = is_visible
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Format Header Image Text Selection"

    Private Sub ComboBoxHeaderComboSelection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxHeaderComboSelection.SelectedIndexChanged
        UpdateHeaderSelection()
    End Sub

    Private Sub UpdateHeaderSelection()
        'Load the text / value pairs into the controls based on the users selection from the combo box.  Once this is done, the text / value pairs can be modified by the user.

        'The user selects the text from the combo box.  Available options are the different keywords available for text within the reports.

        Dim radio_button_arc As ComboBox
        radio_button_arc = ComboBoxHeaderComboSelection.SelectedItem

        ' This requires a selected item. The tag decides which defaults fill the caption and value
        ' boxes.
        Dim tag_value = radio_button_arc.Tag.ToString.ToLower

        ' "Nothing" clears and locks both boxes, so no caption or value can be entered.
        If tag_value = TAG_NOT_NOTHING.ToLower Then
            TextBoxEditHeaderCaption.Text = ""
            TextBoxEditHeaderValue.Text = ""
            TextBoxEditHeaderCaption.Enabled = False
            TextBoxEditHeaderValue.Enabled = False

            If _isLoadingHeaderCombo Then
                With _selectedARCShape
                    TextBoxEditHeaderCaption.Text = ""
                    TextBoxEditHeaderValue.Text = ""
                End With
            End If

        ElseIf tag_value = TAG_NOT_USER_DEFINED.ToLower Then
            TextBoxEditHeaderCaption.Text = ""
            TextBoxEditHeaderValue.Text = ""
            TextBoxEditHeaderCaption.Enabled = True
            TextBoxEditHeaderValue.Enabled = True

            If _isLoadingHeaderCombo Then
                With _selectedARCShape
                    ' Mid is 1-based and "ShapeBorder_ " is 13 characters long, so Mid(name, 13)
                    ' returns everything after "ShapeBorder_". For example, "ShapeBorder_Left1"
                    ' gives "Left1", and that suffix names the sibling "Caption_Left1" and
                    ' "Value_Left1" controls in the same section.
                    TextBoxEditHeaderCaption.Text = MultiLang.Translate(.Parent.controls("Caption_" & Mid(.Name, "ShapeBorder_ ".Length)).text)
                    TextBoxEditHeaderValue.Text = MultiLang.Translate(.Parent.controls("Value_" & Mid(.Name, "ShapeBorder_ ".Length)).text)
                End With
            End If

        ElseIf tag_value = TAG_NOT_CREATE_DATE.ToLower Then
            TextBoxEditHeaderCaption.Text = radio_button_arc.Text
            ' This keeps the text before the first space of the current culture's date and time
            ' string, which is the date part when the short date itself has no spaces.
            TextBoxEditHeaderValue.Text = Today.ToString.Split(" ")(0)
            TextBoxEditHeaderCaption.Enabled = True
            TextBoxEditHeaderValue.Enabled = True

        ElseIf tag_value = TAG_NOT_SUBMITTED_BY.ToLower Then
            TextBoxEditHeaderCaption.Text = radio_button_arc.Text
            TextBoxEditHeaderValue.Text = _uiRef.activeselection.agent.agent_name
            TextBoxEditHeaderCaption.Enabled = True
            TextBoxEditHeaderValue.Enabled = True

        ElseIf tag_value = TAG_NOT_ASSET_NAME.ToLower Then
            ' For a selection that is not a single asset, neither box is changed. They keep the
            ' previous text and enabled state.
            If _currentSelection.CurrentSelection = clsCurrentSelection.currentSelectionType.SingleSelect Then
                TextBoxEditHeaderValue.Text = _currentSelection.s_assetName
                TextBoxEditHeaderCaption.Text = radio_button_arc.Text
                TextBoxEditHeaderCaption.Enabled = True
                TextBoxEditHeaderValue.Enabled = True
            End If

        ElseIf tag_value = TAG_NOT_USER_ASSET_ID.ToLower Then
            If _currentSelection.CurrentSelection = clsCurrentSelection.currentSelectionType.SingleSelect Then
                Dim _dataSetAsset As DataSet = _pdo.getAssetsList(_currentSelection.s_assetOrgSite, _currentSelection.s_assetUUID)
                TextBoxEditHeaderCaption.Text = radio_button_arc.Text

                If Not _dataSetAsset.Tables("asset").Rows(0)("lc_user_as_tag") Is Nothing Then
                    ' A database null cannot be converted to String, so it is mapped to an empty
                    ' value. Rows(0) assumes the lookup returned at least one row.
                    If Not _dataSetAsset.Tables("asset").Rows(0)("lc_user_as_tag") Is DBNull.Value Then
                        TextBoxEditHeaderValue.Text = _dataSetAsset.Tables("asset").Rows(0)("lc_user_as_tag")
                    Else
                        TextBoxEditHeaderValue.Text = ""
                    End If
                Else
                    TextBoxEditHeaderValue.Text = ""
                End If
                TextBoxEditHeaderCaption.Enabled = True
                TextBoxEditHeaderValue.Enabled = True
            End If

        ElseIf tag_value = TAG_NOT_ASSET_LOCATION.ToLower Then
            If _currentSelection.CurrentSelection = clsCurrentSelection.currentSelectionType.SingleSelect Then
                TextBoxEditHeaderCaption.Text = radio_button_arc.Text
                TextBoxEditHeaderValue.Text = General.GetAssetParentDisplayPath(_pdo, _currentSelection.s_assetUUID, _currentSelection.s_assetOrgSite, "")
                TextBoxEditHeaderCaption.Enabled = True
                TextBoxEditHeaderValue.Enabled = True
            End If

        ElseIf tag_value = TAG_NOT_ASSET_CONDITION.ToLower Then
            If _currentSelection.CurrentSelection = clsCurrentSelection.currentSelectionType.SingleSelect Then
                Dim _dataSetAsset As DataSet = _pdo.getAssetsList(_currentSelection.s_assetOrgSite, _currentSelection.s_assetUUID)
                TextBoxEditHeaderCaption.Text = radio_button_arc.Text
                TextBoxEditHeaderValue.Text = _dataSetAsset.Tables("asset").Rows(0)("belmemex_health_name").ToString
                TextBoxEditHeaderCaption.Enabled = True
                TextBoxEditHeaderValue.Enabled = True
            End If

        ElseIf tag_value = TAG_NOT_REPORT_TITLE.ToLower Then
            ' The title caption is translated here rather than taken from the list item. The value
            ' starts empty for the user to fill in.
            TextBoxEditHeaderCaption.Text = MultiLang.Translate("Report Title")
            TextBoxEditHeaderValue.Text = ""
            TextBoxEditHeaderCaption.Enabled = True
            TextBoxEditHeaderValue.Enabled = True

        Else
            ' For any other tag, the tag itself is shown as the value and the value box is locked.
            ' Only the caption stays editable.
            TextBoxEditHeaderCaption.Text = radio_button_arc.Text
            TextBoxEditHeaderValue.Text = radio_button_arc.Tag.ToString
            TextBoxEditHeaderCaption.Enabled = True
            TextBoxEditHeaderValue.Enabled = False

            If _isLoadingHeaderCombo Then
                With _selectedARCShape
                    TextBoxEditHeaderCaption.Text = .Parent.controls("Caption_" & Mid(.Name, "ShapeBorder_ ".Length)).text
                    TextBoxEditHeaderValue.Text = radio_button_arc.Tag.ToString
                End With
            End If
        End If
    End Sub

#End Region

#Region "Update Designer - The main routine for formatting the component based on the component selected by the user"

    Protected Friend Sub UpdateDesigner(ByVal arc_control As GrapeCity.ActiveReports.SectionReportModel.ARControl)

        Try

            Dim target_panel_type As editPanelTypes

            'Check if the current shape is one of the Images shapes.  To be valid the shape must be assigned as the parent object of the
            'chart control.  If it is valid, then set the _selectedARCShape and the _selectedARCChart variable will be set to the chart object
            _selectedARCShape = arc_control
            _selectedARCCaption = Nothing
            _selectedARCValue = Nothing
            _selectedARCRtf = Nothing
            _selectedARCPicture = Nothing

            'Set control flag to indicate if nothing (none) was selected
            Dim current_selection_nothing As Boolean = False

            'Set the enabling state of the controls based ot the return type, which is an enumeration of the path that was selected.
            'Define an initial state for the selected editable panel
            target_panel_type = editPanelTypes.PanelEditNothingSelected

            If Not _selectedARCShape Is Nothing Then
                ' This raises the selected border above the other controls in its section.
                _selectedARCShape.BringToFront()

                Dim selected_section As GrapeCity.ActiveReports.Document.Section.SectionType = _selectedARCShape.Parent.Type

                Select Case selected_section

                    Case GrapeCity.ActiveReports.Document.Section.SectionType.Detail
                        ' In the detail section, shapes whose name contains "remarks" are text-only
                        ' areas. All others are image and text areas.
                        If InStr(_selectedARCShape.Name.ToLower, "remarks") = 0 Then

                            ' An untagged shape takes its panel from whichever picture-type radio
                            ' button is already checked.
                            If CType(_selectedARCShape, GrapeCity.ActiveReports.SectionReportModel.Shape).Tag Is Nothing Then
                                'Set the edit panel based on the radio button that was previously selected
                                If RadioButtonType2.Checked Then
                                    target_panel_type = editPanelTypes.PanelEditImageWithText
                                ElseIf RadioButtonType4.Checked Or RadioButtonType5.Checked Then
                                    target_panel_type = editPanelTypes.PanelEditTextNoImage
                                Else
                                    target_panel_type = editPanelTypes.PanelEditNothing
                                End If
                            Else
                                Select Case CType(_selectedARCShape, GrapeCity.ActiveReports.SectionReportModel.Shape).Tag.ToString.ToLower
                                    Case TAG_IMAGE_WITH_NOTE.ToLower

                                        target_panel_type = editPanelTypes.PanelEditImageWithText

                                    Case TAG_IMAGE_NO_NOTE.ToLower

                                        target_panel_type = editPanelTypes.PanelEditImageNoText

                                    Case TAG_TEXT.ToLower, TAG_MESSAGE.ToLower

                                        target_panel_type = editPanelTypes.PanelEditTextNoImage

                                    Case TAG_NOTHING.ToLower

                                        ' The image branch re-tags the shape as TAG_IMAGE_WITH_NOTE
                                        ' and the text branches as TAG_TEXT or TAG_MESSAGE. A later selection of the
                                        ' same shape therefore takes that tag's case instead of this
                                        ' one.
                                        If RadioButtonType2.Checked Then
                                            'Image and text selected
                                            target_panel_type = editPanelTypes.PanelEditImageWithText
                                            _selectedARCShape.Tag = TAG_IMAGE_WITH_NOTE
                                        ElseIf RadioButtonType4.Checked Or RadioButtonType5.Checked Then
                                            'selected text to not display an image
                                            target_panel_type = editPanelTypes.PanelEditTextNoImage
                                            If RadioButtonType5.Checked Then
                                                _selectedARCShape.Tag = TAG_MESSAGE
                                            Else
                                                _selectedARCShape.Tag = TAG_TEXT
                                            End If
                                        Else
                                            'Do not display an image
                                            target_panel_type = editPanelTypes.PanelEditNothing
                                        End If

                                    Case Else
                                        target_panel_type = editPanelTypes.PanelEditNothing
                                End Select
                            End If

                            _selectedARCPicture = _selectedARCShape.Parent.Controls(Mid(_selectedARCShape.Name, "ShapeBorder_ ".Length))
                            _selectedARCRtf = _selectedARCShape.Parent.Controls("RichTextBox_" & Mid(_selectedARCShape.Name, "ShapeBorder_ ".Length))
                            ' This runs after the picture and rich-text references are set for the
                            ' new shape.
                            initRadioButtonPictureType()

                        Else
                            '_selectedARCShape is the rtf textbox
                            _selectedARCRtf = _selectedARCShape.Parent.Controls("RichTextBox_" & Mid(_selectedARCShape.Name, "ShapeBorder_ ".Length))
                            target_panel_type = editPanelTypes.PanelEditTextBoxOnly
                        End If

                    Case Else
                        'Check if the object is the logo or not
                        If InStr(_selectedARCShape.Name.ToLower, "logo") = 0 Then
                            'If the name does not contain Logo, then it is a header text shape
                            target_panel_type = editPanelTypes.PanelEditHeaderText
                            _selectedARCValue = _selectedARCShape.Parent.Controls("Value_" & Mid(_selectedARCShape.Name, "ShapeBorder_ ".Length))
                            _selectedARCCaption = _selectedARCShape.Parent.Controls("Caption_" & Mid(_selectedARCShape.Name, "ShapeBorder_ ".Length))
                            'Only left controls can support the full line width.  The checkbox should only be enabled for these objects 
                            'and checked if the width is the full page width.  All other values set it to false.
                            If InStr(_selectedARCShape.Name.ToLower, "left") > 0 Then
                                CheckBoxFullLine.Enabled = True
                                If _selectedARCShape.Width = 8.0F Then
                                    CheckBoxFullLine.Checked = True
                                Else
                                    CheckBoxFullLine.Checked = False
                                End If
                            Else
                                CheckBoxFullLine.Enabled = False
                                CheckBoxFullLine.Checked = False
                            End If

                        Else
                            _selectedARCPicture = _selectedARCShape.Parent.Controls("Picture_" & Mid(_selectedARCShape.Name, "ShapeBorder_ ".Length))
                            target_panel_type = editPanelTypes.PanelEditPictureOnly
                        End If

                End Select

            End If

            ' This is stored so ApplyEdittedItemsToControl knows which update to run.
            _editPanelType = target_panel_type

            ' This is also called when nothing is selected, so the panels are reset to the empty
            ' state.
            LoadEditPanels(target_panel_type)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Update / Apply Changes Routines"

    Private Sub LinkLabelApply_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelApply.LinkClicked
        ApplyEdittedItemsToControl()
    End Sub

    Private Sub LoadLogoMenu(ByVal enable_object As Boolean)

        ' The file source is checked first, so it remains selected even when the other sources are
        ' disabled.
        RadioButtonFromFile.Checked = True

        RadioButtonFromNameplate.Enabled = enable_object
        LinkLabelInsertNameplate.Enabled = enable_object
        RadioButtonFromData.Enabled = enable_object
        ComboBoxSection.Enabled = enable_object
        ComboBoxTest.Enabled = enable_object
        ComboBoxType.Enabled = enable_object
        ComboBoxAvailable.Enabled = enable_object
        ComboBoxDate.Enabled = enable_object
        LinkLabelInsertObject.Enabled = enable_object
        LinkLabelOpenObject.Enabled = enable_object
        LinkLabelResetObject.Enabled = enable_object
    End Sub

#Region "Apply Changes"

    Private Sub ApplyEdittedItemsToControl()

        Try

            'Update the selected control depending on the type of control that was selected for editing
            Select Case _editPanelType

                ' Only the header-text panel has an update here. The other panel types return
                ' without changing the layout.
                Case editPanelTypes.PanelEditImageWithText, editPanelTypes.PanelEditImageNoText, editPanelTypes.PanelEditTextNoImage, editPanelTypes.PanelEditNothing

                Case editPanelTypes.PanelEditPictureOnly

                Case editPanelTypes.PanelEditTextBoxOnly

                Case editPanelTypes.PanelEditHeaderText
                    UpdateHeaderItem()

                Case editPanelTypes.PanelEditNothingSelected
                    'Nothing is selected, therefore nothing needs to be updated

            End Select

        Catch ex As Exception

        End Try
    End Sub

#End Region

#End Region

#End Region

#Region "Private Messager Routines - Used to intercept when an interactive process is initiated by the user"
#End Region

#Region "Private Interactive Task Routines - Initiate interactive processing based on defined interative tasks"

#End Region

#Region "Custom Interface Events - Used to start an interactive process.  This is the Publisher of events"

#End Region

End Class
End Namespace
