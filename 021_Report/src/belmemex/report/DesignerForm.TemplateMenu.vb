' Drives the File menu of the report designer: loading, saving, "save as", deleting and making a
' layout template the default, plus wiring controls to their handlers. Each template is a row in
' the "UserDefinedTemplates" table of _templateDefDS, which dsTemplateDef_WriteTo persists, while
' the page layouts go into one XML file built from every designer in DesignerCollection.
' setSaveAsProperties registers the row and sets rptFileName, rptName and _templateLoadPath, and
' only then can saveCurrentReportObject write the file to the right path. SaveSystemTemplate does
' both steps itself for a fixed temporary name. initMenu and Setup_AddHandlers attach the menu
' items and form controls to these handlers.
Imports Crownwood.DotNetMagic.Controls
Imports belmemex.util
Imports System.Xml
Imports GrapeCity.ActiveReports.SectionReportModel

Namespace belmemex.report
Partial Public Class DesignerForm
    Inherits Form
    Private Sub IsCancelled()
    End Sub

    ''' <summary>
    ''' Shows the load dialog filtered by the report's asset type code and name. Only on OK does it
    ''' load the chosen file and record its template name and file name in _reportDetails, so a
    ''' later Save Layout writes back to that file; cancelling changes nothing.
    ''' </summary>
    Private Sub mnuLoadLayout_Click(ByVal sender As Object, ByVal e As EventArgs)
        'Prompt user for current layout and section combination
        'Load user selected layout
        Dim f As New FormLoadTemplate
        f.AssemblyLocation = _assemblyLocation

        f.forminitialize(_reportDetails.as_type_code, _reportDetails.belmemex_as_type_name)
        f.ShowDialog()

        If (f.DialogResult = DialogResult.OK) Then
            Cursor.Current = Cursors.AppStarting
            LoadTemplate(f.FileName, "", "", False, Nothing)
            ' Set after LoadTemplate returns, so these fields describe the layout that is now on
            ' screen.
            _reportDetails.rptName = f.TemplateName
            _reportDetails.rptFileName = f.FileName
            Cursor.Current = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' ReDim DesignerCollection(0) leaves a one-slot array holding Nothing, not an empty array, so
    ''' GetUpperBound(0) is 0 and the save loops below would run once. Any exception during the
    ''' reset is swallowed.
    ''' </summary>
    Private Sub ClearAndResetCollection()
        Try
            'Reset DesignerCollection
            ReDim DesignerCollection(0)
            CurrentDesigner = Nothing

            'Clear TabControlDesignerPages
            TabControlDesignerPages.TabPages.Clear()

            'Set _isFirstPageOfLoad to True
            _isFirstPageOfLoad = True

        Catch ex As Exception
            'ignore exception
        End Try
    End Sub

    ''' <summary>
    ''' A new belmemexDesigner is created only so the OpenReport action has a target; it is not
    ''' added to DesignerCollection or to a tab page here.
    ''' </summary>
    Private Sub mnuLoadFileLayout_Click(ByVal sender As Object, ByVal e As EventArgs)
        If CurrentDesigner Is Nothing Then
            CurrentDesigner = New belmemexDesigner
        End If
        CurrentDesigner.ExecuteAction(GrapeCity.ActiveReports.Design.DesignerAction.OpenReport)
    End Sub

    ''' <summary>
    ''' Needs CurrentDesigner to be set; if it is Nothing the call throws a NullReferenceException.
    ''' </summary>
    Private Sub mnuSaveFileLayout_Click(ByVal sender As Object, ByVal e As EventArgs)
        CurrentDesigner.ExecuteAction(GrapeCity.ActiveReports.Design.DesignerAction.SaveReport)
    End Sub

    ''' <summary>
    ''' The dialog result is not checked, and _templateDefDS in this form is not reloaded here after
    ''' a deletion.
    ''' </summary>
    Private Sub mnuDeleteTemplate_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim f As New FormDeleteTemplate
        f.AssemblyLocation = _assemblyLocation

        f.forminitialize(_reportDetails.as_type_code, _reportDetails.belmemex_as_type_name)

        f.ShowDialog()
    End Sub

    ''' <summary>
    ''' Finds the row whose name equals the current rptName and stops unless exactly one row
    ''' matches, so zero matches or duplicate names leave the table untouched. It then clears
    ''' "default" on every row of the same asset_type, sets it on the chosen row and writes the
    ''' file. Example: rows A (default 1) and B of type X with B current gives A = 0, B = 1.
    ''' </summary>
    Private Sub mnuMakeDefault_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim dataRow As DataRow
        Dim filteredDataRows As DataRow()
        If Not General.isValidDatatable(_templateDefDS, "UserDefinedTemplates") Then
            Exit Sub
        End If
        filteredDataRows = _templateDefDS.Tables("UserDefinedTemplates").Select("name = '" & _reportDetails.rptName & "'")
        If filteredDataRows.Length <> 1 Then
            Exit Sub
        End If
        dataRow = filteredDataRows(0)

        filteredDataRows = _templateDefDS.Tables("UserDefinedTemplates").Select("asset_type = '" & dataRow.Item("asset_type") & "' AND default = 1")
        For Each dr As DataRow In filteredDataRows
            dr.Item("default") = 0
        Next
        dataRow.Item("default") = 1
        dsTemplateDef_WriteTo()
    End Sub

    ''' <summary>
    ''' The first save of an unsaved report goes through the naming dialog. Throwing a bare
    ''' Exception when that returns False jumps to the empty Catch, so a cancelled dialog skips the
    ''' write without any message. Finally always restores the cursor.
    ''' </summary>
    Private Sub mnuSaveLayout_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Cursor.Current = Cursors.AppStarting
            If Not _reportDetails.rptSaved Then
                If Not setSaveAsProperties() Then
                    Throw New Exception
                End If
            End If
            Call saveCurrentReportObject()
        Catch
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Always prompts for a new name. After writing, it reloads the template selection list so the
    ''' new entry shows up; any error is shown in a message box.
    ''' </summary>
    Private Sub mnuSaveAsLayout_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If setSaveAsProperties() Then
                Call saveCurrentReportObject()
                _reportSelection.loadfpsTemplateSelection()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Registers and writes the current layout under the fixed name "temporarytemplate" without
    ''' prompting, replacing an earlier row with the same name and isBatch. The row is marked
    ''' selected = 1, but other selected rows are not cleared here. Returns True after the file is
    ''' closed; on any exception it tries to close the writer and returns False.
    ''' </summary>
    Public Function SaveSystemTemplate() As Boolean
        'Save the current as temporarytemplate.xml and save as a system template
        Dim xmlWriter As XmlTextWriter = Nothing
        Try
            _currentSelection.UpdateCurrentSelectionType(_uiRef, _pdo)
            Dim dtrNew As DataRow = _templateDefDS.Tables("UserDefinedTemplates").NewRow
            ' Randomize seeds Rnd from the timer. The ID is the converted UTC time, a ".", then
            ' Int(Rnd() * 1000), an integer from 0 to 999, because Rnd is in [0, 1).
            Randomize()
            Dim doNow As Date = DateAndTime.Now.ToUniversalTime
            Dim templateID As String
            templateID = General.convertTestDateTime(doNow).ToString & "." & Int(Rnd() * 1000)

            ' add the created template to UserDefinedTemplates table in BELMEMEXTemplateDef.xml
            With dtrNew
                .Item("asset_type") = _currentSelection.s_asTypeCode
                .Item("name") = "temporarytemplate"
                .Item("filename") = "temporarytemplate.xml"
                .Item("default") = "0"
                .Item("selected") = "1"
                .Item("isBatch") = "1"
                .Item("isSingleAsset") = IIf(_reportDetails.isSingleMotor, "1", "0")
                .Item("Description") = ""
                .Item("CreatedBy") = _uiRef.activeSelection.agent.agent_name
                .Item("CreatedDate") = DateAndTime.Now.ToUniversalTime
                .Item("ModifiedDate") = DateAndTime.Now.ToUniversalTime
                .Item("ID") = templateID
                ' Six selection values joined with "|" in a fixed order: asset name, UUID, org
                ' site, DB ID, DB site, type code.
                .Item("Tag") = _currentSelection.s_assetName & "|" & _currentSelection.s_assetUUID & "|" & _currentSelection.s_assetOrgSite & "|" & _currentSelection.s_asDBID & "|" & _currentSelection.s_asDBSite & "|" & _currentSelection.s_asTypeCode
            End With

            'If the name exists in UserDefinedTemplate, delete it
            Dim arr() As DataRow = _templateDefDS.Tables("UserDefinedTemplates").Select("name='" & dtrNew.Item("name") & "' AND isBatch='" & dtrNew.Item("isBatch") & "'")
            ' Only the first match is deleted. Delete marks it removed before the new row is
            ' added, so one row remains for this name; any further duplicates stay.
            If arr.Length > 0 Then arr(0).Delete()

            _templateDefDS.Tables("UserDefinedTemplates").Rows.Add(dtrNew)

            'Save the latest TemplateDef to file
            Cursor.Current = Cursors.AppStarting
            ' The definition file is written before the layout file, so the row exists even if
            ' writing the layout fails later.
            dsTemplateDef_WriteTo()

            ' Save the file
            _reportDetails.rptFileName = "temporarytemplate.xml"
            _reportDetails.rptName = "temporarytemplate"
            Dim report_index As Short
            Dim controlName As String
            ' Errors from creating the folder are ignored here.
            If Not IO.Directory.Exists(_templateLoadPath) Then
                Try
                    IO.Directory.CreateDirectory(_templateLoadPath)
                Catch ex As Exception
                End Try
            End If
            xmlWriter = Nothing
            ' Clear selected control before saving
            CurrentDesigner.ClearSelectedControl()
            CurrentDesigner.TemplateToFileInit(xmlWriter, _templateLoadPath & _reportDetails.rptFileName, False)
            controlName = ""
            ' Every page writes into the same writer with its own index, so pages appear in the
            ' file in DesignerCollection order.
            For report_index = 0 To DesignerCollection.GetUpperBound(0)
                Try
                    controlName = DesignerCollection(0).Report.Sections(2).Controls(4).Name.ToString
                Catch
                End Try
                DesignerCollection(report_index).TemplateToFile_SaveContent(xmlWriter, report_index, False)
            Next
            If Not xmlWriter Is Nothing Then CurrentDesigner.TemplateToFileClose(xmlWriter)

            Return True
        Catch ex As Exception
            ' Nested Try so a failure while closing cannot escape; the function still returns
            ' False.
            Try
                If xmlWriter IsNot Nothing Then CurrentDesigner.TemplateToFileClose(xmlWriter)
            Catch
            End Try
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Refreshes the current selection, shows the save dialog and, on OK, builds a new row. It
    ''' replaces any row with the same name and isBatch, clears the previous default for the asset
    ''' type when needed, adds the row and writes the definition file. It then points rptFileName,
    ''' rptName and _templateLoadPath at the saved template for saveCurrentReportObject. Returns
    ''' False on cancel or on any swallowed exception.
    ''' </summary>
    Public Function setSaveAsProperties() As Boolean
        Try

            _currentSelection.UpdateCurrentSelectionType(_uiRef, _pdo)

            Dim f As New FormSaveTemplate
            f.TemplateSavePath = _templateSavePath
            f.rptDetails = _reportDetails
            f.currentSelection = _currentSelection
            f.forminitialize(_templateSavePath)

            f.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen

            Dim dr As DialogResult = f.ShowDialog()

            If dr = DialogResult.OK Then
                'Create a row for the current template
                Dim dtrNew As DataRow = _templateDefDS.Tables("UserDefinedTemplates").NewRow

                Randomize()
                Dim doNow As Date = DateAndTime.Now.ToUniversalTime
                Dim templateID As String
                templateID = General.convertTestDateTime(doNow).ToString & "." & Int(Rnd() * 1000)

                ' add the created template to UserDefinedTemplates table in BELMEMEXTemplateDef.xml
                With dtrNew
                    .Item("asset_type") = _currentSelection.s_asTypeCode
                    .Item("name") = f.newFileName
                    .Item("filename") = f.newFileName & ".xml"
                    .Item("default") = IIf(f.IsDefaultTemplate, "1", "0")
                    .Item("selected") = 0
                    .Item("isBatch") = "1"
                    .Item("isSingleAsset") = IIf(_reportDetails.isSingleMotor, "1", "0")
                    ' The description is stored as "" when the dialog gives DBNull or Nothing.
                    If f.txtDescription Is DBNull.Value Or f.txtDescription Is Nothing Then
                        .Item("Description") = ""
                    Else
                        .Item("Description") = f.txtDescription
                    End If
                    .Item("CreatedBy") = _uiRef.activeSelection.agent.agent_name
                    .Item("CreatedDate") = DateAndTime.Now.ToUniversalTime
                    .Item("ModifiedDate") = DateAndTime.Now.ToUniversalTime
                    .Item("ID") = templateID
                    .Item("Tag") = _currentSelection.s_assetName & "|" & _currentSelection.s_assetUUID & "|" & _currentSelection.s_assetOrgSite & "|" & _currentSelection.s_asDBID & "|" & _currentSelection.s_asDBSite & "|" & _currentSelection.s_asTypeCode
                End With

                'If the name exists in UserDefinedTemplate, delete it
                Dim arr() As DataRow = _templateDefDS.Tables("UserDefinedTemplates").Select("name='" & f.newFileName.Replace("'", "''") & "' AND isBatch='" & dtrNew("isBatch") & "'")
                If arr.Length > 0 Then arr(0).Delete()

                'If it is a default template, unmark the other default template
                If dtrNew.Item("default") = "1" Then
                    arr = _templateDefDS.Tables("UserDefinedTemplates").Select("asset_type = '" & _currentSelection.s_asTypeCode & "' and default = '1'")
                    If arr.Length > 0 Then arr(0).Item("default") = 0
                End If

                'If it is a selected template, unmark the other selected template
                If dtrNew.Item("selected") = "1" Then
                    arr = _templateDefDS.Tables("UserDefinedTemplates").Select("asset_type = '" & _currentSelection.s_asTypeCode & "' and selected = '1'")
                    If arr.Length > 0 Then arr(0).Item("selected") = 0
                End If

                ' Added only after the unmarking steps so the filters above never see the new row.
                _templateDefDS.Tables("UserDefinedTemplates").Rows.Add(dtrNew)

                'Save the latest TemplateDef to file
                Cursor.Current = Cursors.AppStarting
                dsTemplateDef_WriteTo()

                'FileName
                _reportDetails.rptFileName = f.FileName

                'Name of rpt
                _reportDetails.rptName = f.FileName.Split("."c)(0)

                ' Later loads and saves now use the folder the template was saved to.
                _templateLoadPath = _templateSavePath

                Return True

            End If

        Catch ex As Exception
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Writes all designer pages into _templateLoadPath joined directly with rptFileName, so the
    ''' folder path must end in a separator. is_compressed is passed both to the writer setup and to
    ''' each page. On success it marks the report saved, turns off SaveOnClose and refreshes the
    ''' caption. On failure it shows the translated error with the file name and returns False.
    ''' </summary>
    Private Function saveCurrentReportObject(Optional ByVal is_compressed As Boolean = False) As Boolean
        Dim xmlWriter As XmlTextWriter = Nothing
        Try
            Dim report_index As Short
            Dim controlName As String = ""
            Dim errorNum As Integer = 0
            If Not IO.Directory.Exists(_templateLoadPath) Then
                Try
                    IO.Directory.CreateDirectory(_templateLoadPath)
                Catch ex As Exception
                End Try
            End If
            ' Clear selected control before saving
            CurrentDesigner.ClearSelectedControl()
            CurrentDesigner.TemplateToFileInit(xmlWriter, _templateLoadPath & _reportDetails.rptFileName, is_compressed)
            ' Pages are written in DesignerCollection order, each with its index.
            For report_index = 0 To DesignerCollection.GetUpperBound(0)
                Try
                    controlName = DesignerCollection(0).Report.Sections(2).Controls(4).Name.ToString
                Catch
                End Try
                DesignerCollection(report_index).TemplateToFile_SaveContent(xmlWriter, report_index, is_compressed)
            Next
            CurrentDesigner.TemplateToFileClose(xmlWriter)
            ' With rptSaved True, a later Save Layout skips the naming dialog and overwrites this
            ' file.
            _reportDetails.rptSaved = True
            CurrentDesigner.SaveOnClose = False
            SetDesignerFormCaption()
            Return True
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error saving report ") & _reportDetails.rptFileName & ": " & ex.Message)
            Return False
        Finally
            ' Runs on both paths so the writer is closed even when a page write throws.
            If xmlWriter IsNot Nothing Then CurrentDesigner.TemplateToFileClose(xmlWriter)
        End Try
    End Function

    Private Sub mnuPageSetup_Click(ByVal sender As Object, ByVal e As EventArgs)
        CurrentDesigner.ExecuteAction(GrapeCity.ActiveReports.Design.DesignerAction.PageSetup)
    End Sub

    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As EventArgs)
        Close()
    End Sub


    ''' <summary>
    ''' Refreshes the report toolbar, the layout toolbar and the property grid in that order
    ''' whenever the designer selection changes.
    ''' </summary>
    Private Sub CurrentDesigner_SelectionChanged()
        selChangeReportToolbar()
        selChangeLayoutToolbar()
        selChangePropGrid()
    End Sub

#Region "Design and Set Up - Setup_InitializeCashflowLayouts"

    ''' <summary>
    ''' Builds the File menu; only the items added to DropDownItems appear in it. File-based load
    ''' and save come first, and only in DesignerTime mode. Save and Save As are left out for
    ''' print-only reports.
    ''' </summary>
    Private Sub initMenu()

        Dim mnuFile, mnuLoadLayout, mnuSaveLayout, mnuSaveAsLayout, mnuClose, mnupdf, mnuhtml, mnuPrintPreview, mnuPrint As ToolStripMenuItem
        Dim mnuSaveFileLayout, mnuLoadFileLayout As ToolStripMenuItem
        Dim mnuPageSetupLayout As ToolStripMenuItem
        ' The leading "&" makes the first character of the translated text the Alt access key.
        mnuFile = CType(_menuBar.Items.Add("&" + MultiLang.Translate("File")), ToolStripMenuItem)

        mnuLoadLayout = New ToolStripMenuItem(MultiLang.Translate("Load Layout"), Nothing, New EventHandler(AddressOf mnuLoadLayout_Click))
        mnuSaveLayout = New ToolStripMenuItem(MultiLang.Translate("Save Layout"), Nothing, New EventHandler(AddressOf mnuSaveLayout_Click))
        mnuSaveAsLayout = New ToolStripMenuItem(MultiLang.Translate("Save Layout As"), Nothing, New EventHandler(AddressOf mnuSaveAsLayout_Click))
        mnupdf = New ToolStripMenuItem(MultiLang.Translate("Save As PDF"), Nothing, New EventHandler(AddressOf toPDF_Click))
        mnuhtml = New ToolStripMenuItem(MultiLang.Translate("Save As HTML"), Nothing, New EventHandler(AddressOf toHTML_Click))
        mnuPageSetupLayout = New ToolStripMenuItem(MultiLang.Translate("Page Setup"), Nothing, New EventHandler(AddressOf mnuPageSetup_Click))
        mnuPrintPreview = New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New EventHandler(AddressOf mnuPrintPreview_Click))
        mnuPrint = New ToolStripMenuItem(MultiLang.Translate("Print"), Nothing, New EventHandler(AddressOf mnuPrint_Click))
        mnuClose = New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, New EventHandler(AddressOf mnuClose_Click))

        If _currentMode = ToolbarMode.DesignerTime Then
            mnuLoadFileLayout = New ToolStripMenuItem(MultiLang.Translate("Load File Layout"), Nothing, New EventHandler(AddressOf mnuLoadFileLayout_Click))
            mnuSaveFileLayout = New ToolStripMenuItem(MultiLang.Translate("Save File Layout"), Nothing, New EventHandler(AddressOf mnuSaveFileLayout_Click))
            With mnuFile.DropDownItems
                .Add(mnuLoadFileLayout)
                .Add(mnuSaveFileLayout)
                .Add(New ToolStripSeparator)
            End With
        End If


        With mnuFile.DropDownItems

            If Not _reportDetails.isPrintOnly Then
                .Add(mnuSaveLayout)
                .Add(mnuSaveAsLayout)
                .Add(New ToolStripSeparator)
            End If

            .Add(mnuPageSetupLayout)
            .Add(mnuPrintPreview)
            ' For batch or already-saved reports the default checkbox shows isDefault and is
            ' disabled, so that flag cannot be changed here.
            If (_reportDetails.isBatch Or _reportDetails.rptSaved) Then
                If _reportDetails.isDefault Then
                    _isDefaultCB.Checked = True
                Else
                    _isDefaultCB.Checked = False
                End If
                _isDefaultCB.Enabled = False
            End If

            .Add(New ToolStripSeparator)
            .Add(mnuClose)

        End With
        ' Adding the strip to Controls and setting MainMenuStrip makes it the form's main menu.
        Controls.Add(_menuBar)
        MainMenuStrip = _menuBar

    End Sub
    ''' <summary>
    ''' Several controls share one handler, so each handler must tell its source apart by sender.
    ''' This must run only once, because each extra call adds the handlers again and the events
    ''' would fire twice. An exception partway is swallowed and leaves the remaining handlers
    ''' unattached.
    ''' </summary>
    Private Sub Setup_AddHandlers()
        Try
            'Designer Type
            AddHandler RadioButtonType2.CheckedChanged, AddressOf RadioButtonTypes_CheckedChanged
            AddHandler RadioButtonType3.CheckedChanged, AddressOf RadioButtonTypes_CheckedChanged
            AddHandler RadioButtonType4.CheckedChanged, AddressOf RadioButtonTypes_CheckedChanged
            AddHandler RadioButtonType5.CheckedChanged, AddressOf RadioButtonTypes_CheckedChanged

            AddHandler cmbFonts.SelectedIndexChanged, AddressOf cmbFonts_SelectedIndexChanged
            AddHandler cmbFontSize.SelectedIndexChanged, AddressOf cmbFontSize_SelectedIndexChanged
            AddHandler cmbClassName.SelectedIndexChanged, AddressOf cmbClassName_SelectedIndexChanged

            'ComboBoxFromFile
            AddHandler ComboBoxDate.SelectedIndexChanged, AddressOf comboBoxFromFile_SelectedIndexChanged
            AddHandler ComboBoxSection.SelectedIndexChanged, AddressOf comboBoxFromFile_SelectedIndexChanged
            AddHandler ComboBoxTest.SelectedIndexChanged, AddressOf comboBoxFromFile_SelectedIndexChanged
            AddHandler ComboBoxAvailable.SelectedIndexChanged, AddressOf comboBoxFromFile_SelectedIndexChanged
            AddHandler ComboBoxType.SelectedIndexChanged, AddressOf comboBoxFromFile_SelectedIndexChanged

            AddHandler ButtonRemovePage.Click, AddressOf ButtonRemovePage_Click
            AddHandler ButtonInsert12.Click, AddressOf ButtonInsertPage_Click
            AddHandler ButtonInsert10.Click, AddressOf ButtonInsertPage_Click
            AddHandler ButtonInsert11.Click, AddressOf ButtonInsertPage_Click
            AddHandler ButtonInsert22.Click, AddressOf ButtonInsertPage_Click
            AddHandler ButtonInsert21.Click, AddressOf ButtonInsertPage_Click

            AddHandler ButtonRemovePage.GotFocus, AddressOf Button_GotFocus
            AddHandler ButtonInsert12.GotFocus, AddressOf Button_GotFocus
            AddHandler ButtonInsert10.GotFocus, AddressOf Button_GotFocus
            AddHandler ButtonInsert11.GotFocus, AddressOf Button_GotFocus
            AddHandler ButtonInsert22.GotFocus, AddressOf Button_GotFocus
            AddHandler ButtonInsert21.GotFocus, AddressOf Button_GotFocus

            AddHandler ButtonRemovePage.MouseEnter, AddressOf Button_MouseEnter
            AddHandler ButtonInsert12.MouseEnter, AddressOf Button_MouseEnter
            AddHandler ButtonInsert10.MouseEnter, AddressOf Button_MouseEnter
            AddHandler ButtonInsert11.MouseEnter, AddressOf Button_MouseEnter
            AddHandler ButtonInsert22.MouseEnter, AddressOf Button_MouseEnter
            AddHandler ButtonInsert21.MouseEnter, AddressOf Button_MouseEnter

            AddHandler ButtonInsert12.MouseLeave, AddressOf Button_MouseLeave
            AddHandler ButtonInsert10.MouseLeave, AddressOf Button_MouseLeave
            AddHandler ButtonInsert11.MouseLeave, AddressOf Button_MouseLeave
            AddHandler ButtonInsert22.MouseLeave, AddressOf Button_MouseLeave
            AddHandler ButtonInsert21.MouseLeave, AddressOf Button_MouseLeave

            'Add Handlers
            AddHandler RadioButtonFromFile.CheckedChanged, AddressOf RadioButtonPictureType_CheckedChanged
            AddHandler RadioButtonFromData.CheckedChanged, AddressOf RadioButtonPictureType_CheckedChanged
            AddHandler RadioButtonFromNameplate.CheckedChanged, AddressOf RadioButtonPictureType_CheckedChanged

            'LinkLabelInsertObject
            AddHandler LinkLabelInsertObject.LinkClicked, AddressOf LinkLabelInsertObject_LinkClicked
            AddHandler LinkLabelResetObject.LinkClicked, AddressOf LinkLabelResetObject_LinkClicked
            AddHandler LinkLabelClearObject.LinkClicked, AddressOf LinkLabelClearObject_LinkClicked
            AddHandler LinkLabelOpenObject.LinkClicked, AddressOf LinkLabelOpenObject_LinkClicked
            AddHandler LinkLabelInsertLastMessage.LinkClicked, AddressOf LinkLabelInsertLastMessage_LinkClicked
            AddHandler LinkLabelInsertNameplate.LinkClicked, AddressOf LinkLabelInsertNameplate_LinkClicked

            'Handle Textarea height
            AddHandler NumericUpDownTextAreaHeight.ValueChanged, AddressOf NumericUpDownTextAreaHeight_ValueChanged

            'Toolbars
            AddHandler tlbARToolbox.ButtonClick, AddressOf tlbARToolbox_ButtonClick
            AddHandler tlbReport.ButtonClick, AddressOf tlbReport_ButtonClick
            AddHandler tlbLayout.ButtonClick, AddressOf tlbLayout_ButtonClick
            AddHandler ToolBarRichTextBox.ButtonClick, AddressOf ToolBarRichTextBox_ButtonClick

            'Tab Page Selection
            AddHandler TabControlDesignerPages.SelectionChanged, AddressOf TabControlDesignerPages_SelectionChanged

            'Form Actions
            AddHandler Load, AddressOf DesignerForm_Load

        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
End Namespace
