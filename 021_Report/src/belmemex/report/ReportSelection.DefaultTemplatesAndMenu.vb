' Chooses a default report template for the selected asset type, lets the user mark a saved
' template as default or delete it, and handles clicks on the two template grids and on the
' Template menu. Template definitions live in TemplateDef.xml under the Templates folder beside
' the assembly. Each edit reads that file into a fresh DataSet, changes rows, calls AcceptChanges
' and writes it back with its schema. In both grids a row's Tag holds the DataRow it shows, and
' the handlers read it from ActiveRow. Choosing an asset type in _ssTemplateSelection2 reloads
' _ssTemplateSelection through loadfpsTemplateSelection with that row's asset_type.
#Region "Imports"

Imports belmemex.util
Imports belmemex.common
Imports System.IO
Imports belmemex.reportDataServiceReference
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document.Section

#End Region ' Imports

Namespace belmemex.report
Partial Public Class ReportSelection
    Inherits Form

#Region "Public Filed Seems Leftover"

#End Region

#Region "Protected Declaration"

#End Region ' Protected Declaration

#Region "Private Declaration"


#End Region ' Private Declaration

#Region "Enum"

    ''' <summary>
    ''' Action passed to LoadDefaultReports; the handlers in this file only ever pass OpenDesigner.
    ''' </summary>
    Public Enum actionToTake
        OpenDesigner
        ShowPreview
        SendToPrinter
    End Enum

#End Region ' Enum

#Region "Public Function"

    ''' <summary>
    ''' When a user attempts to open the designer the default report should be updated 
    ''' if asset is not the default asset information.  This function checks that column.
    ''' </summary>
    Public Function setRadioButtomDefault() As Boolean
        ' Searches three tables in a fixed order and stops at the first hit: UserDefinedTemplates,
        ' then SystemDefaultTemplates, then SystemTemplates. Each later block runs only while
        ' foundDefault is still False. The winning table, row, label and template type are stored
        ' in RadioButtonDefault.Tag. Any exception falls into the empty Catch, and the function
        ' then returns the Boolean default, False.
        Try
            Dim foundDefaultRows() As DataRow = Nothing
            Dim templateTypeLoaded As clsReportDetails.TemplateTypes = clsReportDetails.TemplateTypes.none
            Dim reportName As String = ""
            Dim defaultText As String = ""
            Dim foundDefault As Boolean = False

            If Not foundDefault Then ''user defined templates (batch)
                ' The string starts with " AND " because it is appended after an asset_type
                ' clause; for asset type 5 the full filter is "asset_type = '5' AND isBatch='1'
                ' and default = '1'", so only batch templates already flagged as default qualify.
                Dim filterStr As String = " AND " & "isBatch='1'" & " and " & "default = '" & "1" & "'"
                templateTypeLoaded = clsReportDetails.TemplateTypes.UserDefinedTemplates
                reportName = "UserDefinedTemplates"
                defaultText = "User Defined Templates"

                If General.isValidDatatable(_dsTemplateDef, reportName) Then
                    ' A code of -1 or below skips the asset-specific lookup and goes straight to
                    ' the generic rows; a non-numeric or empty code makes CDbl throw, so the
                    ' function returns False.
                    If CDbl(_selectedAssetTypeCode) > -1 Then
                        foundDefaultRows = _dsTemplateDef.Tables(reportName).Select("asset_type = '" & _selectedAssetTypeCode & "'" & filterStr, "default ASC")
                        If foundDefaultRows.Length > 0 Then
                            foundDefault = True
                        End If
                    End If

                    If Not foundDefault Then 'means let's assume there's no default available in user defined templates, let's check system default
                        ' Falls back to rows stored under asset_type -1, the templates not bound
                        ' to any one asset type, with the same batch and default filter.
                        foundDefaultRows = _dsTemplateDef.Tables(reportName).Select("asset_type = '" & "-1" & "'" & filterStr, "default ASC")
                        If foundDefaultRows.Length > 0 Then
                            foundDefault = True
                        End If
                    End If
                End If
            End If

            If Not foundDefault Then
                templateTypeLoaded = clsReportDetails.TemplateTypes.SystemDefaultTemplates
                reportName = "SystemDefaultTemplates"
                defaultText = "System Default Templates"

                If General.isValidDatatable(_dsTemplateDef, reportName) Then
                    If CDbl(_selectedAssetTypeCode) > -1 Then
                        ' Unlike the user-defined search, any row of this asset type counts here;
                        ' rows are sorted by the default column ascending, and the first one is
                        ' what ends up in the Tag.
                        foundDefaultRows = _dsTemplateDef.Tables(reportName).Select("asset_type = '" & _selectedAssetTypeCode & "'", "default ASC")
                        If foundDefaultRows.Length > 0 Then
                            foundDefault = True
                        End If
                    End If
                    If Not foundDefault Then
                        foundDefaultRows = _dsTemplateDef.Tables(reportName).Select("asset_type = '" & "-1" & "'", "default ASC")
                        If foundDefaultRows.Length > 0 Then
                            foundDefault = True
                        End If
                    End If
                End If
            End If

            If Not foundDefault Then
                templateTypeLoaded = clsReportDetails.TemplateTypes.SystemTemplates
                reportName = "SystemTemplates"
                defaultText = "System Templates"
                If General.isValidDatatable(_dsTemplateDef, reportName) Then
                    ' The last resort ignores the asset type and looks up one row by fixed ID.
                    foundDefaultRows = _dsTemplateDef.Tables(reportName).Select("ID='T12'")
                    If foundDefaultRows.Length > 0 Then
                        foundDefault = True
                    End If
                End If
            End If

            If foundDefault = False Then
                ' With no template found, the radio button is disabled and its Tag cleared, so
                ' nothing stale from an earlier asset type stays attached.
                RadioButtonDefault.Enabled = False
                RadioButtonDefault.Tag = Nothing
                RadioButtonDefault.Text = "Default - Not Found"
            Else
                RadioButtonDefault.Enabled = True
                ' Index order matters to whoever reads the Tag: 0 is the table name, 1 the chosen
                ' DataRow, 2 the display text and 3 the TemplateTypes value.
                Dim CurrentSettingsParameters() As Object = {reportName, foundDefaultRows(0), defaultText, templateTypeLoaded}
                RadioButtonDefault.Tag = CurrentSettingsParameters
                'Default is a two part question. 1. Where do you look for a default? 2. In the list of reports, which is declared as default for the selected asset.
                RadioButtonDefault.Text = "Default - " & defaultText
            End If

            Return True
        Catch ex As Exception

        End Try
    End Function

#End Region ' Public Function

#Region "Protected Sub"

    ''' <summary>
    ''' Reloads the template grid for the asset type of the active row in _ssTemplateSelection2; the
    ''' row and message are read before the Try, so only the reload itself is guarded.
    ''' </summary>
    Protected Sub ButtonUpDateTemplateSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim ssTemplateSelectionAssetTypes As FarPoint.Win.Spread.SheetView = _ssTemplateSelection2
        Dim selectedAssetRow As DataRow = ssTemplateSelectionAssetTypes.ActiveRow.Tag
        Dim errorMsg As String = MultiLang.Translate("Please select an asset type from the spread sheet.")
        Try
            If Not selectedAssetRow Is Nothing Then
                ' Passes False as the second argument, whereas UpdateDefaultAssetFromXML passes
                ' True after it has rewritten the file.
                loadfpsTemplateSelection(CStr(selectedAssetRow("asset_type")), False)
            Else
                InformUser.Exception(errorMsg, Nothing, "Error")
            End If
        Catch ex As Exception
            InformUser.Exception(errorMsg, Nothing, "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Reloads the asset-type grid from the active row of _ssTemplateSelection2 and shows the
    ''' template grid on success; a missing row or a failed reload gives the same error message.
    ''' </summary>
    Protected Sub ButtonSelectAssetType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim ssTemplateSelectionAssetTypes As FarPoint.Win.Spread.SheetView = _ssTemplateSelection2
        Dim selectedAssetRow As DataRow = ssTemplateSelectionAssetTypes.ActiveRow.Tag
        Try
            If Not selectedAssetRow Is Nothing Then
                If UpdateSelectedAssetFromXML(selectedAssetRow) Then
                    fpsTemplateSelection.Visible = True
                Else
                    InformUser.Exception(_selectAssetFromBottomErrorMessage, Nothing, "Error")
                End If
            Else
                InformUser.Exception(_selectAssetFromBottomErrorMessage, Nothing, "Error")
            End If
        Catch exError As Exception
            InformUser.Exception(MultiLang.Translate("Please select an asset type from the spread sheet."), Nothing, "Error")
        End Try

    End Sub


#End Region ' Protected sub

#Region "Public Function"

    Public Function UpdateSelectedAssetFromXML(ByVal sneaky_row As DataRow) As Boolean
        Try
            ' _initialLoad is set before the reload so the grid load runs in its initial-load
            ' state; fps2TemplateSelectionSelectionChange sets it back to False when the user
            ' picks a row.
            _initialLoad = True
            loadfps2TemplateSelection(sneaky_row)

            Return True
        Catch ex As Exception
            ' Any exception from the reload becomes False, and every caller answers False with an
            ' error message.
            Return False
        End Try
    End Function

#End Region ' Public Functions

#Region "Private Function"

    ''' <summary>
    ''' Both paths end in a directory separator, so later code can append a file name by plain
    ''' concatenation; for a base folder D, TemplateDefPath becomes D\Templates\ and
    ''' TemplateSavePath D\Templates\UserDefinedTemplates\Batch\.
    ''' </summary>
    Private Sub InitPathStrings()
        Try
            assemblyLoc = assemblyLocation
            TemplateSavePath = Path.Combine(assemblyLoc, "Templates\UserDefinedTemplates\Batch" & Path.DirectorySeparatorChar)
            TemplateDefPath = Path.Combine(assemblyLoc, "Templates" & Path.DirectorySeparatorChar)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Replaces _dsTemplateDefSelect with a fresh DataSet read from disk, so edits start from the
    ''' saved file rather than from what the grids show. InitPathStrings must run first, and read
    ''' errors propagate to the caller.
    ''' </summary>
    Public Function dsTemplateDef_ReadFrom() As Boolean
        Try
            _dsTemplateDefSelect = New DataSet()
            _dsTemplateDefSelect.ReadXml(TemplateDefPath & "TemplateDef.xml")
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region ' Private Functions

#Region "Public function"

    Public Function dsTemplateDefSelect_WriteTo() As Boolean
        Try
            ' Writing the schema keeps column types when the file is read back. The path is built
            ' by concatenation, so it matches the one read in dsTemplateDef_ReadFrom only when
            ' assemblyLoc ends with a separator; any write error returns False.
            _dsTemplateDefSelect.WriteXml(assemblyLoc & "Templates" & Path.DirectorySeparatorChar & "TemplateDef.xml", XmlWriteMode.WriteSchema)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region ' Public Function

#Region "Protected sub"

    ''' <summary>
    ''' Same flow as ButtonSelectAssetType_Click, but it takes the active template row from
    ''' _ssTemplateSelection and makes it the default for its asset type.
    ''' </summary>
    Protected Sub ButtonSetAsDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim ssTemplateSelection As FarPoint.Win.Spread.SheetView = _ssTemplateSelection
        Dim selectedAssetRowDataRow As DataRow = ssTemplateSelection.ActiveRow.Tag
        Try
            If Not selectedAssetRowDataRow Is Nothing Then
                If UpdateDefaultAssetFromXML(selectedAssetRowDataRow) Then
                    fpsTemplateSelection.Visible = True
                Else
                    InformUser.Exception(_selectAssetFromBottomErrorMessage, Nothing, "Error")
                End If
            Else
                InformUser.Exception(_selectAssetFromBottomErrorMessage, Nothing, "Error")
            End If
        Catch exError As Exception
            InformUser.Exception(_selectAssetFromBottomErrorMessage, Nothing, "Error")
        End Try

    End Sub

    ''' <summary>
    ''' The asset type comes from the sneakyrow argument, while the template name comes from the
    ''' active row of _ssTemplateSelection; every caller in this file passes that same active row,
    ''' so both values describe one template.
    ''' </summary>
    Public Function UpdateDefaultAssetFromXML(ByVal sneakyrow As DataRow) As Boolean
        Try
            Dim fpsRow As DataRow() = Nothing
            Dim fpsRowSNEAKER As DataRow = _ssTemplateSelection.ActiveRow.Tag

            ' Paths must be set before the read, and the write below relies on the assemblyLoc set
            ' here.
            InitPathStrings()
            dsTemplateDef_ReadFrom()

            'find the old default and reset it
            fpsRow = _dsTemplateDefSelect.Tables("UserDefinedTemplates").Select("asset_type = '" & sneakyrow("asset_type") & "' and default = '" & "1" & "'")
            If fpsRow.Length > 0 Then
                ' Only the first row already flagged as default for this asset type is reset, so
                ' at most one previous default is cleared per call.
                fpsRow(0).Item("default") = 0
            End If

            'set the new default
            Dim newDefault As DataRow() = Nothing
            newDefault = _dsTemplateDefSelect.Tables("UserDefinedTemplates").Select("asset_type='" & sneakyrow("asset_type") & "' AND name='" & fpsRowSNEAKER("name") & "' AND default='0'")
            ' If no row matches the asset type, name and default '0', indexing an empty array
            ' throws and the function returns False before anything is written, leaving the file
            ' unchanged.
            newDefault(0).Item("default") = "1"

            _dsTemplateDefSelect.AcceptChanges()
            If Not dsTemplateDefSelect_WriteTo() Then
                Return False
            End If
            ' The grid is reloaded only after a successful write, so it reflects what is on disk.
            loadfpsTemplateSelection(CStr(sneakyrow("asset_type")), True)

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Enforces a minimum width only once a drag ends: a form resized to 800 pixels snaps back to
    ''' 948. Height is not limited.
    ''' </summary>
    Private Sub ReportSelection_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        Try
            Dim minwidth As Integer = 948
            If Me.Size.Width < minwidth Then
                Me.ResizeRedraw = False
                Me.Width = minwidth
            End If
        Catch exError As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Thin event wrapper that swallows any exception so a failed refresh cannot break grid
    ''' selection.
    ''' </summary>
    Private Sub fps2TemplateSelection_SelectionChange(sender As Object, e As FarPoint.Win.Spread.SelectionChangedEventArgs)
        Try
            fps2TemplateSelectionSelectionChange()
        Catch exError As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Highlights the active asset-type row and rebuilds the template grid for it. Several ranges,
    ''' or one range spanning several rows, only clear the template grid. Example: one row selected
    ''' gives one range with RowCount 1, so the clear is skipped and the grid is loaded for that
    ''' row's asset_type.
    ''' </summary>
    Private Sub fps2TemplateSelectionSelectionChange()
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim selRange As FarPoint.Win.Spread.Model.CellRange() = _ssTemplateSelection2.GetSelections()
            ''default all to white
            For Each row As FarPoint.Win.Spread.Row In _ssTemplateSelection2.Rows
                row.BackColor = Color.White
            Next
            ''highlight selected
            _ssTemplateSelection2.ActiveRow.BackColor = Color.LightSteelBlue

            ' Marks this load as user-driven, as opposed to the programmatic loads that set
            ' _initialLoad to True.
            _initialLoad = False

            If Not (selRange.Length = 1) OrElse Not (selRange(0).RowCount = 1) Then
                loadfpsTemplateSelection("", False) 'since you are clicking on different rows of fpsTemplateSelection2,firstly, hide all entries of the top
            End If

            If selRange.Length = 1 Then
                Select Case selRange(0).RowCount
                    Case 1
                        Dim selectedRow As DataRow = _ssTemplateSelection2.ActiveRow.Tag
                        If Not selectedRow Is Nothing Then
                            loadfpsTemplateSelection(CStr(selectedRow("asset_type")), False) 'now repopulate with relevant user defined reports
                        Else
                            loadfpsTemplateSelection("", False) 'clear the top grid when both ids are unknown
                        End If
                    Case Else
                        'Multiple rows from bottom grid selected
                End Select
            Else
                'Multiple rows from bottom grid selected
            End If
        Catch exError As Exception
        End Try
        ' Outside the Try, so the wait cursor is reset even after a swallowed exception.
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds a Template menu holding Set As Default, Edit and Delete, wired to the handlers below.
    ''' </summary>
    Private Sub initMenu()

        Dim t As ToolStripMenuItem = _menuBar.Items.Add(MultiLang.Translate("Template"))

        ' Add Submenus
        Dim setAsSelected As New ToolStripMenuItem(MultiLang.Translate("Set As Selected"), Nothing, New EventHandler(AddressOf SetAsSelected_Click))
        Dim setAsDefault As New ToolStripMenuItem(MultiLang.Translate("Set As Default"), Nothing, New EventHandler(AddressOf SetAsDefault_Click))
        Dim openEdit As New ToolStripMenuItem(MultiLang.Translate("Edit"), Nothing, New EventHandler(AddressOf Design_Click))
        Dim delete As New ToolStripMenuItem(MultiLang.Translate("Delete"), Nothing, New EventHandler(AddressOf Delete_Click))

        ' Add Toplevel Menu Items of Report Menu to form
        t.DropDownItems.Add(setAsDefault)
        t.DropDownItems.Add(openEdit)
        t.DropDownItems.Add(delete)

        ' Add Sub menus to Toplevel Menu and window
        Me.Controls.Add(_menuBar)
        ' After these lines _menuBar is on the form but disabled and hidden, and MainMenuStrip
        ' refers to a new MenuStrip rather than _menuBar.
        MainMenuStrip = _menuBar
        MainMenuStrip = New MenuStrip
        _menuBar.Enabled = False
        _menuBar.Visible = False
    End Sub

#End Region ' Protected Sub

#Region "Protected Function"

    ''' <summary>
    ''' Acts only in Saved Reports List mode; Create New mode shows a hint, and with neither option
    ''' checked nothing happens.
    ''' </summary>
    Protected Sub SetAsSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            If RadioButtonReportsList.Checked Then
                Dim ssTemplateSelectionAssetTypes As FarPoint.Win.Spread.SheetView = _ssTemplateSelection 'left grid
                Dim selectedAssetRow As DataRow = ssTemplateSelectionAssetTypes.ActiveRow.Tag 'left grid values
                If Not selectedAssetRow Is Nothing Then
                    If UpdateSelectedAssetFromXML(selectedAssetRow) Then
                        fpsTemplateSelection.Visible = True
                    Else
                        InformUser.Exception(_selectAssetFromBottomErrorMessage, Nothing, "Error")
                    End If
                Else
                    InformUser.Exception(_selectAssetFromBottomErrorMessage, Nothing, "Error")
                End If
            ElseIf RadioButtonCreateNew.Checked Then
                InformUser.Info(MultiLang.Translate("Must have ""Saved Reports List"" checked to use this button."), "")
            End If
            Exit Sub
        Catch exError As Exception
            InformUser.Exception(MultiLang.Translate("Please select an asset type from the top spread sheet."), Nothing, "Error")
        End Try

    End Sub

    Protected Sub SetAsDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            ' Checked before the mode, so an empty template row gets the same message in either
            ' mode.
            If _ssTemplateSelection.ActiveRow.Tag Is Nothing Then
                InformUser.Info(MultiLang.Translate("No template to set as default."), "")
                Exit Sub
            End If

            If RadioButtonReportsList.Checked Then
                Dim selectedAssetRow As DataRow = _ssTemplateSelection.ActiveRow.Tag
                ' A template that is already the default exits at once, so the definition file is
                ' not rewritten for nothing.
                If selectedAssetRow("default") = "1" Then
                    Exit Sub
                End If
                If Not selectedAssetRow Is Nothing Then
                    If UpdateDefaultAssetFromXML(selectedAssetRow) Then
                        fpsTemplateSelection.Visible = True
                    Else
                        InformUser.Exception(_selectAssetFromBottomErrorMessage, Nothing, "Error")
                    End If
                Else
                    InformUser.Exception(_selectAssetFromBottomErrorMessage, Nothing, "Error")
                End If
            ElseIf RadioButtonCreateNew.Checked Then
                InformUser.Info(MultiLang.Translate("Must have ""Saved Reports List"" checked to use this button."), "")
            End If
            Exit Sub
        Catch exError As Exception

            InformUser.Exception(_selectAssetFromBottomErrorMessage, Nothing, "Error")
        End Try

    End Sub

    ''' <summary>
    ''' And does not short-circuit, so both conditions are always evaluated. _editExistingTemplate
    ''' must be set before LoadDefaultReports: False starts a new template and True edits the saved
    ''' one. The message branches are tried in order: multi-select first, then a missing template
    ''' row.
    ''' </summary>
    Protected Sub Design_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If (Not _ssTemplateSelection.ActiveRow.Tag Is Nothing) And (_ui.activeselection.isSingleSelectMode) Then
            If RadioButtonCreateNew.Checked Then
                _editExistingTemplate = False
                LoadDefaultReports(actionToTake.OpenDesigner)
            ElseIf RadioButtonReportsList.Checked Then
                _editExistingTemplate = True
                LoadDefaultReports(actionToTake.OpenDesigner)
            Else
                InformUser.Info(MultiLang.Translate("Please select ""Create New"" Or ""Saved Report List""."), "")
            End If
        ElseIf _ui.activeselection.isMultiSelectMode Then
            InformUser.Info(MultiLang.Translate("Please select only one asset."), "")
        ElseIf (_ssTemplateSelection.ActiveRow.Tag Is Nothing) Then
            InformUser.Info(MultiLang.Translate("Please create a new template or select a different asset type."), "")
        End If
    End Sub

    Protected Sub Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If _ssTemplateSelection.ActiveRow.Tag Is Nothing Then
                InformUser.Info(MultiLang.Translate("No template to delete."), "")
                Exit Sub
            End If

            ' Nothing is read or deleted unless the user confirms with OK.
            Dim result As DialogResult = MessageBox.Show(MultiLang.Translate("Are you sure you wish to delete this report?"), MultiLang.Translate("Confirm Delete"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If result = DialogResult.OK Then
                ' Replaces _dsTemplateDef with the on-disk definitions, so later calls to
                ' setRadioButtomDefault see the list without the deleted entry.
                _dsTemplateDef = New DataSet
                _dsTemplateDef.ReadXml(Path.Combine(Path.Combine(assemblyLocation, "Templates"), "TemplateDef.xml"))

                Dim selectedReportDataRow As DataRow = _ssTemplateSelection.ActiveRow.Tag
                Dim selectedReportDataRowToDelete As DataRow()
                ' The row is matched by the value in the first column of the active grid row, and
                ' the template file name is read from its fourth column.
                selectedReportDataRowToDelete = _dsTemplateDef.Tables("UserDefinedTemplates").Select("ID='" & selectedReportDataRow.ItemArray(0) & "'")

                If Not selectedReportDataRow Is Nothing Then
                    If Not selectedReportDataRowToDelete Is Nothing AndAlso selectedReportDataRowToDelete.Length > 0 Then
                        ' The file is deleted before its entry; if Kill throws, for example
                        ' because the file is missing, the entry stays in TemplateDef.xml and the
                        ' Catch shows the error message.
                        Kill(Path.Combine(Path.Combine(assemblyLocation, "Templates\UserDefinedTemplates\Batch"), CStr(selectedReportDataRowToDelete(0).ItemArray(3)))) 'delete report file
                        selectedReportDataRowToDelete(0).Delete() 'delete entry from definition list

                        _dsTemplateDef.AcceptChanges()
                        _dsTemplateDef.WriteXml(Path.Combine(Path.Combine(assemblyLocation, "Templates"), "TemplateDef.xml"), XmlWriteMode.WriteSchema) 'write back updated dataset

                        ' The grids are reloaded only after the file has been written, so they
                        ' show the list without the deleted template.
                        _initialLoad = True
                        loadfpsTemplateSelection("", False) 'this clears the top
                        loadfps2TemplateSelection(Nothing) 'this clears the bottom
                        loadfpsTemplateSelection("", False) 'closing and renaming of template requires a reload
                    Else
                        InformUser.Info(MultiLang.Translate("Could not find report to delete."), "")
                    End If
                Else
                    InformUser.Exception(_selectAssetFromBottomErrorMessage, Nothing, "Error")
                End If
            End If
        Catch exError As Exception
            InformUser.Exception(_selectAssetFromBottomErrorMessage, Nothing, "Error")
        End Try
    End Sub

#End Region

#Region "Protected Sub"

    Protected Sub Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles both the passive button on the item selection pane and the action button within the saved reports data.
    ''' In both cases this just opens the designer as if you were going to select one of the selected assets in multi or single mode and then click design
    ''' </summary>
    Protected Sub ButtonDesign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDesign.Click

        ' Both modes open the designer the same way. Unlike Design_Click, this neither checks the
        ' active template row nor sets _editExistingTemplate, so whatever value an earlier action
        ' left is used.
        If RadioButtonCreateNew.Checked Then
            LoadDefaultReports(actionToTake.OpenDesigner)
        ElseIf RadioButtonReportsList.Checked Then
            LoadDefaultReports(actionToTake.OpenDesigner)
        Else
            InformUser.Info(MultiLang.Translate("Please select ""Create New"" Or ""Saved Report List""."), "")
        End If
    End Sub

    Private Sub fpsTemplateSelection_CellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs)
        Try
            ' The clicked row is made active first, so the Tag read below belongs to the row under
            ' the mouse rather than the previously active one.
            _ssTemplateSelection.ActiveRowIndex = e.Row

            If Not _ssTemplateSelection.ActiveRow Is Nothing Then
                If Not _ssTemplateSelection.ActiveRow.Tag Is Nothing Then
                    Dim row As DataRow = _ssTemplateSelection.ActiveRow.Tag

                    'clear all BackColors, then setting the one selected
                    For Each rowTmp As FarPoint.Win.Spread.Row In _ssTemplateSelection.Rows
                        rowTmp.BackColor = Color.White
                    Next
                    _ssTemplateSelection.ActiveRow.BackColor = Color.LightSteelBlue
                    'end highlight

                    If Not UpdateSelectedAssetFromXML(row) Then
                        InformUser.Info(_selectAssetFromBottomErrorMessage, "")
                    Else
                        fpsTemplateSelection.Visible = True
                    End If

                    'clear all BackColors
                    For Each rowTmp As FarPoint.Win.Spread.Row In _ssTemplateSelection2.Rows
                        rowTmp.BackColor = Color.White
                    Next
                    _ssTemplateSelection2.ActiveRow.BackColor = Color.LightSteelBlue
                    'end highlight

                End If
            End If
        Catch exError As Exception
            InformUser.Exception(_selectAssetFromBottomErrorMessage, Nothing, "Error")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Refreshes the current asset selection from _ui and _pdo and returns its org site and UUID
    ''' through the ByRef parameters. valid becomes True only if no step throws, and the result is
    ''' assigned in Finally so the function returns False after a caught exception.
    ''' </summary>
    Private Function ValidateAndGetSingleAssetSelection(Optional show_message As Boolean = False, Optional ByRef asset_org_site As String = "", Optional ByRef asset_UUID As String = "") As Boolean
        Dim valid As Boolean
        Try
            'update the asset selection 
            Dim cs As New clsCurrentSelection
            cs.UpdateCurrentSelectionType(_ui, _pdo)
            asset_org_site = cs.s_assetOrgSite
            asset_UUID = cs.s_assetUUID
            valid = True
        Catch ex As Exception
            'only fails if we press cancel because of disconected diagrams
        Finally
            ValidateAndGetSingleAssetSelection = valid
            'if we were not succesful due to reaching an error condition or cancelling then show the message
            If Not valid And show_message Then MessageBox.Show("")
        End Try
    End Function

End Class
End Namespace
