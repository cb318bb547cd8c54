' Opens the report designer form for detail reports and handles the template-button and date
' controls that feed it. LoadDesignerDetailReports reads the radio buttons and template grids to
' choose a template type, then fills a clsReportDetails from either the selected template row or
' the active asset selection. It asks setDetailedReportAction for the action, which also decides
' through a ByRef flag whether the form is shown. It then hands the details, the selection and
' references to this form to a hidden DesignerForm before initializing it. selectButtonTemplate
' stores the pushed template button in RadioButtonCreateNew.Tag, and the create-new path later
' reads the template id from that button's Tag.
Imports System.Math
Imports System.ComponentModel
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports belmemex.common

Imports C1.Win.C1Chart
Imports belmemex.util
Imports Report.machine.engine

Namespace belmemex.report
Partial Public Class ReportSelection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a clsReportDetails for the chosen template and opens, prints or previews it through a
    ''' new DesignerForm. continue_process decides the form's fate: each early Return sets it False
    ''' first, so the Finally block closes and releases the form.
    ''' </summary>
    Private Sub LoadDesignerDetailReports(ByVal action_to_take As actionToTake)
        Dim continue_process As Boolean

        Dim _rptForm As DesignerForm
        'Determine if this is a batch or single asset report.
        'Determine if this is an Overview sheet or detail sheet.

        Dim _rptDetails As clsReportDetails
        Dim _currentSelection As clsCurrentSelection
        Dim selectedTemplateType As clsReportDetails.TemplateTypes
        Dim selectedDataRow As DataRow

        Try

            continue_process = True

            ' The form is registered with clsFormRef and kept hidden until all the details are
            ' set, so it is not seen half-configured.
            _rptForm = New DesignerForm
            clsFormRef.ADD_DesignerForm(_rptForm)

            _rptForm.Visible = False
            Me.Refresh()

            Try
                _rptDetails = New clsReportDetails
                _currentSelection = New clsCurrentSelection

                ' The current selection is captured from the UI and data object now, and is later
                ' used both for asset fields when editing and for the batch asset-type check.
                _currentSelection.UpdateCurrentSelectionType(_ui, _pdo)

                'This is used by the form to determine if the selected single asset template
                'is supposed to loaded or the a new one is to be created with the same settings.
                _rptDetails.isPrintOnly = RadioButtonTypeBatch.Checked
                _rptDetails.isDetailReport = True
                _rptDetails.previewFromDesigner = _previewFromDesigner

                selectedDataRow = Nothing
                ' Select Case True takes the first checked radio button, which fixes the template
                ' type and, for saved templates, which DataRow supplies the settings.
                Select Case True
                    Case RadioButtonReportsList.Checked, _
                         RadioButtonBatchList.Checked

                        selectedTemplateType = clsReportDetails.TemplateTypes.UserDefinedTemplates
                        Try
                            ' And evaluates both operands, so the first grid's ActiveRow is read
                            ' even when that grid is hidden. If that read throws, the Catch
                            ' retries with the second grid.
                            If fpsTemplateSelection.Visible = True And _
                                _ssTemplateSelection.ActiveRow.Tag IsNot Nothing Then

                                selectedDataRow = _ssTemplateSelection.ActiveRow.Tag
                            ElseIf _ssTemplateSelection2.ActiveRow.Tag IsNot Nothing Then
                                selectedDataRow = _ssTemplateSelection2.ActiveRow.Tag
                                ' Rows from the second grid whose "selected" column is "0" have no
                                ' chosen template, so the user is told and processing stops.
                                If selectedDataRow("selected") = "0" Then
                                    InformUser.Info(MultiLang.Translate("Please select an asset type that has a selected template."), "")
                                    continue_process = False
                                    Return
                                End If
                            End If
                        Catch ex As Exception
                            If _ssTemplateSelection2.ActiveRow.Tag IsNot Nothing Then
                                selectedDataRow = _ssTemplateSelection2.ActiveRow.Tag
                                If selectedDataRow("selected") = "0" Then
                                    InformUser.Info(MultiLang.Translate("Please select an asset type that has a selected template."), "")
                                    continue_process = False
                                    Return
                                End If
                            End If
                        End Try
                    ' Takes the same row-selection path as the reports and batch lists and also
                    ' yields user-defined templates.
                    Case RadioButtonTemplatesList.Checked
                        selectedTemplateType = clsReportDetails.TemplateTypes.UserDefinedTemplates
                        Try
                            If fpsTemplateSelection.Visible = True And _
                                _ssTemplateSelection.ActiveRow.Tag IsNot Nothing Then

                                selectedDataRow = _ssTemplateSelection.ActiveRow.Tag
                            ElseIf _ssTemplateSelection2.ActiveRow.Tag IsNot Nothing Then
                                selectedDataRow = _ssTemplateSelection2.ActiveRow.Tag
                                If selectedDataRow("selected") = "0" Then
                                    InformUser.Info(MultiLang.Translate("Please select an asset type that has a selected template."), "")
                                    continue_process = False
                                    Return
                                End If
                            End If
                        Catch ex As Exception
                            If _ssTemplateSelection2.ActiveRow.Tag IsNot Nothing Then
                                selectedDataRow = _ssTemplateSelection2.ActiveRow.Tag
                                If selectedDataRow("selected") = "0" Then
                                    InformUser.Info(MultiLang.Translate("Please select an asset type that has a selected template."), "")
                                    continue_process = False
                                    Return
                                End If
                            End If
                        End Try

                    Case RadioButtonCreateNew.Checked
                        selectedTemplateType = clsReportDetails.TemplateTypes.SystemTemplates

                    Case RadioButtonDefault.Checked
                        ' RadioButtonDefault.Tag is indexed: element 3 holds the template type and
                        ' element 1 holds the DataRow for the default template.
                        selectedTemplateType = CType(RadioButtonDefault.Tag(3), clsReportDetails.TemplateTypes)
                        selectedDataRow = RadioButtonDefault.Tag(1)

                End Select

                Select Case selectedTemplateType
                    Case clsReportDetails.TemplateTypes.UserDefinedTemplates
                        _rptDetails.rptSaved = True
                        ' An empty column is turned into 0 before CBool, so a blank flag reads as
                        ' False instead of failing conversion.
                        _rptDetails.isBatch = CBool(IIf(selectedDataRow("isBatch") = "", 0, selectedDataRow("isBatch")))
                        _rptDetails.isSingleMotor = CBool(IIf(selectedDataRow("isSingleAsset") = "", 0, selectedDataRow("isSingleAsset")))
                        _rptDetails.rptName = selectedDataRow("name")
                        _rptDetails.rptFileName = selectedDataRow("filename")
                        _rptDetails.isDefault = CBool(IIf(selectedDataRow("default") = "", 0, selectedDataRow("default")))
                        _rptDetails.as_type_code = selectedDataRow("asset_type")
                        'Use the information in the selected asset if it is a single and if the report was saved.
                        If _rptDetails.isSingleMotor And Not _editExistingTemplate Then
                            'Get the asset information from the saved report information.

                            If selectedDataRow("tag").ToString.Split(CChar("|"))(1) = _
                                _ui.activeselection.asset.asset_UUID Then

                                _rptDetails.asset_name = selectedDataRow("tag").ToString.Split(CChar("|"))(0)
                                _rptDetails.asset_UUID = selectedDataRow("tag").ToString.Split(CChar("|"))(1)
                                _rptDetails.asset_org_site = selectedDataRow("tag").ToString.Split(CChar("|"))(2)
                                _rptDetails.as_db_id = selectedDataRow("tag").ToString.Split(CChar("|"))(3)
                                _rptDetails.as_db_site = selectedDataRow("tag").ToString.Split(CChar("|"))(4)
                            Else

                                'Didn't save the current asset information, so load information from current form's selection.

                                _rptDetails.asset_name = _ui.activeselection.asset.name
                                _rptDetails.asset_UUID = _ui.activeselection.asset.asset_UUID
                                _rptDetails.asset_org_site = _ui.activeselection.asset.asset_org_site
                                _rptDetails.as_db_id = _ui.activeselection.asset.as_db_id
                                _rptDetails.as_db_site = _ui.activeselection.asset.as_db_site
                            End If
                        ElseIf _editExistingTemplate And _currentSelection IsNot Nothing Then
                            'We are using the asset information from the current selection.
                            _rptDetails.asset_name = _currentSelection.s_assetName
                            _rptDetails.asset_UUID = _currentSelection.s_assetUUID
                            _rptDetails.asset_org_site = _currentSelection.s_assetOrgSite
                            _rptDetails.as_db_id = _currentSelection.s_asDBID
                            _rptDetails.as_db_site = _currentSelection.s_asDBSite
                        End If

                        ' The edit flag is cleared once it has been used, so it affects only this
                        ' one load.
                        _editExistingTemplate = False

                        ' In multi-select mode the type is fixed to id "-1" and the name
                        ' "MultiAsset". Otherwise the display name is looked up by code, with
                        ' quotes doubled for the filter, so code O'X becomes 'O''X'.
                        If _ui.activeselection.isMultiSelectMode Then
                            _rptDetails.belmemex_as_type_id = "-1"
                            _rptDetails.belmemex_as_type_name = "MultiAsset"
                        Else
                            If _dsAssetTypeList IsNot Nothing And _rptDetails.as_type_code <> "" Then
                                Dim rows() As DataRow
                                rows = _dsAssetTypeList.Tables("asset_type_list").Select("as_type_code = '" & _rptDetails.as_type_code.Replace("'", "''") & "'")
                                If rows.Length > 0 Then
                                    _rptDetails.belmemex_as_type_name = rows(0)("name")
                                Else
                                    _rptDetails.belmemex_as_type_name = MultiLang.Translate("Unknown")
                                End If
                            Else
                                _rptDetails.belmemex_as_type_name = MultiLang.Translate("Unknown")
                            End If
                        End If
                    ' Default system templates take their settings from the row but are marked
                    ' unsaved, and no asset fields are filled here.
                    Case clsReportDetails.TemplateTypes.SystemDefaultTemplates
                        _rptDetails.rptSaved = False
                        _rptDetails.isBatch = CBool(IIf(selectedDataRow("isBatch") = "", 0, selectedDataRow("isBatch")))
                        _rptDetails.rptName = selectedDataRow("name")
                        _rptDetails.rptFileName = selectedDataRow("filename")
                        _rptDetails.isSingleMotor = CBool(IIf(selectedDataRow("isSingleAsset") = "", 0, selectedDataRow("isSingleAsset")))
                        _rptDetails.as_type_code = selectedDataRow("asset_type")

                    ' New reports from system templates take batch or single from the type radio
                    ' buttons and pull asset data from the live selection.
                    Case clsReportDetails.TemplateTypes.SystemTemplates
                        _rptDetails.rptSaved = False
                        _rptDetails.isBatch = RadioButtonTypeBatch.Checked
                        _rptDetails.isSingleMotor = RadioButtonTypeSingle.Checked

                        If _rptDetails.isSingleMotor Then

                            ' A single-asset report needs exactly one selected asset; otherwise
                            ' the user is told and processing stops.
                            If _ui.activeselection.isSingleSelectMode Then

                                _rptDetails.asset_name = _ui.activeselection.asset.name
                                _rptDetails.asset_org_site = _ui.activeselection.asset.asset_org_site
                                _rptDetails.asset_UUID = _ui.activeselection.asset.asset_UUID
                                _rptDetails.as_type_code = _ui.activeselection.asset.as_type_code
                                _rptDetails.as_db_id = _ui.activeselection.asset.as_db_id
                                _rptDetails.as_db_site = _ui.activeselection.asset.as_db_site

                                _rptDetails.asset_segment_uuid = _ui.activeselection.asset.asset_segment_uuid
                                _rptDetails.asset_segmentsite = _ui.activeselection.asset.asset_segmentsite
                            Else
                                MessageBox.Show(MultiLang.Translate("Please select a single asset or select another option."), MultiLang.Translate("Single Asset Report"), MessageBoxButtons.OK)
                                continue_process = False
                                Return
                            End If
                        Else
                            ' A batch report copies its type code from the single selected asset
                            ' and is refused in multi-select mode. A report that is neither single
                            ' nor batch gets code "-1", which means multi-asset.
                            If _rptDetails.isBatch Then
                                If _ui.activeselection.isSingleSelectMode Then
                                    _rptDetails.as_type_code = _ui.activeselection.asset.as_type_code
                                ElseIf _ui.activeselection.isMultiSelectMode Then
                                    MessageBox.Show(MultiLang.Translate("Please select one asset at a time, or select another option."), MultiLang.Translate("Multi Asset Report"), MessageBoxButtons.OK)
                                    continue_process = False
                                    Return
                                End If
                            Else
                                _rptDetails.as_type_code = "-1"
                            End If
                        End If
                        ' Code "-1" bypasses the type-list lookup. Any other code is resolved to a
                        ' name, and "Unknown" is used when there is no match or no list.
                        If _rptDetails.as_type_code = "-1" Then
                            _rptDetails.belmemex_as_type_id = "-1"
                            _rptDetails.belmemex_as_type_name = "MultiAsset"
                        ElseIf Not _dsAssetTypeList Is Nothing Then
                            Dim rows() As DataRow
                            rows = _dsAssetTypeList.Tables("asset_type_list").Select("as_type_code = '" & _rptDetails.as_type_code.Replace("'", "''") & "'")
                            If rows.Length > 0 Then
                                _rptDetails.belmemex_as_type_name = rows(0)("name")
                            Else
                                _rptDetails.belmemex_as_type_name = MultiLang.Translate("Unknown")
                            End If
                        Else
                            _rptDetails.belmemex_as_type_name = MultiLang.Translate("Unknown")
                        End If

                        ' RadioButtonCreateNew.Tag holds the template button pushed in
                        ' selectButtonTemplate, and that button's own Tag is the template id.
                        _rptDetails.TemplateID = RadioButtonCreateNew.Tag.tag
                        _rptDetails.rptName = ""
                        _rptDetails.rptFileName = ""


                    ' With no template type there is nothing to open, so the form is closed by the
                    ' Finally block.
                    Case clsReportDetails.TemplateTypes.none
                        continue_process = False
                        Return
                End Select

                'set the template type 
                _rptDetails.selectedTemplateType = selectedTemplateType

                ' continue_process is passed ByRef as show_form, so print and preview actions set
                ' it False here and the form stays hidden.
                _rptDetails.rptActionTaken = setDetailedReportAction(action_to_take, _rptDetails.isBatch, continue_process)

                ' Batch print or preview with fresh data for a specific type first checks that the
                ' current selection contains assets of that type.
                If (_rptDetails.as_type_code <> "-1") And _
                   _rptDetails.isBatch = True _
                    And (_rptDetails.rptActionTaken = clsReportDetails.rptActionType.PrintOnly_wNewData _
                         Or _rptDetails.rptActionTaken = clsReportDetails.rptActionType.PrintPreview_wNewData) Then

                    Dim bln_has_asset_type As Boolean

                    ' For a multiple selection the "item" table is searched for the type code. For
                    ' any other selection the single selected asset's type code is compared.
                    If _currentSelection.CurrentSelection = clsCurrentSelection.currentSelectionType.MultipleSelect Then
                        If _currentSelection.m_dsSelection IsNot Nothing Then
                            If _currentSelection.m_dsSelection.Tables("item").Select("as_type_code='" & _rptDetails.as_type_code.Replace("'", "''") & "'").Length > 0 Then
                                bln_has_asset_type = True
                            End If
                        End If
                    Else
                        If _currentSelection.s_asTypeCode = _rptDetails.as_type_code Then
                            bln_has_asset_type = True
                        End If
                    End If

                    If bln_has_asset_type = False Then
                        Dim no_asset_type As String
                        If _ui.activeselection.isSingleSelectMode Then
                            no_asset_type = MultiLang.
                                TranslateFormat("The current asset selection does not contain any {0}s.",
                                                _rptDetails.belmemex_as_type_name)
                        Else
                            no_asset_type = MultiLang.
                                TranslateFormat("The current asset selection does not contain any {0}s.",
                                                _rptDetails.belmemex_as_type_name)
                        End If

                        ' On this path continue_process is already False from
                        ' setDetailedReportAction, so returning closes the form.
                        MessageBox.Show(no_asset_type, MultiLang.TranslateFormat("{0} Report", _rptDetails.belmemex_as_type_name))

                        ' When a print run is in progress or cancelled, the buttons go back to the
                        ' idle set: Cancel is hidden and Close, Print and Preview are shown.
                        If _printIsCancelled = True Or _printInProgress = True Then
                            _printIsCancelled = False
                            ButtonCancel.Visible = False
                            ButtonClose.Visible = True
                            ButtonPrintOnly.Visible = True
                            ButtonPreview.Visible = True
                            _printInProgress = False
                        End If
                        Return
                    End If

                End If

                ' All references and details must be in place before forminitialize, which
                ' receives this form as its owner.
                _rptForm.setUIRef(_ui)
                _rptForm.pdo = _pdo
                _rptForm.AssemblyLocation = assemblyLocation
                _rptForm.currentSelection = _currentSelection
                _rptForm.reportDetals = _rptDetails
                _rptForm.ReportSelection = Me

                ' The type code is converted to a number here, so it must be numeric text; -1
                ' marks a multi-asset report.
                If CDbl(_rptDetails.as_type_code) = -1 Then
                    _rptForm.FireMultiAssetReport = True
                End If

                _rptForm.forminitialize(Me)
                ' Only the designer action leaves continue_process True and shows the form.
                If continue_process Then
                    _rptForm.Visible = True
                    _rptForm.Show()
                End If

                ' A form in preview-only mode is kept open by setting the flag back to True, which
                ' stops the Finally block from closing it.
                If _rptForm.PrintPreviewOnly Then
                    continue_process = True
                End If

                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            Catch ex As Exception
                ' Any failure reports its message and marks the form for closing in the Finally
                ' block.
                continue_process = False
                MessageBox.Show(ex.Message)

            Finally
                ' The form is closed and released whenever processing did not end with a form that
                ' should stay open.
                If Not continue_process Then
                    _rptForm.Close()
                    _rptForm = Nothing
                End If
            End Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Maps the requested action to a report action type and sets show_form False for print and
    ''' preview. is_batch is read but not changed.
    ''' </summary>
    Private Function setDetailedReportAction(ByVal action_to_take As ReportSelection.actionToTake, _
                                      Optional ByRef is_batch As Boolean = False, _
                                      Optional ByRef show_form As Boolean = True) As clsReportDetails.rptActionType

        Try
            ' The refresh checkbox is forced on first, so the fresh-data variants are always
            ' chosen. For example, OpenDesigner gives Designer_wNewData, or Designer when batch,
            ' and SendToPrinter gives PrintOnly_wNewData.
            CheckBoxRefreshData.Checked = True
            Dim rpt_action As clsReportDetails.rptActionType

            ' Designer is the fallback returned for any action not listed below.
            rpt_action = clsReportDetails.rptActionType.Designer

            Select Case action_to_take
                Case actionToTake.OpenDesigner
                    'open the form with the Report Template designer visible
                    If CheckBoxRefreshData.Checked And Not is_batch Then
                        rpt_action = clsReportDetails.rptActionType.Designer_wNewData
                    Else
                        rpt_action = clsReportDetails.rptActionType.Designer
                    End If
                Case actionToTake.SendToPrinter
                    'open the form and print the report
                    If CheckBoxRefreshData.Checked Or is_batch Then
                        rpt_action = clsReportDetails.rptActionType.PrintOnly_wNewData
                    Else
                        rpt_action = clsReportDetails.rptActionType.PrintOnly
                    End If
                    show_form = False
                Case actionToTake.ShowPreview
                    'open the form and print the report
                    If CheckBoxRefreshData.Checked Or is_batch Then
                        rpt_action = clsReportDetails.rptActionType.PrintPreview_wNewData
                    Else
                        rpt_action = clsReportDetails.rptActionType.PrintPreview
                    End If
                    show_form = False
            End Select
            Return rpt_action
        Catch ex As Exception

        End Try
    End Function

    Protected Sub ButtonClose_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A start date on or after the end date is reverted to _trackDate. For example, moving the
    ''' start from 1st to 10th while the end is the 5th restores the tracked value.
    ''' </summary>
    Protected Sub FromDTP_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        If fromDTP.Value >= toDTP.Value Then
            fromDTP.Value = _trackDate
        End If
    End Sub
    ''' <summary>
    ''' Clicking the button already stored as the selection keeps it pushed, so a second click does
    ''' not toggle it off. Any other button becomes the new selection.
    ''' </summary>
    Private Sub ButtonTemplate_Click(ByVal sender As System.Object, ByVal e As EventArgs)
        If RadioButtonCreateNew.Tag IsNot Nothing Then
            If RadioButtonCreateNew.Tag Is sender Then
                sender.PUSHED = True
            Else
                selectButtonTemplate(CType(sender, Crownwood.DotNetMagic.Controls.ButtonWithStyle))
            End If
        Else
            selectButtonTemplate(CType(sender, Crownwood.DotNetMagic.Controls.ButtonWithStyle))
        End If
    End Sub
    ''' <summary>
    ''' Makes the clicked template button the only pushed one and records it in
    ''' RadioButtonCreateNew.Tag for the create-new path.
    ''' </summary>
    Private Sub selectButtonTemplate(ByVal selected_button As Crownwood.DotNetMagic.Controls.ButtonWithStyle)
        Try
            Dim array_buttons() As Crownwood.DotNetMagic.Controls.ButtonWithStyle = _
                New Crownwood.DotNetMagic.Controls.ButtonWithStyle() _
                {ButtonTemplate21,
                ButtonTemplate12,
                ButtonTemplate22,
                ButtonTemplate11,
                ButtonTemplate10}

            For Each button As Crownwood.DotNetMagic.Controls.ButtonWithStyle In array_buttons
                ' Buttons are compared by Tag, so any button sharing the selected button's Tag
                ' also keeps its pushed state.
                If button.Tag <> selected_button.Tag Then
                    button.ResetPushed()
                End If
            Next
            RadioButtonCreateNew.Tag = selected_button
            ' Focus moves to the button's container after the selection is recorded.
            selected_button.Parent.Select()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Double-clicking a template button loads the selected report straight away.
    ''' </summary>
    Private Sub ButtonTemplate_DoubleClick(ByVal sender As System.Object, ByVal e As EventArgs)
        LoadSelectedReport()
    End Sub
    Private Sub ButtonTemplate10_DoubleClick(ByVal sender As System.Object, ByVal e As EventArgs)
        LoadSelectedReport()
    End Sub
    Private Sub ButtonTemplate11_DoubleClick(ByVal sender As System.Object, ByVal e As EventArgs)
        LoadSelectedReport()
    End Sub
End Class
End Namespace
