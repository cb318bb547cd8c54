' Sets up the controller test history form and builds its menu bar. FormInitialize stores the
' shared references, copies several active-asset values, works out the user's rights, builds the
' menus, and loads the tech summary, the warning lists and the status list. initMenu reads the
' rights flags to decide whether the Test menu shows its baseline and delete items and whether an
' Options menu appears, so the rights check has to run first. Each time the user presses on
' Warning Settings, the server's warning assignment for the asset is fetched again and decides
' which "View ... Warnings" entries are visible.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.IO
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports Newtonsoft.Json
Imports belmemex.ZenroLin
Imports belmemex.util
Imports ScottPlot

Namespace belmemex.assetmanager
    Partial Public Class FormEACTestHistory
        Inherits BelmemexForm

#Region "fields"

        'After MLOC data gets refreshed these local cpy of these params have to be updated as well
#End Region

        ''' <summary>
        ''' Wraps the _assetUUIDVal field. FormInitialize uses it to fetch the tech summary, and
        ''' showRelevantViewWarningSettingsMenu uses it to build its query row, so it must be set
        ''' before FormInitialize runs.
        ''' </summary>
        Public Property asset_UUID As String
            Get
                Return _assetUUIDVal
            End Get
            Set(value As String)
                _assetUUIDVal = value
            End Set
        End Property

        ''' <summary>
        ''' Runs in this order: save references, copy asset values, check rights, build menus, then
        ''' load data. Rights come before initMenu because the menu reads _baselineRight and
        ''' _deleteTestRight. The work sits in two separate Try blocks, so loadStatusListView is
        ''' still attempted when the first block fails.
        ''' </summary>
        Public Sub FormInitialize(ByVal reference_objects As ReferenceObjects)
            Try
                References = reference_objects

                ' These are local copies of the active asset's values. updateAssetInfo later
                ' compares incoming data with _lcAATmpID, so a stale copy would hide a change.
                _lcAATmpID = References.ActiveAsset.lc_aa_tmp_id
                _belmemexASTypeID = References.ActiveAsset.belmemex_as_type_id
                _lcColorCodeLocalCopy = References.ActiveAsset.lc_color_code
                _belmemexHealthNameLocalCopy = References.ActiveAsset.belmemex_health_name
                _lcHealthLevelID = References.ActiveAsset.lc_health_level_id

                'check rights
                CheckRights()

                'Init menu bar
                initMenu()

                ' A Nothing result only shows an error box. Execution goes on, and
                ' loadTechTypeComboBox below still receives the same Nothing value.
                _belmemexTechSummaryListDS = _pdo.getBelmeMexTechSummaryByAssetList(_assetUUIDVal)
                If _belmemexTechSummaryListDS Is Nothing Then
                    MessageBox.Show(MultiLang.Translate("Unable to retrieve Asset Tech Summary"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

                ' ---------------- Load warning table data (ie. asset and global warnings)
                If _aa.mExceptionDataSet Is Nothing Then
                    ' Each warning list is fetched only while its dataset on _aa is still Nothing.
                    ' An already populated dataset is reused rather than fetched again.
                    _aa.setExceptionDataSet = _pdo.getMlocExceptionList
                End If

                If _aa.mOverRangeDataSet Is Nothing Then
                    _aa.setOverRangeDataSet = _pdo.getMlocOverRangeList
                End If

                If _aa.mTextDataSet Is Nothing Then
                    _aa.setTextDataSet = _pdo.getMlocTextList
                End If

                ' The left tab control is taken off the form before the tech type combo box is
                ' filled.
                Me.Controls.Remove(_leftTabControl)
                loadTechTypeComboBox(_belmemexTechSummaryListDS)

            Catch ex As Exception
                ' Any failure in the block above ends up here, including one partway through the
                ' warning loads. The steps after the failing one are then skipped.
                MessageBox.Show(MultiLang.Translate("There was an error in initalizing test history."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            Try
                ' This has its own Try, so a failed initialization above does not stop the status
                ' list from loading.
                loadStatusListView()
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("There was an error in loading nameplate."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Sets both rights flags. In LOAD app mode both are granted without asking agentrights. In
        ''' any other mode each flag comes from agentrights.checkRights with an empty second
        ''' argument. An exception is swallowed and leaves the flags as they were.
        ''' </summary>
        Private Sub checkRights()
            Try
                If References.ActiveSelection.appMode <> AppMode.LOAD Then
                    _baselineRight = References.ActiveSelection.agentrights.checkRights(agentRightsEnum.baseline, "")
                    _deleteTestRight = References.ActiveSelection.agentrights.checkRights(agentRightsEnum.delete, "")
                Else
                    _baselineRight = True
                    _deleteTestRight = True
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Does nothing unless all five identifiers match the ones this form already holds, so
        ''' calls meant for other assets are ignored. Because And is used, every comparison is
        ''' evaluated. When they match, the title is updated and warnings are refreshed if the local
        ''' id pair changed.
        ''' </summary>
        Public Overloads Sub updateAssetInfo(ByVal asset_UUID As String, ByVal asset_org_site As String, _
                                    ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal asset_dataset As DataSet)

            'Block to check if we're in the right place is optional. Make sure this FormController is not being used for other purposes, like "SearchResults." 
            If asset_UUID = _assetUUIDVal And asset_org_site = _assetOrgSiteVal And _
              as_db_id = _asDBID And as_db_site = _asDBSite And as_type_code = _asTypeCode Then

                ' This reads the first row of the "asset" table. If that table is empty, an
                ' exception is raised here.
                _assetName = asset_dataset.Tables("asset").Rows(0).Item("user_tag_ident")
                Me.Text = MultiLang.Translate("Controller Test History - ") + _assetName
                Dim lc_aa_local_as As String = asset_dataset.Tables("asset").Rows(0).Item("lc_aa_local_as")
                Dim lc_aa_tmp_id As String = asset_dataset.Tables("asset").Rows(0).Item("lc_aa_tmp_id")
                ' Either id differing from the local copies triggers a refresh. For example, the
                ' same asset arriving with a new lc_aa_tmp_id refreshes even when lc_aa_local_as
                ' is unchanged.
                If lc_aa_local_as <> _lcAALocalAs Or lc_aa_tmp_id <> _lcAATmpID Then
                    'load new warnings if the asset id changes.
                    'Load new values
                    refreshAssetAndGlobalCheckMenu()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Adds the menus to _menuBar in this order: File, Edit, View, Test, Warning Settings,
        ''' Show/Hide, and Options when it has items. The strip is then added to the form and set as
        ''' MainMenuStrip.
        ''' </summary>
        Private Sub initMenu()

            Dim _mainFileMenu As New ToolStripMenuItem("&" + MultiLang.Translate("File"))
            _menuBar.Items.Add(_mainFileMenu)

            Dim _mainMenuItem As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Show in Clipboard"), Nothing, New EventHandler(AddressOf MenuItem1_Click), Keys.Control Or Keys.S)
            Dim _saveExcelMenuItem As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Save as Excel"), Nothing, New EventHandler(AddressOf saveExcel_Click), Keys.Control Or Keys.E)
            Dim _mainMenuItem3 As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Print"), Nothing, New EventHandler(AddressOf printMenu_Click), Keys.Control Or Keys.P)
            Dim _mainMenuItemPrintPreview As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New EventHandler(AddressOf printPreviewMenu_Click), Keys.Control Or Keys.Shift Or Keys.P)
            Dim _mainExitMenuItem As New ToolStripMenuItem(MultiLang.Translate("Exit"), Nothing, New EventHandler(AddressOf Exit_Click), Keys.Control Or Keys.X)

            _mainFileMenu.DropDownItems.Add(_saveExcelMenuItem)
            _mainFileMenu.DropDownItems.Add(New ToolStripSeparator())
            _mainFileMenu.DropDownItems.Add(_mainMenuItemPrintPreview)
            _mainFileMenu.DropDownItems.Add(_mainMenuItem3)
            _mainFileMenu.DropDownItems.Add(New ToolStripSeparator())
            _mainFileMenu.DropDownItems.Add(_mainExitMenuItem)

            Dim _editMenu As New ToolStripMenuItem(MultiLang.Translate("Edit"))

            Dim _mainMenuItem4 As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Copy"), Nothing, New EventHandler(AddressOf CopyEventForReports))
            ' Compose Message uses the same handler as the Show in Clipboard item created above.
            Dim _mainMenuItem7 As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, New EventHandler(AddressOf MenuItem1_Click), Keys.Control Or Keys.M)

            _editMenu.DropDownItems.Add(_mainMenuItem4)
            _editMenu.DropDownItems.Add(New ToolStripSeparator())
            _editMenu.DropDownItems.Add(_mainMenuItem7)
            _menuBar.Items.Add(_editMenu)

            Dim _viewMenu As New ToolStripMenuItem(MultiLang.Translate("View"))
            Dim _graphMenuItem As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Graph"), Nothing, New EventHandler(AddressOf MenuItemGraph_Click))
            ' These two items are stored in form fields rather than locals, so other members can
            ' reach them after the menu is built.
            dataGraphMenuItem = New ToolStripMenuItem(MultiLang.Translate("3D Data Graph"), Nothing, New EventHandler(AddressOf DataGraphMenuItem_Click))
            _rawDataButton = New ToolStripMenuItem(MultiLang.Translate("Raw Data"), Nothing, New EventHandler(AddressOf MenuItemRawData_Click))

            Dim _mainMenuItem6 As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Refresh"), Nothing, New EventHandler(AddressOf Refresh_Click), Keys.Control Or Keys.R)

            _viewMenu.DropDownItems.Add(_graphMenuItem)
            _viewMenu.DropDownItems.Add(dataGraphMenuItem)
            _viewMenu.DropDownItems.Add(_rawDataButton)
            _viewMenu.DropDownItems.Add(New ToolStripSeparator())
            _viewMenu.DropDownItems.Add(_mainMenuItem6)

            _menuBar.Items.Add(_viewMenu)

            Dim _testMenu As New ToolStripMenuItem(MultiLang.Translate("Test"))
            _menuBar.Items.Add(_testMenu)
            Dim _setAsBaselineMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Set as Baseline"), Nothing, New EventHandler(AddressOf SetAsBaseLine_Click))
            Dim _undoAsBaselineMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Undo as Baseline"), Nothing, New EventHandler(AddressOf SetAsBaseLineOff_Click))
            Dim _deleteMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Delete"), Nothing, New EventHandler(AddressOf Delete_Click))
            ' DropDownItems.Add(text) creates a menu item from the text. The result is held as a
            ' ToolStripMenuItem so it can take the two "Show Tests" sub-items.
            Dim _showTestsMainMenuItem As ToolStripMenuItem = _testMenu.DropDownItems.Add(MultiLang.Translate("Show Tests"))

            Dim _allToolStripMenuItem As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("All Tests"), Nothing, New EventHandler(AddressOf MenuItemAllTests_Click))
            _allToolStripMenuItem.Checked = False


            ' "From Last Baseline" starts checked and "All Tests" unchecked. The checked item's
            ' reference is kept in _showAllTestsLastToggleButtonRef.
            Dim _fromToolStripMenuItem As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("From Last Baseline"), Nothing, New EventHandler(AddressOf MenuItemFromLastBaseline_Click))
            _fromToolStripMenuItem.Checked = True
            _showAllTestsLastToggleButtonRef = _fromToolStripMenuItem

            _showTestsMainMenuItem.DropDownItems.Add(_allToolStripMenuItem)
            _showTestsMainMenuItem.DropDownItems.Add(_fromToolStripMenuItem)

            ' The baseline items are added only with the baseline right, and Delete only with the
            ' delete right. Without a right, the item is never created in the menu rather than
            ' being disabled.
            If _baselineRight Then
                _testMenu.DropDownItems.Add(_setAsBaselineMenu)
                _testMenu.DropDownItems.Add(_undoAsBaselineMenu)
            End If

            If _deleteTestRight Then
                _testMenu.DropDownItems.Add(_deleteMenu)
            End If

            ' Items.Add(text) returns the new top-level item. Its MouseDown handler recalculates
            ' which view entries are visible each time the user presses on the menu.
            Dim warningsMenu As ToolStripMenuItem = _menuBar.Items.Add("&" + MultiLang.Translate("Warning Settings"))
            AddHandler warningsMenu.MouseDown, AddressOf warningSettingsMenuHandler
            Dim assignToWarningsMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Assign To"), Nothing)
            ' The visibility of the Assign To sub-items is decided each time this submenu opens,
            ' not when the menu is built.
            AddHandler assignToWarningsMenu.DropDownOpened, AddressOf assignToMenuHandler
            warningsMenu.DropDownItems.Add(assignToWarningsMenu)

            ' The names given here let these items be found by Name. The view entries below rely
            ' on their names in the same way in showRelevantViewWarningSettingsMenu.
            _checkedPlainButtonAsset = New ToolStripMenuItem(MultiLang.Translate("Asset"), Nothing, New EventHandler(AddressOf AssetTemplateWarningSettings_Click), "assignToAsset")
            _checkedPlainButtonGlobal = New ToolStripMenuItem(MultiLang.Translate("Global"), Nothing, New EventHandler(AddressOf GlobalTemplateWarningSettings_Click), "assignToGlobal")
            _checkedPlainButtonModel = New ToolStripMenuItem(MultiLang.Translate("Model"), Nothing, New EventHandler(AddressOf modelTemplateWarningSettings_Click), "assignToModel")

            assignToWarningsMenu.DropDownItems.Add(_checkedPlainButtonAsset)
            assignToWarningsMenu.DropDownItems.Add(_checkedPlainButtonGlobal)
            assignToWarningsMenu.DropDownItems.Add(_checkedPlainButtonModel)
            Dim viewAssetWarn As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("View Asset Warnings"), Nothing, New EventHandler(AddressOf Asset_Click), "viewAssetWarnings")
            Dim viewGlobalWarn As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("View Global Warnings"), Nothing, New EventHandler(AddressOf Global_Click), "viewGlobalWarnings")
            Dim viewModelWarn As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("View Model Warnings"), Nothing, New EventHandler(AddressOf Model_Click), "viewModelWarnings")
            ' Until the first MouseDown on Warning Settings, only the asset view entry is visible.
            viewAssetWarn.Visible = True
            viewGlobalWarn.Visible = False
            viewModelWarn.Visible = False
            warningsMenu.DropDownItems.Add(viewAssetWarn)
            warningsMenu.DropDownItems.Add(viewGlobalWarn)
            warningsMenu.DropDownItems.Add(viewModelWarn)

            Dim showHideMenu As ToolStripMenuItem = _menuBar.Items.Add(MultiLang.Translate("Show/Hide"))
            Dim hideRowsMenuItem As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Hide Rows"), Nothing, New EventHandler(AddressOf HideRows_Click))
            Dim hidColumnsMenuItem As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Hide Columns"), Nothing, New EventHandler(AddressOf HideColumns_Click))
            Dim showAllRowsMenuItem As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Show All Rows"), Nothing, New EventHandler(AddressOf ShowAllRows_Click))
            Dim showAllColumnMenuItem As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Show All Columns"), Nothing, New EventHandler(AddressOf ShowAllColumns_Click))

            showHideMenu.DropDownItems.Add(hideRowsMenuItem)
            showHideMenu.DropDownItems.Add(hidColumnsMenuItem)
            showHideMenu.DropDownItems.Add(New ToolStripSeparator())
            showHideMenu.DropDownItems.Add(showAllRowsMenuItem)
            showHideMenu.DropDownItems.Add(showAllColumnMenuItem)

            ' Rights are checked again here, so the Options menu uses freshly computed flags.
            CheckRights()

            Dim _optionsTestHistory As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Options"))
            If _deleteTestRight Then
                ' Change Test Location depends on the delete right, not on a right of its own.
                _optionsTestHistory.DropDownItems.Add(MultiLang.Translate("Change Test Location"), Nothing, New EventHandler(AddressOf TestLocationMenuItem_Click))
            End If
            ' Options is added only if it holds at least one item. Without the delete right, no
            ' Options menu appears at all.
            If _optionsTestHistory.DropDownItems.Count > 0 Then
                _menuBar.Items.Add(_optionsTestHistory)
            End If

            Me.Controls.Add(_menuBar)
            MainMenuStrip = _menuBar
        End Sub

        ' Tells the viewing tool strip to enable the right and disable the wrong tool strips.
        ' Moved here because the warning tabs are closing because the visible properties aren't being set the first time.
        Private Sub warningSettingsMenuHandler(sender As Object, e As MouseEventArgs)
            ' The sender is the Warning Settings menu item itself. It is passed on so its
            ' drop-down entries can be searched.
            showRelevantViewWarningSettingsMenu(sender)
        End Sub

        Private Sub assignToMenuHandler(sender As Object, e As EventArgs)
            showRelevantAssignToMenu(sender)
        End Sub

        ''' <summary>
        ''' Finds the global and model view entries by Name and builds a one-row MultiAssetDataset
        ''' for this asset's site and UUID. It then sets visibility from the server's assignment
        ''' summary. The asset view entry is never changed here.
        ''' </summary>
        Private Sub showRelevantViewWarningSettingsMenu(ByRef warnings_menu As ToolStripMenuItem)
            Dim global_toolstrip As Object = Nothing
            Dim model_toolstrip As Object = Nothing
            Dim index As Integer
            Dim result_ds As DataSet

            Dim action_ds As DataSet = BelmemexDataset.GetMultiAssetDataset()

            Try
                With warnings_menu
                    ' Walks the drop-down items, skipping any null items or names. If an entry is
                    ' not found, its variable stays Nothing, and the later visibility assignment
                    ' throws into the Catch below.
                    For index = 0 To .DropDownItems.Count - 1
                        If Not .DropDownItems(index) Is Nothing Then
                            If Not .DropDownItems(index).Name Is Nothing Then
                                If .DropDownItems(index).Name = "viewGlobalWarnings" Then
                                    global_toolstrip = .DropDownItems(index)
                                End If
                                If .DropDownItems(index).Name = "viewModelWarnings" Then
                                    model_toolstrip = .DropDownItems(index)
                                End If
                            End If
                        End If
                    Next index
                End With

                ' The assignment query takes a dataset of assets, so this builds one holding only
                ' this form's asset.
                Dim datarow As DataRow = action_ds.Tables("MultiAssetDataset").NewRow
                datarow("asset_org_site") = _assetOrgSiteVal
                datarow("asset_UUID") = _assetUUIDVal
                action_ds.Tables("MultiAssetDataset").Rows.Add(datarow)

                result_ds = _pdo.GetAssetAssignmentSummaryList(action_ds)
                ' Only the first row of the first table is read. A "1" in local_aa hides both the
                ' global and model entries, whatever the assignment index says.
                If result_ds.Tables(0).Rows(0)("local_aa").ToString = "1" Then
                    ' The entries are held as Object, so Visible is set through late binding.
                    global_toolstrip.visible = False
                    model_toolstrip.visible = False
                Else
                    ' Index "1" shows only the global entry. "2" or "3" shows only the model
                    ' entry. Any other value, including an empty one, hides both.
                    Select Case result_ds.Tables(0).Rows(0)("warning_assignment_index").ToString
                        Case "1"
                            global_toolstrip.visible = True
                            model_toolstrip.visible = False
                        Case "2", "3"
                            model_toolstrip.visible = True
                            global_toolstrip.visible = False
                        Case Else
                            global_toolstrip.visible = False
                            model_toolstrip.visible = False
                    End Select
                End If
                Exit Sub
            Catch ex As Exception
                ' Any failure, such as an empty result table or a missing entry, is logged and
                ' then reported in a message box.
                Debug.DisplayError(ex, "setting warning settings")
                MessageBox.Show(MultiLang.Translate("Error in checking default alarm setting"), MultiLang.Translate("Alarm Template"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Sub


    End Class

End Namespace
