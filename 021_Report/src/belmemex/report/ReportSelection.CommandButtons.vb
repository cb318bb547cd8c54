' Drives the command buttons and side panels of the report selection form, and turns the chosen
' report list entry into a generated report. Selecting an entry runs determinePanelToBeLoaded,
' which first sets button state through CommandButtons_ChangeStatus and then loads the panel for
' Detailed, Word Report Templates or any other entry; double-clicking an entry runs
' LoadSelectedReport instead. Preview and Print set the shared _action field before calling
' LoadDefaultReports. That method fills the multi-select dataset through fillActiveSelection and
' then builds one or two Report objects, chosen by the list index. The _printInProgress flag, set
' by a print run from entry 6 and cleared by resetButtons, blocks the sheet reloads done by
' Refresh and by OnFocusRefresh.
Imports belmemex.util
Imports FarPoint.Win.Spread
Namespace belmemex.report
Partial Public Class ReportSelection
    Inherits System.Windows.Forms.Form

#Region "member variables"

#End Region

#Region "Command Buttons"

#Region "State Changer"
    ''' <summary>
    ''' Sets the Edit, Preview, Print and Refresh buttons, the template sheet and the menu bar from
    ''' the list entry and the Detailed radio buttons. items_found affects only the reports-list
    ''' branch and the final fallback branch. With the default True, those two branches enable all
    ''' four buttons. Any exception, for example from an unset control, is discarded and leaves the
    ''' controls as they were.
    ''' </summary>
    Private Sub CommandButtons_ChangeStatus(Optional items_found As Boolean = True)
        Try
            ' Both sides go through MultiLang.Translate, so the match against "Detailed" holds in
            ' whatever language the list text is shown.
            Select Case MultiLang.Translate(reportLB.Text)
                Case MultiLang.Translate("Detailed")
                    ' Creating a new detailed report disables every action button and hides the
                    ' menu bar. Item 0 is still enabled and made visible, so it is ready once the
                    ' bar is shown again.
                    If RadioButtonCreateNew.Checked Then
                        ButtonEdit.Enabled = False
                        ButtonPreview.Enabled = False
                        ButtonPrintOnly.Enabled = False
                        ButtonRefresh.Enabled = False
                        fpsTemplateSelection.Visible = False
                        _menuBar.Enabled = False
                        _menuBar.Visible = False
                        ' The count check keeps Items(0) from throwing on an empty menu.
                        If _menuBar.Items.Count > 0 Then
                            _menuBar.Items(0).Enabled = True
                            _menuBar.Items(0).Visible = True
                        End If
                    ElseIf RadioButtonDefault.Checked Then
                        ' The default detailed report needs no list selection, so the four buttons
                        ' are enabled here whatever items_found says.
                        ButtonEdit.Enabled = True
                        ButtonPreview.Enabled = True
                        ButtonPrintOnly.Enabled = True
                        ButtonRefresh.Enabled = True
                        fpsTemplateSelection.Visible = False
                        _menuBar.Enabled = False
                        _menuBar.Visible = False
                    ElseIf RadioButtonReportsList.Checked Then
                        ' With a reports list the buttons follow items_found. For example, a call
                        ' with False leaves Edit, Preview, Print and Refresh disabled while the
                        ' menu bar stays shown.
                        ButtonEdit.Enabled = items_found
                        ButtonPreview.Enabled = items_found
                        ButtonPrintOnly.Enabled = items_found
                        ButtonRefresh.Enabled = items_found
                        fpsTemplateSelection.Visible = False
                        _menuBar.Enabled = True
                        _menuBar.Visible = True
                        If _menuBar.Items.Count > 0 Then
                            _menuBar.Items(0).Enabled = True
                            _menuBar.Items(0).Visible = True
                        End If
                        ' Choosing the reports list always forces Single type back on, which drops
                        ' any Batch choice.
                        RadioButtonTypeBatch.Checked = False
                        RadioButtonTypeSingle.Checked = True
                    Else
                        ' Reached when none of the three named radio buttons is checked. It
                        ' behaves like the reports-list branch but leaves the menu items and type
                        ' radios as they are.
                        ButtonEdit.Enabled = items_found
                        ButtonPreview.Enabled = items_found
                        ButtonPrintOnly.Enabled = items_found
                        ButtonRefresh.Enabled = items_found
                        fpsTemplateSelection.Visible = False
                        _menuBar.Enabled = True
                        _menuBar.Visible = True
                    End If
                ' Every entry other than Detailed can be previewed, printed or refreshed but not
                ' edited.
                Case Else
                    ButtonEdit.Enabled = False
                    ButtonPreview.Enabled = True
                    ButtonPrintOnly.Enabled = True
                    ButtonRefresh.Enabled = True
                    fpsTemplateSelection.Visible = False
                    _menuBar.Enabled = False
                    _menuBar.Visible = False
            End Select
        Catch ex As Exception
        End Try
    End Sub

#End Region

#End Region

    ' ##########################################################################################
    '   ReportListBox Code
    '############################################################################################

    Protected Sub reportLB_DoubleClick(sender As Object, e As EventArgs)
        LoadSelectedReport()
    End Sub

    ''' <summary>
    ''' Picks the action from the visible panel. The default-reports panel opens a preview and also
    ''' stores ShowPreview in _action. Otherwise the detailed report opens in the designer, and
    ''' _action is left unchanged.
    ''' </summary>
    Private Sub LoadSelectedReport()
        Try
            If PanelDefaultReports.Visible Then
                _action = actionToTake.ShowPreview
                LoadDefaultReports(actionToTake.ShowPreview)
            Else
                LoadDesignerDetailReports(actionToTake.OpenDesigner)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Protected Sub reportLB_SelectedIndexChanged(sender As Object, e As EventArgs)
        determinePanelToBeLoaded()
    End Sub

    ''' <summary>
    ''' Shows the main buttons and resets their state before choosing a panel, so every entry starts
    ''' from the layout CommandButtons_ChangeStatus gives. The Word templates branch then hides the
    ''' main buttons again.
    ''' </summary>
    Private Sub determinePanelToBeLoaded()
        Try
            PanelMainButtons.Visible = True

            CommandButtons_ChangeStatus()
            ' Compares translated text rather than SelectedIndex, unlike LoadDefaultReports, which
            ' switches on the index.
            Select Case MultiLang.Translate(reportLB.Text)
                Case MultiLang.Translate("Detailed")
                    Try
                        ' _ui is late-bound, so a missing active selection fails here at run time.
                        ' Any exception from this check ends up in the catch below, which asks the
                        ' user to pick an asset. A failing panel load shows its own error.
                        If _ui.activeselection.isSingleSelectMode Or _ui.activeselection.isMultiSelectMode Then
                            Try
                                LoadPanelDesignerDetailedReportItems()
                            Catch exception2 As Exception
                                MessageBox.Show(exception2.ToString())
                            End Try
                        End If
                    Catch exception1 As Exception
                        InformUser.Info(MultiLang.Translate("Please select an asset before designing or previewing a detailed report."), "")
                    End Try
                Case MultiLang.Translate("Word Report Templates")
                    loadPanelWordTemplateItems()
                Case Else
                    LoadPanelDefaultReportItems()
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hides both report panels and the main buttons, shows the description for the selected row
    ''' and puts the Word options panel on the right. Errors are shown in full text to the user.
    ''' </summary>
    Private Sub loadPanelWordTemplateItems()
        PanelDesignerDetailedReports.Enabled = False
        PanelDesignerDetailedReports.Visible = False
        PanelDefaultReports.Enabled = False
        PanelDefaultReports.Visible = False
        PanelMainButtons.Visible = False

        Try
            ' Row N of the first table in formContentDS must describe list entry N. If
            ' SelectedIndex is -1 or past the last row, the catch below reports the error.
            Dim row As DataRow = formContentDS.Tables(0).Rows(reportLB.SelectedIndex)
            descTA.Text = CStr(row("desc"))
            ' The loader is created once and kept in _wordOptionsLoader, so its panel is added to
            ' PanelRightMain only on the first visit.
            If _wordOptionsLoader Is Nothing Then
                _wordOptionsLoader = New WordReportOptionsPanelLoader(_refObjects)
                Dim rightPanel As Panel = _wordOptionsLoader.LoadWordOptionsPanel()
                PanelRightMain.Controls.Add(rightPanel)
            Else
                ' On later visits the panel is loaded again, but the returned panel is not added
                ' to PanelRightMain a second time.
                Dim rightPanel As Panel = _wordOptionsLoader.LoadWordOptionsPanel()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try
    End Sub


    ''' <summary>
    ''' Shows and brings to front each panel in _panelSelectionCollection whose Tag matches the
    ''' given name, ignoring case, and disables and hides all other panels.
    ''' </summary>
    Private Sub setPanelSelectionFocus(selection_tag_name As String)
        Try
            For Each _panel As Panel In _panelSelectionCollection
                ' A panel whose Tag is Nothing throws here. The catch then ends the loop, so later
                ' panels keep their current state.
                If _panel.Tag.ToString().ToLower() = selection_tag_name.ToLower() Then
                    _panel.Enabled = True
                    _panel.Visible = True
                    _panel.BringToFront()
                Else
                    _panel.Enabled = False
                    _panel.Visible = False
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

#Region "Button Methods"

    ''' <summary>
    ''' _action is set before the call because the Report calls in LoadDefaultReports read the
    ''' field, not the parameter.
    ''' </summary>
    Protected Sub ButtonPreview_Click(sender As Object, e As EventArgs)
        _action = actionToTake.ShowPreview
        LoadDefaultReports(actionToTake.ShowPreview)
    End Sub

    Protected Sub ButtonPrintOnly_Click(sender As Object, e As EventArgs)
        _action = actionToTake.SendToPrinter
        LoadDefaultReports(actionToTake.SendToPrinter)
    End Sub

    ''' <summary>
    ''' Does not set _action. The Report calls inside LoadDefaultReports use whatever value _action
    ''' already holds, while entry 6 gets SendToPrinter through the parameter.
    ''' </summary>
    Public Sub PrintThreadMethod()
        LoadDefaultReports(actionToTake.SendToPrinter)
    End Sub

    ''' <summary>
    ''' Only raises _printIsCancelled; the code that prints must check the flag to stop.
    ''' LoadDefaultReports clears it again when entry 6 starts printing.
    ''' </summary>
    Protected Sub ButtonCancel_Click(sender As Object, e As EventArgs)
        _printIsCancelled = True
    End Sub

    ''' <summary>
    ''' Ignored during a print run so the sheets being printed are not reloaded. _initialLoad is set
    ''' first, and the second sheet is reloaded before the first, in the same order OnFocusRefresh
    ''' uses.
    ''' </summary>
    Protected Sub ButtonRefresh_Click(sender As Object, e As EventArgs)
        If Not _printInProgress Then
            _initialLoad = True
            loadfps2TemplateSelection(Nothing)
            loadfpsTemplateSelection("", False)
        End If
    End Sub

    ''' <summary>
    ''' Returns early when there is no active selection, or in single-select mode when the asset
    ''' type is the one cached in _fps2SingleSelectAssetType. Multi-select mode and a changed asset
    ''' type fall through to a reload unless a print run is active.
    ''' </summary>
    Protected Overloads Sub OnFocusRefresh(sender As Object, e As EventArgs) Handles Me.Activated
        ' The check stops the reload when there is no selection. If _ui itself is Nothing, the
        ' late-bound access throws, and this handler has no catch.
        If _ui.activeselection Is Nothing Then Return
        If _ui.activeselection.isSingleSelectMode Then
            ' For example, with asset type code 5 cached and the user activating the form with
            ' another asset of type 5, nothing is reloaded.
            If _fps2SingleSelectAssetType = _ui.activeselection.asset.as_type_code Then
                Return
            Else
            End If
        ElseIf _ui.activeselection.isMultiSelectMode Then
        End If
        ' Only the Detailed list entry tries to keep the user's template row across the reload.
        ' Every other path, except during a print run, just resets to Single and reloads both sheets.
        If Not _printInProgress And reportLB.Text.ToString().ToLower = MultiLang.Translate("detailed").ToLower Then
            If Not (_ssTemplateSelection.ActiveRow Is Nothing) Then
                If Not (_ssTemplateSelection.ActiveRow.Tag Is Nothing) Then
                    ' The active row's DataRow is captured before the reload, because the reload
                    ' rebuilds the rows and this saved value is needed afterwards to find the same
                    ' template.
                    Dim _rowDataRow As DataRow = CType(_ssTemplateSelection.ActiveRow.Tag, DataRow)
                    RadioButtonTypeBatch.Checked = False
                    RadioButtonTypeSingle.Checked = True
                    _initialLoad = True
                    loadfps2TemplateSelection(Nothing)
                    loadfpsTemplateSelection("", False)
                    Dim _row As Row
                    ' _index counts only rows that carry a Tag. It therefore matches the sheet row
                    ' index only while every earlier row has a Tag. As an Int16 it cannot go past
                    ' 32767.
                    Dim _index As Int16 = 0
                    For Each _row In _ssTemplateSelection.Rows
                        If Not (_row.Tag Is Nothing) Then
                            _row.BackColor = Color.White
                            ' Rows are matched on column 3 of their DataRow. Tag is an Object, so
                            ' itemarray is resolved late-bound at run time. When several rows
                            ' match, the last one becomes active. Every tagged row is first reset
                            ' to white.
                            If _row.Tag.itemarray(3) = _rowDataRow.ItemArray(3) Then
                                _ssTemplateSelection.ActiveRowIndex = _index
                            End If
                            _index = _index + 1
                        End If
                    Next
                    ' Highlights whichever row is active after the loop. If no row matched, that
                    ' is the row the reload left active.
                    _ssTemplateSelection.ActiveRow.BackColor = Color.LightSteelBlue
                Else
                    RadioButtonTypeBatch.Checked = False
                    RadioButtonTypeSingle.Checked = True
                    _initialLoad = True
                    loadfps2TemplateSelection(Nothing)
                    loadfpsTemplateSelection("", False)
                End If
            Else
                RadioButtonTypeBatch.Checked = False
                RadioButtonTypeSingle.Checked = True
                _initialLoad = True
                loadfps2TemplateSelection(Nothing)
                loadfpsTemplateSelection("", False)
            End If
        ElseIf Not _printInProgress Then
            ' Outside Detailed, every activation that passes the checks above and comes outside a
            ' print run resets the type to Single and reloads both sheets.
            RadioButtonTypeBatch.Checked = False
            RadioButtonTypeSingle.Checked = True
            _initialLoad = True
            loadfps2TemplateSelection(Nothing)
            loadfpsTemplateSelection("", False)
        End If
    End Sub

    ''' <summary>
    ''' Only multi-select rows still missing belmemex_health_name are fetched, with one asset query
    ''' per row. Rows already filled are reused on later runs without hitting the database.
    ''' </summary>
    Private Sub fillActiveSelection()
        Try
            ' Single-select mode is left untouched; only the rows of the multi-select "item" table
            ' are filled.
            If _ui.activeselection.isMultiSelectMode Then

                Dim t As DataSet = _ui.activeselection.uimultiselectiondataset
                Dim r As DataRow
                For Each r In t.Tables("item").Rows
                    If r("belmemex_health_name") Is DBNull.Value Then
                        ' The first argument is passed as an empty string, and the asset is looked
                        ' up by the row's asset_UUID alone.
                        Dim ds As DataSet = _pdo.getAssetsList("", r("asset_UUID").ToString)
                        ' Takes the first returned asset row. An empty result leaves this row
                        ' unfilled and the remaining rows are still filled.
                        If ds.Tables("asset").Rows.Count > 0 Then
                            r("belmemex_health_name") = ds.Tables("asset").Rows(0)("belmemex_health_name")
                            r("lc_color_code") = ds.Tables("asset").Rows(0)("lc_color_code")
                            r("lc_aa_local_as") = ds.Tables("asset").Rows(0)("lc_aa_local_as")
                            r("lc_aa_tmp_id") = ds.Tables("asset").Rows(0)("lc_aa_tmp_id")
                            r("belmemex_as_type_id") = ds.Tables("asset").Rows(0)("belmemex_as_type_id")
                        End If
                    End If
                Next
                ' Accepting changes marks the filled rows as unchanged in the shared dataset, so
                ' the new values do not show up as pending edits.
                _ui.activeselection.uimultiselectiondataset.acceptchanges()
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Undoes the button swap that LoadDefaultReports makes when entry 6 prints, and clears
    ''' _printInProgress so Refresh and OnFocusRefresh can reload again. _printIsCancelled is left
    ''' as it is.
    ''' </summary>
    Public Sub resetButtons()
        ButtonCancel.Visible = False
        ButtonClose.Visible = True
        ButtonPrintOnly.Visible = True
        ButtonPreview.Visible = True
        ButtonRefresh.Visible = True
        _printInProgress = False
    End Sub

    ''' <summary>
    ''' increment_val selects the mode. 0 sets the maximum to max_count, a negative value hides the
    ''' status, and a positive value is stored as the bar's current value, not added to it. For
    ''' example, (t, 0, 40) then (t, 12, 0) shows 12 of 40, and (t, -1, 0) hides the status.
    ''' </summary>
    Public Sub updateUIProgressBar(text_val As String, increment_val As Integer, max_count As Integer)
        Try
            SetStatusText = text_val
            ShowStatus = True
            ' ShowStatus is set True above in every case, so a negative increment briefly shows
            ' the status before hiding it.
            If increment_val = 0 Then
                SetProgressBarMaxValue = max_count
            ElseIf increment_val < 0 Then
                ShowStatus = False
            Else
                SetProgressBarValue = increment_val
            End If
        Catch exc As Exception

        End Try

        ' Runs even when the setters above throw. It lets the form repaint and handle queued
        ' input, such as a Cancel click, while the work continues.
        Windows.Forms.Application.DoEvents()

    End Sub

#End Region

    ''' <summary>
    ''' Generates the report for the selected list entry. Entries 0 to 5 and 8 each build a Report,
    ''' wire in _pdo, _ui, the assembly location and this form, and pass the form's submitter,
    ''' description, colour, date and range values with the _action field. A False result shows an
    ''' error to the user. Entry 6 is the only one that uses action_to_take.
    ''' </summary>
    Public Sub LoadDefaultReports(action_to_take As actionToTake)
        Dim _value_to_return As Boolean
        Try
            ' The wait cursor is set back to the default only at the end of the Try block, so an
            ' exception skips that reset.
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

            'Go thru active selection (single or multi) the first time when generating or previewing a report.
            'This will update the active selection with the most recent info and can be used for without having to hit the database unless the 
            'user makes a new selection
            fillActiveSelection()
            ' Dispatch is by position, so the order of the entries in reportLB must match these
            ' case numbers.
            Select Case reportLB.SelectedIndex
                Case 0  'EMAX Summary
                    ' Set before the Select so each report generated here works from the filled
                    ' multi-select rows.
                    Dim _emax_summary_reporting = New Report
                    _emax_summary_reporting.setpdoRef(_pdo)
                    _emax_summary_reporting.setUiRef(_ui)
                    _emax_summary_reporting.setLocation = assemblyLocation
                    _emax_summary_reporting.setReportSelectionRef = Me
                    '                                               (submitter, description, color/codes, alldates, selectdates, action)
                    _value_to_return = _emax_summary_reporting.showACEMAXSummaryReport(_submitBox.Text, descBox.Text, cbShowColor.Checked, _alldatesRB.Checked, seldatesRB.Checked, fromDTP.Value, toDTP.Value, _action)
                    If _value_to_return = False Then InformUser.Info(MultiLang.Translate("Error creating EMAX Summary Report"), "")
                    ' The optional notes report reuses asset_list from the report just built, so
                    ' it covers the same assets. Its last argument is True here, and False in
                    ' entry 4, where notes history is the main report.
                    If _noteCB.Checked = True Then
                        Dim _no_his_reporting As Report = New Report
                        _no_his_reporting.setpdoRef(_pdo)
                        _no_his_reporting.setUiRef(_ui)
                        _no_his_reporting.setLocation = assemblyLocation
                        _no_his_reporting.setReportSelectionRef = Me
                        _no_his_reporting.asset_list = _emax_summary_reporting.asset_list
                        '                       (submitter, description, color/codes, alldates, action, show_all_messages_or_latest)
                        _value_to_return = _no_his_reporting.showNotesHistoryReport(_submitBox.Text, descBox.Text, cbShowColor.Checked, _alldatesRB.Checked, seldatesRB.Checked, fromDTP.Value, toDTP.Value, _action, True)
                        If _value_to_return = False Then InformUser.Info(MultiLang.Translate("Error creating Last Message Report"), "")
                    End If
                Case 1  'Motor Condition Code Summary
                    Dim _mcc_reporting As Report = New Report
                    _mcc_reporting.setpdoRef(_pdo)
                    _mcc_reporting.setUiRef(_ui)
                    _mcc_reporting.setLocation = assemblyLocation
                    _mcc_reporting.setReportSelectionRef = Me
                    '                                                          (submitter, description, color/codes, alldates, selectdates, action)
                    _value_to_return = _mcc_reporting.showMotorHealthLevelReport(_submitBox.Text, descBox.Text, cbShowColor.Checked, _alldatesRB.Checked, seldatesRB.Checked, fromDTP.Value, toDTP.Value, _action)
                    If _value_to_return = False Then InformUser.Info(MultiLang.Translate("Error creating Motor Condition Code Report"), "")
                    If _noteCB.Checked = True Then
                        Dim _no_his_reporting As Report = New Report
                        _no_his_reporting.setpdoRef(_pdo)
                        _no_his_reporting.setUiRef(_ui)
                        _no_his_reporting.setLocation = assemblyLocation
                        _no_his_reporting.setReportSelectionRef = Me
                        _no_his_reporting.asset_list = _mcc_reporting.asset_list
                        '                       (submitter, description, color/codes, alldates, action, show_all_messages_or_latest)
                        _value_to_return = _no_his_reporting.showNotesHistoryReport(_submitBox.Text, descBox.Text, cbShowColor.Checked, _alldatesRB.Checked, seldatesRB.Checked, fromDTP.Value, toDTP.Value, _action, True)
                        If _value_to_return = False Then InformUser.Info(MultiLang.Translate("Error creating Last Message Report"), "")
                    End If
                Case 2  'Motor Inventory Report
                    Dim _motor_inventory As Report = New Report
                    _motor_inventory.setpdoRef(_pdo)
                    _motor_inventory.setUiRef(_ui)
                    _motor_inventory.setLocation = assemblyLocation
                    _motor_inventory.setReportSelectionRef = Me
                    '                                                          (submitter, description, color/codes, alldates, selectdates, action)
                    _value_to_return = _motor_inventory.showMotorInventoryReport(_submitBox.Text, descBox.Text, cbShowColor.Checked, _alldatesRB.Checked, seldatesRB.Checked, fromDTP.Value, toDTP.Value, _action)
                    If _value_to_return = False Then InformUser.Info(MultiLang.Translate("Error creating Motor Inventory Report"), "")
                    If _noteCB.Checked = True Then
                        Dim _no_his_reporting As Report = New Report
                        _no_his_reporting.setpdoRef(_pdo)
                        _no_his_reporting.setUiRef(_ui)
                        _no_his_reporting.setLocation = assemblyLocation
                        _no_his_reporting.setReportSelectionRef = Me
                        _no_his_reporting.asset_list = _motor_inventory.asset_list
                        '                       (submitter, description, color/codes, alldates, action, show_all_messages_or_latest)
                        _value_to_return = _no_his_reporting.showNotesHistoryReport(_submitBox.Text, descBox.Text, cbShowColor.Checked, _alldatesRB.Checked, seldatesRB.Checked, fromDTP.Value, toDTP.Value, _action, True)
                        If _value_to_return = False Then InformUser.Info(MultiLang.Translate("Error creating Last Message Report"), "")
                    End If

                Case 3  '  MCE and PI/DA Summary
                    Dim _mce_summary_reporting As Report = New Report
                    _mce_summary_reporting.setpdoRef(_pdo)
                    _mce_summary_reporting.setUiRef(_ui)
                    _mce_summary_reporting.setLocation = assemblyLocation
                    _mce_summary_reporting.setReportSelectionRef = Me
                    '                                                       (submitter, description, color/codes, alldates, selectdates, action)
                    _value_to_return = _mce_summary_reporting.showMCESummaryReport(_submitBox.Text, descBox.Text, cbShowColor.Checked, _alldatesRB.Checked, _selmotorsRB.Checked, seldatesRB.Checked, fromDTP.Value, toDTP.Value, _action)
                    If _value_to_return = False Then InformUser.Info(MultiLang.Translate("Error creating MCE Summary"), "")

                    If _noteCB.Checked = True Then
                        Dim _no_his_reporting As Report = New Report
                        _no_his_reporting.setpdoRef(_pdo)
                        _no_his_reporting.setUiRef(_ui)
                        _no_his_reporting.setLocation = assemblyLocation
                        _no_his_reporting.setReportSelectionRef = Me
                        _no_his_reporting.asset_list = _mce_summary_reporting.asset_list
                        '                       (submitter, description, color/codes, alldates, action, show_all_messages_or_latest)
                        _value_to_return = _no_his_reporting.showNotesHistoryReport(_submitBox.Text, descBox.Text, cbShowColor.Checked, _alldatesRB.Checked, seldatesRB.Checked, fromDTP.Value, toDTP.Value, _action, True)
                        If _value_to_return = False Then InformUser.Info(MultiLang.Translate("Error creating Last Message Report"), "")
                    End If
                Case 4  '  Notes History Summary
                    Dim _no_his_reporting As Report = New Report
                    _no_his_reporting.setpdoRef(_pdo)
                    _no_his_reporting.setUiRef(_ui)
                    _no_his_reporting.setLocation = assemblyLocation
                    _no_his_reporting.setReportSelectionRef = Me
                    '                           (submitter, description, color/codes, alldates, action, show_all_messages_or_latest)
                    _value_to_return = _no_his_reporting.showNotesHistoryReport(_submitBox.Text, descBox.Text, cbShowColor.Checked, _alldatesRB.Checked, seldatesRB.Checked, fromDTP.Value, toDTP.Value, _action, False)
                    If _value_to_return = False Then InformUser.Info(MultiLang.Translate("Error creating Notes History Report"), "")

                Case 5  'PI DA Report Summary 
                    Dim _pi_da_summary_reporting As Report = New Report
                    _pi_da_summary_reporting.setpdoRef(_pdo)
                    _pi_da_summary_reporting.setUiRef(_ui)
                    _pi_da_summary_reporting.setLocation = assemblyLocation
                    _pi_da_summary_reporting.setReportSelectionRef = Me
                    '                           (submitter, description, color/codes, alldates, selectdates, alldates, selectdates, action)
                    _value_to_return = _pi_da_summary_reporting.showPIDASummaryReport(_submitBox.Text, descBox.Text, cbShowColor.Checked, _alldatesRB.Checked, _selmotorsRB.Checked, seldatesRB.Checked, fromDTP.Value, toDTP.Value, _action)
                    If _value_to_return = False Then InformUser.Info(MultiLang.Translate("Error creating PI DA Report Summary"), "")
                    ' Inside Case 5 the index is always 5, so here the result depends only on
                    ' _noteCB.
                    If (_noteCB.Checked And (reportLB.SelectedIndex = 3 Or reportLB.SelectedIndex = 5)) Then
                        Dim _no_his_reporting As Report = New Report
                        _no_his_reporting.setpdoRef(_pdo)
                        _no_his_reporting.setUiRef(_ui)
                        _no_his_reporting.setLocation = assemblyLocation
                        _no_his_reporting.setReportSelectionRef = Me
                        _no_his_reporting.asset_list = _pi_da_summary_reporting.asset_list
                        '                       (submitter, description, color/codes, alldates, action, show_all_messages_or_latest)
                        _value_to_return = _no_his_reporting.showNotesHistoryReport(_submitBox.Text, descBox.Text, cbShowColor.Checked, _alldatesRB.Checked, seldatesRB.Checked, fromDTP.Value, toDTP.Value, _action, True)
                        If _value_to_return = False Then InformUser.Info(MultiLang.Translate("Error creating Last Message Report"), "")
                    End If

                Case 6  'show printer option, load selected reports and send directly to printer
                    ' Printing swaps Close, Print and Preview for Cancel and marks the run as in
                    ' progress. resetButtons restores the buttons and clears the flag. A preview
                    ' leaves the buttons as they are.
                    If action_to_take = actionToTake.SendToPrinter Then
                        _printInProgress = True
                        _printIsCancelled = False
                        ButtonCancel.Visible = True
                        ButtonClose.Visible = False
                        ButtonPrintOnly.Visible = False
                        ButtonPreview.Visible = False

                    End If
                    ' Here action_to_take is passed through unchanged, unlike the other entries,
                    ' which use the _action field.
                    LoadDesignerDetailReports(action_to_take)
                Case 7
                    ' Each call builds a new loader and shows it. This is separate from the
                    ' _wordOptionsLoader kept by loadPanelWordTemplateItems.
                    Dim _wordOptions As WordReportOptionsPanelLoader = New WordReportOptionsPanelLoader(_refObjects)
                    _wordOptions.LoadWordOptionsPanel()
                    _wordOptions.Show()
                Case 8  ' EMAX Report
                    Dim _emax_reporting As Report = New Report
                    _emax_reporting.setpdoRef(_pdo)
                    _emax_reporting.setUiRef(_ui)
                    _emax_reporting.setLocation = assemblyLocation
                    _emax_reporting.setReportSelectionRef = Me
                    '                       (submitter, description, color/codes, alldates, action)
                    _value_to_return = _emax_reporting.showEMAXDetailReport(_submitBox.Text, descBox.Text, cbShowColor.Checked, _alldatesRB.Checked, seldatesRB.Checked, fromDTP.Value, toDTP.Value, _action)
                    If _value_to_return = False Then InformUser.Info(MultiLang.Translate("Error creating EMAX Detail Report"), "")
                    If _noteCB.Checked = True Then
                        Dim _no_his_reporting As Report = New Report
                        _no_his_reporting.setpdoRef(_pdo)
                        _no_his_reporting.setUiRef(_ui)
                        _no_his_reporting.setLocation = assemblyLocation
                        _no_his_reporting.setReportSelectionRef = Me
                        _no_his_reporting.asset_list = _emax_reporting.asset_list
                        '                       (submitter, description, color/codes, alldates, action, show_all_messages_or_latest)
                        _value_to_return = _no_his_reporting.showNotesHistoryReport(_submitBox.Text, descBox.Text, cbShowColor.Checked, _alldatesRB.Checked, seldatesRB.Checked, fromDTP.Value, toDTP.Value, _action, True)
                        If _value_to_return = False Then InformUser.Info(MultiLang.Translate("Error creating Last Message Report"), "")
                    End If

                Case Else
                    InformUser.Info(MultiLang.Translate("This function not yet implemented"), "")

            End Select
            ' Also reached after entry 7 and after the "not yet implemented" message, so the
            ' cursor is reset whenever no exception occurred.
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

        Catch exc As Exception
            MessageBox.Show(exc.ToString())
        End Try
    End Sub
End Class
End Namespace
