' Writes the values typed into the form's editing panel back into the report control currently
' selected in the designer: header items, pictures and comment text. The selected shape, caption,
' value, picture and rich text box live in shared _selectedARC fields. The handlers read these
' fields, and the clear handler sets most of them to Nothing, so each edit assumes a selection has
' filled them. Header edits end with HeaderSync_ItemChanged, keyed by the shape name without its
' ShapeBorder_ prefix. Comment text moves between the shared editor and the report control behind
' a label kept in the control's Tag, and _isLoadingRichTextBox stops the loader's own changes from
' being written back.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.SectionReportModel
Imports belmemex.util
Namespace belmemex.report
Partial Public Class DesignerForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies the header panel to the selected header item. The shape takes the Tag of the item
    ''' chosen in the combo box. That tag, compared without regard to case, decides how caption and
    ''' value are filled: cleared, copied from the two edit boxes, copied only under a single
    ''' selection, or built as a field string.
    ''' </summary>
    Private Sub UpdateHeaderItem()
        Try

            ' The Tag must be set first because the Select Case below reads it back.
            _selectedARCShape.Tag = ComboBoxHeaderComboSelection.SelectedItem.tag
            Select Case _selectedARCShape.Tag.ToString.ToLower
                Case TAG_NOT_NOTHING.ToLower
                    _selectedARCCaption.Text = ""
                    _selectedARCValue.Text = ""
                Case TAG_NOT_USER_DEFINED.ToLower
                    _selectedARCCaption.Text = Me.TextBoxEditHeaderCaption.Text
                    _selectedARCValue.Text = Me.TextBoxEditHeaderValue.Text
                Case TAG_NOT_CREATE_DATE.ToLower
                    Me._selectedARCCaption.Text = Me.TextBoxEditHeaderCaption.Text
                    Me._selectedARCValue.Text = Me.TextBoxEditHeaderValue.Text
                Case TAG_NOT_REPORT_TITLE.ToLower
                    _selectedARCCaption.Text = TextBoxEditHeaderCaption.Text
                    _selectedARCValue.Text = TextBoxEditHeaderValue.Text
                Case TAG_NOT_SUBMITTED_BY.ToLower
                    _selectedARCCaption.Text = TextBoxEditHeaderCaption.Text
                    _selectedARCValue.Text = TextBoxEditHeaderValue.Text
                Case TAG_NOT_ASSET_NAME.ToLower
                    ' The asset tags copy the edit boxes only under a single selection; otherwise
                    ' caption and value keep their previous text.
                    If _currentSelection.CurrentSelection = clsCurrentSelection.currentSelectionType.SingleSelect Then
                        _selectedARCCaption.Text = TextBoxEditHeaderCaption.Text
                        _selectedARCValue.Text = TextBoxEditHeaderValue.Text
                    End If
                Case TAG_NOT_USER_ASSET_ID.ToLower
                    If _currentSelection.CurrentSelection = clsCurrentSelection.currentSelectionType.SingleSelect Then
                        _selectedARCCaption.Text = TextBoxEditHeaderCaption.Text
                        _selectedARCValue.Text = TextBoxEditHeaderValue.Text
                    End If
                Case TAG_NOT_ASSET_LOCATION.ToLower
                    If _currentSelection.CurrentSelection = clsCurrentSelection.currentSelectionType.SingleSelect Then
                        _selectedARCCaption.Text = TextBoxEditHeaderCaption.Text
                        _selectedARCValue.Text = TextBoxEditHeaderValue.Text
                    End If
                Case TAG_NOT_ASSET_CONDITION.ToLower
                    If _currentSelection.CurrentSelection = clsCurrentSelection.currentSelectionType.SingleSelect Then
                        _selectedARCCaption.Text = TextBoxEditHeaderCaption.Text
                        _selectedARCValue.Text = TextBoxEditHeaderValue.Text
                    End If
                ' Any other tag is treated as a data field: the typed value goes to getFieldString
                ' with the asset's site and UUID for a single-motor report, and with Nothing for
                ' both otherwise.
                Case Else
                    ' single motor only
                    _selectedARCCaption.Text = TextBoxEditHeaderCaption.Text
                    If _reportDetails.isSingleMotor Then
                        _selectedARCValue.Text = CurrentDesigner.getFieldString(TextBoxEditHeaderValue.Text, _reportDetails.asset_org_site, _reportDetails.asset_UUID)
                    Else
                        _selectedARCValue.Text = CurrentDesigner.getFieldString(TextBoxEditHeaderValue.Text, Nothing, Nothing)
                    End If
            End Select
            ' put in the right size pieces
            'Size value caption and value then reposition the shape
            If Me.CheckBoxFullLine.Enabled Then
                ' Both layouts leave the shape 1.5 wider than the value box: 8 against 6.5, or
                ' 4.85 against 3.35.
                If Me.CheckBoxFullLine.Checked Then
                    _selectedARCValue.Width = 6.5
                    _selectedARCShape.Width = 8
                    ' The right-hand partner is found by name. For a shape named
                    ' ShapeBorder_HeaderLeft1, Replace gives ShapeBorder_HeaderRight1, and Mid
                    ' from position 13 drops the 12-character prefix. That gives
                    ' Value_HeaderRight1 and Caption_HeaderRight1, which are blanked so no text
                    ' remains beside the full-line item.
                    Dim right_value As String = Replace(_selectedARCShape.Name, "Left", "Right")
                    Dim right_rtf As GrapeCity.ActiveReports.SectionReportModel.RichTextBox = _selectedARCShape.Parent.Controls("Value_" & Mid(right_value, "ShapeBorder_ ".Length)) 'blank out any previous value and caption

                    Dim right_Caption As GrapeCity.ActiveReports.SectionReportModel.Label = _selectedARCShape.Parent.Controls("Caption_" & Mid(right_value, "ShapeBorder_ ".Length))

                    right_rtf.Text = ""
                    right_Caption.Text = ""
                    right_rtf = Nothing
                    right_Caption = Nothing
                Else
                    _selectedARCValue.Width = 3.35
                    _selectedARCShape.Width = 4.85
                End If
            End If


            ' Uses the same Mid offset as above to form the sync key. The shape is brought to
            ' front last, so it ends above its caption and value.
            Me.HeaderSync_ItemChanged(Mid(_selectedARCShape.Name, "ShapeBorder_ ".Length), False)
            _selectedARCCaption.BringToFront()
            _selectedARCValue.BringToFront()
            _selectedARCShape.BringToFront()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Inserts a picture into the selected shape and refreshes the designer for it. When the shape
    ''' name contains header in any case, it also calls the header sync for that item.
    ''' </summary>
    Private Sub LinkLabelEditPictureInsert_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        CurrentDesigner.InsertPicture(_selectedARCShape)
        UpdateDesigner(_selectedARCShape)
        'update the header value also
        If InStr(_selectedARCShape.Name.ToLower, "header") > 0 Then
            HeaderSync_ItemChanged(Mid(_selectedARCShape.Name, "ShapeBorder_ ".Length), False)
        End If
        Me.CurrentDesigner.SaveOnClose = True
    End Sub

    ''' <summary>
    ''' Same steps as the edit-picture insert handler, without the header sync.
    ''' </summary>
    Private Sub LinkLabelEditChartInsertPicture_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelEditChartInsertPicture.LinkClicked
        CurrentDesigner.InsertPicture(_selectedARCShape)
        UpdateDesigner(_selectedARCShape)
        Me.CurrentDesigner.SaveOnClose = True
    End Sub

    Private Sub LinkLableEditTextBoxInsertNote_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLableEditTextBoxInsertNote.LinkClicked

    End Sub

    ''' <summary>
    ''' Resets the selected object to the kind named by the clicked link's Tag, then empties its
    ''' picture and, unless the shape name contains logo, its rich text. Afterwards the picture,
    ''' rich text, caption and value fields are Nothing while the shape field stays set, so code
    ''' using them needs a fresh selection first.
    ''' </summary>
    Private Sub LinkLabelClearObject_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

        sender.bringtofront()
        _selectedARCShape.Tag = sender.tag
        UpdateDesigner(_selectedARCShape)
        _selectedARCPicture.Image = Nothing
        _selectedARCPicture.BringToFront()
        _selectedARCPicture = Nothing
        If InStr(_selectedARCShape.Name.ToLower, "logo") = 0 Then
            _selectedARCRtf.Text = ""
        End If
        _selectedARCRtf = Nothing
        _selectedARCCaption = Nothing
        _selectedARCValue = Nothing
        Me.CurrentDesigner.SaveOnClose = True
    End Sub

    ''' <summary>
    ''' Renders a message as a bitmap sized to the picture control and stores it there, tagged
    ''' TAG_MESSAGE, returning the same control. Sizes are multiplied by the screen DPI, so a 2 by 1
    ''' picture at 96 DPI gives a 192 by 96 bitmap. Text is drawn in black 12-point Times New Roman
    ''' from point 1,1, and anything beyond the bitmap's edges is cut off.
    ''' </summary>
    Private Function CreateMessageBodyPicture(ByVal picture_object As GrapeCity.ActiveReports.SectionReportModel.Picture, ByRef ref_message As String) As GrapeCity.ActiveReports.SectionReportModel.Picture
        Dim g As Graphics = Me.CreateGraphics()
        Dim width As Int32 = (picture_object.Width * g.DpiX)
        Dim height As Int32 = (picture_object.Height * g.DpiY)
        Dim my_bitmap As New Bitmap(width, height)
        Dim drawing As Graphics = Graphics.FromImage(my_bitmap)
        g.Dispose()
        Dim font As New Font("Times New Roman", 12)
        Dim text_width As Integer = CInt(Math.Ceiling(drawing.MeasureString(ref_message, font).Width))
        Dim text_height As Integer = CInt(Math.Ceiling(drawing.MeasureString(ref_message, font).Height))
        picture_object.Tag = TAG_MESSAGE
        drawing.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit
        drawing.DrawString(ref_message, font, Brushes.Black, 1, 1)
        drawing.Dispose()
        font.Dispose()
        picture_object.Image = my_bitmap
        Return picture_object
    End Function

    ''' <summary>
    ''' Returns the picture-type radio buttons and the data combo boxes to their initial state.
    ''' </summary>
    Private Sub LinkLabelResetObject_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        initRadioButtonPictureType()
        InitDataComboboxes(True)
    End Sub

    ''' <summary>
    ''' Each edit in the shared editor is written straight into the selected report control, except
    ''' while InitRichTextBoxCommentAndARC is loading it, since loading raises this same event.
    ''' </summary>
    Private Sub RichTextBoxShared_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBoxShared.TextChanged

        If _isLoadingRichTextBox Then Exit Sub
        UpdateCommentLine(sender)
        Me.CurrentDesigner.SaveOnClose = True

    End Sub

    ''' <summary>
    ''' Forces black text while keeping the user's selection. The whole text is selected so the
    ''' colour covers all of it, the font becomes 9-point Arial only when the box is empty, and the
    ''' old selection start and length are restored. This overload recognises either rich text box
    ''' type by its full type name in lower case; any other type returns unchanged.
    ''' </summary>
    Public Sub setRTFFont(ByRef to_rich_text_box As Object)

        Try
            Dim rB As Object = Nothing
            Dim ss = to_rich_text_box.GetType().ToString.ToLower
            If ss = "GrapeCity.ActiveReports.SectionReportModel.RichTextBox".ToString.ToLower Then
                rB = CType(to_rich_text_box, GrapeCity.ActiveReports.SectionReportModel.RichTextBox)
            ElseIf ss = "System.Windows.Forms.RichTextBox".ToString.ToLower Then
                rB = CType(to_rich_text_box, System.Windows.Forms.RichTextBox)
            End If
            If rB Is Nothing Then Exit Sub
            Dim selection_start As Integer = rB.SelectionStart
            Dim selection_length As Integer = rB.SelectionLength
            rB.SelectionStart = 0
            rB.SelectionLength = to_rich_text_box.Text.Length
            If rB.text = "" Then
                rB.font = New Font("Arial", 9)
            End If
            rB.SelectionColor = Color.Black
            rB.ForeColor = Color.Black
            rB.SelectionStart = selection_start
            rB.SelectionLength = selection_length

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same steps as the Object overload for an ActiveReports rich text box, with members still
    ''' reached late-bound.
    ''' </summary>
    Public Sub setRTFFont(ByRef to_rich_text_box As GrapeCity.ActiveReports.SectionReportModel.RichTextBox)

        Try
            Dim rB As Object = Nothing
            rB = to_rich_text_box
            If rB Is Nothing Then Exit Sub
            Dim selection_start As Integer = rB.SelectionStart
            Dim selection_length As Integer = rB.SelectionLength
            rB.SelectionStart = 0
            rB.SelectionLength = to_rich_text_box.Text.Length
            If rB.text = "" Then
                rB.font = New Font("Arial", 9)
            End If
            rB.SelectionColor = Color.Black
            rB.ForeColor = Color.Black
            rB.SelectionStart = selection_start
            rB.SelectionLength = selection_length

        Catch ex As Exception

        End Try

    End Sub

    Public Sub setRTFFont(ByRef to_rich_text_box As System.Windows.Forms.RichTextBox)

        Try
            Dim rB As Object = Nothing
            rB = to_rich_text_box
            If rB Is Nothing Then Exit Sub
            Dim selection_start As Integer = rB.SelectionStart
            Dim selection_length As Integer = rB.SelectionLength
            rB.SelectionStart = 0
            rB.SelectionLength = to_rich_text_box.Text.Length
            If rB.text = "" Then
                rB.font = New Font("Arial", 9)
            End If
            rB.SelectionColor = Color.Black
            rB.ForeColor = Color.Black
            rB.SelectionStart = selection_start
            rB.SelectionLength = selection_length

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes the shared editor's content into the selected report rich text box. When that
    ''' control's Tag holds a label, the label and everything before it are kept and only what
    ''' follows is replaced. With no label, or a label that is not found, the whole content is
    ''' replaced.
    ''' </summary>
    Private Sub UpdateCommentLine(ByVal input_rich_text_box As System.Windows.Forms.RichTextBox)

        Try

            If _selectedARCRtf Is Nothing Then
                Exit Sub
            End If
            Using work_rich_text_box As New System.Windows.Forms.RichTextBox
            Dim findThis As String = ""
            setRTFFont(_selectedARCRtf)
            If Not _selectedARCRtf.Tag Is Nothing Then findThis = _selectedARCRtf.Tag.ToString
            If findThis <> "" Then
                work_rich_text_box.Rtf = _selectedARCRtf.RTF
                ' InStr is 1-based and case-sensitive here. For the text "Remarks: old" with the
                ' label "Remarks:", the position is 1. The selection therefore starts at 0 + 8 =
                ' 8, just after the colon, with length 12 - 1 = 11 running to the end, so pasting
                ' the editor's RTF keeps the label.
                Dim label_position As Integer = InStr(work_rich_text_box.Text, findThis, CompareMethod.Binary)
                If label_position > 0 Then
                work_rich_text_box.SelectionStart = label_position - 1 + findThis.Length
                work_rich_text_box.SelectionLength = work_rich_text_box.Text.Length - label_position
                work_rich_text_box.SelectedRtf = input_rich_text_box.Rtf
                Else
                    work_rich_text_box.Rtf = input_rich_text_box.Rtf
                End If
                _selectedARCRtf.RTF = work_rich_text_box.Rtf
            Else
                work_rich_text_box.Rtf = input_rich_text_box.Rtf
                _selectedARCRtf.RTF = work_rich_text_box.Rtf
            End If
            End Using

            CurrentDesigner.Selection.Clear()
            CurrentDesigner.Selection.Select(_selectedARCShape)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected report rich text box into the shared editor. The editor is disabled when
    ''' nothing is selected or for a last-diagnostic-message control. If the control already has a
    ''' Tag, any Tag other than that marker is cleared, then set to Remarks: for a remarks shape or
    ''' to Comment: for a chart picture. The editor then shows only the text after that label, which
    ''' UpdateCommentLine later puts back behind it.
    ''' </summary>
    Private Sub InitRichTextBoxCommentAndARC(Optional ByVal clear_textbox As Boolean = False)
        Try
            ' Set before RichTextBoxShared changes so its TextChanged handler does not write the
            ' loading text back; the first early exit and the exception path clear it again.
            _isLoadingRichTextBox = True
            If _selectedARCRtf Is Nothing Then
                RichTextBoxShared.Enabled = False
                RichTextBoxShared.Rtf = ""
                _isLoadingRichTextBox = False
                Exit Sub
            End If
            If Not _selectedARCRtf.Tag Is Nothing Then
                If _selectedARCRtf.Tag.ToString.ToLower = TAG_LAST_DIAGNOSTIC_MESSAGE.ToLower Then
                    RichTextBoxShared.Enabled = False
                Else
                    RichTextBoxShared.Enabled = True
                End If
            Else
                RichTextBoxShared.Enabled = True
            End If
            'new to clear the model text on a new Chart textbox
            If clear_textbox Or _selectedARCShape.Tag.ToString.ToLower = TAG_TEXT.ToLower And RichTextBoxShared.Enabled And _selectedARCRtf.RTF = "" Then
                _selectedARCRtf.RTF = ""
                RichTextBoxShared.Rtf = ""
            End If

            If _selectedARCRtf.RTF <> "" Then
                RichTextBoxShared.Rtf = _selectedARCRtf.RTF
            End If

            If _selectedARCRtf Is Nothing Then
                RichTextBoxShared.Enabled = False
                RichTextBoxShared.Rtf = ""
                Exit Sub
            End If
            If Not _selectedARCRtf.Tag Is Nothing Then
                If _selectedARCRtf.Tag.ToString.ToLower <> TAG_LAST_DIAGNOSTIC_MESSAGE.ToLower Then
                    _selectedARCRtf.Tag = Nothing
                End If
                If _selectedARCShape.Tag.ToString.ToLower = TAG_REMARKS.ToLower Then
                    _selectedARCRtf.Tag = MultiLang.Translate("Remarks:")
                ElseIf Not _selectedARCPicture Is Nothing Then

                    If Not _selectedARCPicture.Tag Is Nothing Then
                        If _selectedARCPicture.Tag.ToString.ToLower = "report.belmemex.report.chart" Then
                            _selectedARCRtf.Tag = MultiLang.Translate("Comment:")
                        End If
                    End If

                End If
            End If
            Dim findThis As String = ""
            If Not _selectedARCRtf.Tag Is Nothing Then findThis = _selectedARCRtf.Tag.ToString
            If findThis <> "" Then
                Using rtb As New System.Windows.Forms.RichTextBox
                rtb.Rtf = _selectedARCRtf.RTF
                ' Same arithmetic as in UpdateCommentLine: for "Comment: note", the selection
                ' starts at 1 + 8 - 1 = 8, just after the colon, and runs to the end, leaving "
                ' note" in the editor.
                Dim label_position As Integer = InStr(rtb.Text, findThis)
                If label_position > 0 Then
                rtb.SelectionStart = label_position + findThis.Length - 1
                rtb.SelectionLength = rtb.Text.Length - label_position + 1
                RichTextBoxShared.Rtf = rtb.SelectedRtf
                Else
                    RichTextBoxShared.Rtf = _selectedARCRtf.RTF
                End If
                End Using
            Else
                RichTextBoxShared.Rtf = _selectedARCRtf.RTF
            End If
            ' Both boxes get black text, and either one that is still empty gets 9-point Arial.
            setRTFFont(RichTextBoxShared)
            setRTFFont(_selectedARCRtf)
            CurrentDesigner.Selection.Clear()
            CurrentDesigner.Selection.Select(_selectedARCShape)
            _isLoadingRichTextBox = False
        Catch ex As Exception
            _isLoadingRichTextBox = False
        End Try
    End Sub

    Private Sub RadioButtonStretch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ChangePictureMode(sender)
    End Sub

    Private Sub RadioButtonZoom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ChangePictureMode(sender)
    End Sub

    Private Sub RadioButtonClip_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ChangePictureMode(sender)
    End Sub

    ''' <summary>
    ''' Sets the picture's size mode from the radio button's caption, matched in lower case against
    ''' stretch, clip and zoom; any other caption leaves the mode unchanged. Header shapes are
    ''' synced even when no picture is selected.
    ''' </summary>
    Private Sub ChangePictureMode(ByVal radio_button As RadioButton)
        Try
            If Not _selectedARCPicture Is Nothing Then

                Select Case radio_button.Text.ToLower
                    Case "stretch"
                        _selectedARCPicture.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Stretch
                    Case "clip"
                        _selectedARCPicture.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Clip
                    Case "zoom"
                        _selectedARCPicture.SizeMode = GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
                End Select
            End If
            'update the header value also
            If InStr(_selectedARCShape.Name.ToLower, "header") > 0 Then
                HeaderSync_ItemChanged(Mid(_selectedARCShape.Name, "ShapeBorder_ ".Length), False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the picture's size mode by checking the matching radio button. Checking a button
    ''' raises its CheckedChanged handler, which calls ChangePictureMode with that button.
    ''' </summary>
    Private Sub UpdatePictureModeForPanelEditPicture()
        Try
            Select Case _selectedARCPicture.SizeMode
                Case GrapeCity.ActiveReports.SectionReportModel.SizeModes.Stretch
                    RadioButtonEditPictureStretch.Checked = True
                Case GrapeCity.ActiveReports.SectionReportModel.SizeModes.Clip
                    RadioButtonEditPictureClip.Checked = True
                Case GrapeCity.ActiveReports.SectionReportModel.SizeModes.Zoom
                    RadioButtonEditPictureZoom.Checked = True
            End Select
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RadioButtonEditPictureClip_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonEditPictureClip.CheckedChanged
        ChangePictureMode(sender)
    End Sub

    Private Sub RadioButtonEditPictureStretch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonEditPictureStretch.CheckedChanged
        ChangePictureMode(sender)
    End Sub

    Private Sub RadioButtonEditPictureZoom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonEditPictureZoom.CheckedChanged
        ChangePictureMode(sender)
    End Sub
End Class
End Namespace
