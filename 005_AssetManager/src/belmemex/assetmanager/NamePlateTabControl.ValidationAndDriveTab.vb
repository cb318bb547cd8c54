' Validates and edits the asset nameplate tabs. It checks required fields, moves focus to the
' first editable control, and filters, range-checks and formats numeric text boxes. Each numeric
' box's NamePlateTag names the DataRow and field that take the value. The Drive tab is built at
' run time from the asset type, and its required flags depend on the driver check box.
' setDriveOnSegmentDataSet must run before updateDriveInfoBasedOnSegmentLocation, because it fills
' _driveOnSegmentDS. The two numeric-box paths share _showOutOfRangePopUp.
Imports System.Drawing.Printing
Imports belmemex.util
Imports AssetManager.Logger
Imports AssetManager.NamePlateFormAuxForms

Namespace belmemex.assetmanager
    Partial Public Class NamePlateTabControl
        Inherits TabControl

        ''' <summary>
        ''' Walks every tab page in order and stops at the first empty required control. That is a
        ''' TextBox whose Tag.required is True and whose text is empty, or a ComboBox whose
        ''' SelectedItem is DBNull and whose text is empty. It switches to that tab, warns the user,
        ''' focuses the control and returns False.
        ''' </summary>
        Public Function CheckRequired() As Boolean
            Try
                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                For Each t As TabPage In Controls
                    For Each c In t.Controls
                        If TypeOf c Is TextBox Then
                            If c.Tag IsNot Nothing Then
                                If c.Tag.required = True And c.Text = "" Then
                                    SelectedTab = t
                                    ' The wait cursor is reset before the message box so it does
                                    ' not stay visible while the user reads the warning.
                                    Cursor.Current = Cursors.Default
                                    MessageBox.Show(MultiLang.Translate("Please fill out all required fields."), MultiLang.Translate("Required Field"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    c.Focus()
                                    Cursor.Current = Cursors.Default
                                    Return False
                                End If
                            End If
                        ElseIf TypeOf c Is ComboBox Then
                            If c.Tag.required = True And c.SelectedItem Is System.DBNull.Value Then
                                If c.Text = "" Then
                                    SelectedTab = t
                                    Cursor.Current = Cursors.Default
                                    MessageBox.Show(MultiLang.Translate("Please fill out all required fields."), MultiLang.Translate("Required Field"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    c.Focus()
                                    Cursor.Current = Cursors.Default
                                    Return False
                                End If
                            End If
                        End If
                    Next
                Next
                Cursor.Current = Cursors.Default
                Return True
            Catch ex As Exception
                Cursor.Current = Cursors.Default
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Does nothing until _tabsInitialized is set. Otherwise it focuses the first TextBox or
        ''' ComboBox, in Controls order, whose Tag.updateable is True. For a TextBox it also selects
        ''' all text, so typing replaces the value.
        ''' </summary>
        Private Sub HighlightFirstEditable(tab_page As TabPage)
            If Not _tabsInitialized Then Return
            For Each c In tab_page.Controls
                If TypeOf c Is TextBox Then
                    If c.Tag.updateable = True Then
                        c.Focus()
                        c.SelectAll()
                        Return
                    End If
                ElseIf TypeOf c Is ComboBox Then
                    If c.Tag.updateable = True Then
                        c.Focus()
                        Return
                    End If
                End If
            Next

        End Sub

        Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As System.EventArgs)
            HighlightFirstEditable(sender.selectedTab)
        End Sub

        ''' <summary>
        ''' Runs the highlight when the control is shown, because a tab change alone would not focus
        ''' anything on the first page.
        ''' </summary>
        Protected Overrides Sub OnVisibleChanged(e As System.EventArgs)
            MyBase.OnVisibleChanged(e)
            HighlightFirstEditable(_tabPageIdentification)
        End Sub

        Private Sub NumericTextBoxRange_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
            Dim name_plate_tag As NamePlateTag = sender.tag
            ' The key is rejected (Handled = True) whenever the charting helper returns False for
            ' this character.
            e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, , 2)
        End Sub

        Private Sub NumericTextBoxRange_LostFocus(sender As Object, e As System.EventArgs)
            formatNumValue(sender)
        End Sub

        Private Sub NumericTextBoxRange_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs)
            checkMaxNumValue(sender)
        End Sub

        ''' <summary>
        ''' Runs on every KeyUp, so it only warns and never stores a valid number. Empty text clears
        ''' the field to DBNull. Non-numeric text shows a prompt and puts back the stored value. A
        ''' value outside 0 to 99999 warns only when _showOutOfRangePopUp is True. The flag is then
        ''' set back to True, so a False flag suppresses just one warning.
        ''' </summary>
        Private Sub checkMaxNumValue(sender As Object)
            Dim name_plate_tag As NamePlateTag = sender.tag
            Dim new_value As String = sender.Text
            Dim data_row As DataRow = name_plate_tag.row
            Dim data_field As String = name_plate_tag.field
            Dim current_value As String

            Dim lowerBound As Integer = 0
            Dim upperBound As Integer = 99999

            ' A DBNull field becomes an empty string, so restoring it later blanks the box.
            If data_row(data_field) Is System.DBNull.Value Then
                current_value = ""
            Else
                current_value = data_row(data_field)
            End If

            If new_value = "" Then
                If data_row(data_field) IsNot System.DBNull.Value Then data_row(data_field) = System.DBNull.Value
            Else
                If _util.isNumeric(new_value) Then
                    Dim numValue As Double = MultiLang.ParseNumberToInvariantCulture(new_value)
                    If (numValue < lowerBound) Or (numValue > upperBound) Then
                        If _showOutOfRangePopUp Then
                            MessageBox.Show(MultiLang.TranslateFormat("The value needs to be between {0} and {1}", lowerBound, upperBound), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        _showOutOfRangePopUp = True
                    End If
                Else
                    MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
                    sender.Text = current_value
                End If
            End If

        End Sub

        ''' <summary>
        ''' Reformats numeric text to two decimals with FormatNumber, which groups digits by the
        ''' current culture. For example, 1234.5 shows as 1,234.50 under en-US settings. Non-numeric
        ''' text is left as typed.
        ''' </summary>
        Private Sub formatNumValue(sender As Object)
            If _util.isNumeric(sender.Text) Then
                Dim numDecs As Integer = 2
                Dim val As Double = MultiLang.ParseNumberToInvariantCulture(sender.Text)
                sender.text = FormatNumber(val, numDecs)
            End If
        End Sub

        ''' <summary>
        ''' Returns True when either frequency box is absent. A minimum without a maximum fails. A
        ''' minimum greater than the maximum also fails: for example, min 60 and max 50 shows the
        ''' message and returns False. Empty values on both sides pass.
        ''' </summary>
        Public Function compareFrequencyBoxRange() As Boolean
            If _driveMaxFreqTB Is Nothing Or _driveMinFreqTB Is Nothing Then Return True
            If _driveMaxFreqTB.Text <> "" Then
                If _driveMinFreqTB.Text <> "" AndAlso CInt(_driveMinFreqTB.Text) > CInt(_driveMaxFreqTB.Text) Then
                    MessageBox.Show(MultiLang.Translate("Minimum Range cannot be more than Maximum range"))
                    Return False
                End If
            Else
                If _driveMinFreqTB.Text <> "" Then
                    MessageBox.Show(MultiLang.Translate("Please enter a Maximum range"))
                    Return False
                End If
            End If
            ' This second check tests the same pair from the maximum's side, with its own message.
            If _driveMinFreqTB.Text <> "" Then
                If CInt(_driveMaxFreqTB.Text) < CInt(_driveMinFreqTB.Text) Then
                    MessageBox.Show(MultiLang.Translate("Maximum Range cannot be less than Minimum range"))
                    Return False
                End If
            End If
            Return True
        End Function

#Region "Numeric Text Box Events"

        Private Sub StaticTextBoxNumData_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
            Dim name_plate_tag As NamePlateTag = sender.tag
            e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, , 2)
        End Sub

        Private Sub StaticTextBoxNumData_LostFocus(sender As Object, e As System.EventArgs)
            setNumericTextBox(sender)
        End Sub

        Private Sub StaticTextBoxNumData_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs)
            If e.KeyCode <> Keys.Enter Then Return
            setNumericTextBox(sender)
        End Sub

        ''' <summary>
        ''' Commits a numeric box to its tagged DataRow field on LostFocus or Enter. Empty text
        ''' stores DBNull. A number between 0 and 99999 is shown with two decimals and stored as a
        ''' Double. For example, 12.5 shows as 12.50 and is stored as 12.5. A number out of range
        ''' sets _showOutOfRangePopUp to False and shows a warning. The box then gets the stored
        ''' value back, and the row is left unchanged. Non-numeric text is treated the same way
        ''' after a prompt.
        ''' </summary>
        Private Sub setNumericTextBox(sender As Object)
            Dim name_plate_tag As NamePlateTag = sender.tag
            Dim new_value As String = sender.Text
            Dim data_row As DataRow = name_plate_tag.row
            Dim data_field As String = name_plate_tag.field
            Dim current_value As String

            Dim lowerBound As Integer = 0
            Dim upperBound As Integer = 99999
            Dim numDecs As Integer = 2

            If data_row(data_field) Is System.DBNull.Value Then
                current_value = ""
            Else
                current_value = data_row(data_field)
            End If

            If new_value = "" Then
                data_row(data_field) = System.DBNull.Value
            Else
                If _util.isNumeric(sender.Text) Then
                    Dim val As Double = MultiLang.ParseNumberToInvariantCulture(new_value)
                    sender.text = FormatNumber(val, numDecs)
                    If (val < lowerBound) Or (val > upperBound) Then
                        ' Clearing the flag makes the next KeyUp range check skip its own popup,
                        ' so the user is not warned twice for the same entry.
                        _showOutOfRangePopUp = False
                        MessageBox.Show(MultiLang.TranslateFormat("The value needs to be between {0} and {1}", lowerBound, upperBound), MultiLang.Translate("Data Out Of Range"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        If current_value <> "" Then sender.text = FormatNumber(current_value, numDecs)
                    Else
                        _showOutOfRangePopUp = True
                    End If
                    If val < lowerBound Then
                        sender.text = current_value
                    ElseIf val > upperBound Then
                        sender.text = current_value
                    Else
                        data_row(data_field) = val
                    End If
                Else
                    MessageBox.Show(MultiLang.Translate("Please enter a Numeric Value"))
                    sender.Text = current_value
                End If
            End If
        End Sub

#End Region

#Region "Drive"

        ''' <summary>
        ''' Rebuilds the Drive tab only for asset types that have the drive option. If the segment
        ''' has its own drive data, that data's first row supplies the type id. The tab is then
        ''' built read-only and the driver box is checked. Otherwise the asset's drive_on_asset
        ''' table is used and the fields stay editable.
        ''' </summary>
        Private Sub updateDriveInfoBasedOnSegmentLocation()
            Try
                If _belmemexAssetTypeHasDriveOption Then
                    Dim isOnChild As Boolean = False
                    Dim belmemex_as_type_id As String = _assetDS.Tables("asset").Rows(0).Item("belmemex_as_type_id").ToString
                    ' Existing drive inputs are blanked first, so values from a previous location
                    ' do not remain.
                    clearDriveTabContent()
                    If _driveOnSegmentDS IsNot Nothing Then
                        isOnChild = True
                        belmemex_as_type_id = _driveOnSegmentDS.Tables(0).Rows(0).Item("belmemex_as_type_id").ToString
                    End If
                    If isOnChild Then
                        AddDriveTab(_driveOnSegmentDS.Tables(0), False, belmemex_as_type_id)
                        _driverCB.Checked = True
                    Else
                        AddDriveTab(_assetDS.Tables("drive_on_asset"), True, belmemex_as_type_id)
                    End If
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                MessageBox.Show(MultiLang.Translate("Error Updating Location"), MultiLang.Translate("Add Asset"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' An empty result or a failed lookup leaves _driveOnSegmentDS as Nothing. The caller then
        ''' falls back to the asset's own drive data.
        ''' </summary>
        Private Sub setDriveOnSegmentDataSet(segment_uuid As String)
            Try
                _driveOnSegmentDS = _pdo.getDriveOnSegment(segment_uuid)
                If _driveOnSegmentDS.Tables(0).Rows.Count = 0 Then _driveOnSegmentDS = Nothing
            Catch ex As Exception
                _driveOnSegmentDS = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Lays out the Drive tab from top to bottom, with row_position as the running y
        ''' coordinate. The check box goes at 30, and the first border at 60, which moves the
        ''' position to 90. Every type gets the manufacturer section. Type 1 adds stator, type 2
        ''' adds stator, field and field regulator input, and type 4 adds armature, field and field
        ''' regulator input. Any other id gets only the manufacturer section.
        ''' </summary>
        Private Sub AddDriveTab(drive_info_datatable As DataTable, is_updateable As Boolean, belmemex_as_type_id As String)
            If _belmemexAssetTypeHasDriveOption Then
                Dim drive_tab_page As TabPage = getDriveTab()
                Dim row_position As Integer = 30
                ' An existing page is reused, found by its translated title, so a rebuild does not
                ' add a second Drive tab.
                If drive_tab_page Is Nothing Then
                    drive_tab_page = New System.Windows.Forms.TabPage(MultiLang.Translate("Drive"))
                    Controls.Add(drive_tab_page)
                End If
                addDriveCheckBoxToStaticTabs(drive_tab_page, row_position, MultiLang.Translate("Has Drive"), is_updateable, "")
                row_position += 30

                AddBorderControlsToTab(drive_tab_page, row_position)
                AddDriveManufactureToTab(drive_tab_page, row_position, drive_info_datatable, is_updateable)

                Select Case belmemex_as_type_id
                    Case 1
                        AddBorderControlsToTab(drive_tab_page, row_position)
                        AddDriveStatorToTab(drive_tab_page, row_position, drive_info_datatable, is_updateable)
                    Case 2
                        AddBorderControlsToTab(drive_tab_page, row_position)
                        AddDriveStatorToTab(drive_tab_page, row_position, drive_info_datatable, is_updateable)
                        AddBorderControlsToTab(drive_tab_page, row_position)
                        AddDriveFieldToTab(drive_tab_page, row_position, drive_info_datatable, is_updateable)
                        AddBorderControlsToTab(drive_tab_page, row_position)
                        AddDriveFieldRegulatorInputToTab(drive_tab_page, row_position, drive_info_datatable, is_updateable)
                    Case 4
                        AddBorderControlsToTab(drive_tab_page, row_position)
                        AddDriveArmatureToTab(drive_tab_page, row_position, drive_info_datatable, is_updateable)
                        AddBorderControlsToTab(drive_tab_page, row_position)
                        AddDriveFieldToTab(drive_tab_page, row_position, drive_info_datatable, is_updateable)
                        AddBorderControlsToTab(drive_tab_page, row_position)
                        AddDriveFieldRegulatorInputToTab(drive_tab_page, row_position, drive_info_datatable, is_updateable)
                End Select

                ' The blank label placed after the last section gives the scrolling area a final
                ' element below the section content.
                AddTitleControlsToTab(drive_tab_page, " ", row_position)
                drive_tab_page.AutoScroll = True
                ' Required flags are applied after all inputs exist, so every new control is
                ' covered.
                setDriveTabControlsRequired()
            End If
        End Sub

        ''' <summary>
        ''' Finds the page by comparing its text with the translated "Drive" title, so the page
        ''' title must be created with the same translation. Returns Nothing when there is no match
        ''' or when enumeration fails.
        ''' </summary>
        Private Function getDriveTab() As TabPage
            Dim drive_tab_page As TabPage = Nothing
            Try
                For Each c As Control In Me.Controls
                    If TypeOf c Is TabPage Then
                        If c.Text = MultiLang.Translate("Drive") Then
                            drive_tab_page = c
                            Exit For
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
            Return drive_tab_page
        End Function

        Private Sub clearDriveTabContent()
            Dim drive_tab_page As TabPage = getDriveTab()

            Try
                If drive_tab_page IsNot Nothing Then
                    For Each c As Control In drive_tab_page.Controls
                        ' Exact type comparison means controls derived from TextBox or ComboBox
                        ' are not cleared.
                        If c.GetType = GetType(TextBox) Then
                            c.Text = ""
                        Else
                            If c.GetType = GetType(ComboBox) Then
                                Dim drop_down_list As ComboBox = c
                                ' SelectedIndex -1 leaves the combo box with no selection instead
                                ' of picking the first item.
                                drop_down_list.SelectedIndex = -1
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' A drive control is marked required only while _driverCB is checked and its
        ''' Tag.drive_required is set. Required controls turn salmon and others turn white.
        ''' CheckRequired later enforces the Tag.required value set here.
        ''' </summary>
        Private Sub setDriveTabControlsRequired()
            Dim drive_tab_page As TabPage = getDriveTab()
            Try
                If drive_tab_page IsNot Nothing Then
                    For Each ctrl As Control In drive_tab_page.Controls
                        If ctrl.GetType = GetType(TextBox) Or ctrl.GetType = GetType(ComboBox) Then
                            If _driverCB.Checked And ctrl.Tag.drive_required Then
                                ctrl.Tag.required = True
                                ctrl.BackColor = Color.Salmon
                            Else
                                ctrl.Tag.required = False
                                ctrl.BackColor = Color.White
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try

        End Sub

        Private Sub AddTitleControlsToTab(current_tab_page As TabPage, label_text As String, row_position As Integer)
            Dim label_section_title As New Label
            label_section_title.Text = label_text
            label_section_title.Location = New Point(30, row_position)
            label_section_title.Size = New Size(150, 16)
            label_section_title.Font = New Font("Microsoft Sans Serif", 9.75!, FontStyle.Bold)
            current_tab_page.Controls.Add(label_section_title)
        End Sub

        ''' <summary>
        ''' Draws a 2-pixel sunken line at the current row. Because row_position is ByRef, the
        ''' caller's position moves down by 30 unless increase_row_position is False.
        ''' </summary>
        Private Sub AddBorderControlsToTab(current_tab_page As TabPage, ByRef row_position As Integer, Optional ByRef increase_row_position As Boolean = True)
            Dim border As New Label
            border.Location = New Point(10, row_position)
            border.Size = New Size(350, 16)
            border.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
            border.AutoSize = False
            border.Height = 2
            current_tab_page.Controls.Add(border)
            If increase_row_position Then row_position += 30
        End Sub

        ''' <summary>
        ''' Reads only the first row and trims the text. It returns an empty string when the table
        ''' has no rows or lacks the column.
        ''' </summary>
        Private Function getDataRowValue(drive_datatable As DataTable, column_name As String) As String
            Dim value As String = ""
            If drive_datatable.Rows.Count > 0 And drive_datatable.Columns.Contains(column_name) Then
                value = drive_datatable.Rows(0).Item(column_name).ToString.Trim
            End If
            Return value
        End Function

#End Region

    End Class
End Namespace
