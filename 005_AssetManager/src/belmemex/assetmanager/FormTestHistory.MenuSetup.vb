' Builds the history form's menu bar and works out which warning-view items the Warning Settings
' menu shows. initMenu creates every menu, wires each item to a click handler, and then attaches
' _menuBar to the form as its main menu. Some items are kept in fields so other members of the
' partial class can check, enable or read them later. The rights flags _baselineRight and
' _deleteTestRight must be set before initMenu runs, because the Test and Options menus are filled
' from them. Each mouse-down on Warning Settings asks _pdo for the asset's assignment summary and
' shows the Global or Model view item to match.
#Region "Imports"

Imports belmemex.util

#End Region

Namespace belmemex.assetmanager
Partial Public Class FormTestHistory
    Inherits Form

#Region "Fields"
#End Region

    ''' <summary>
    ''' _menuBar must already exist when this runs. Menus appear left to right in the order of the
    ''' Items.Add calls: File, Edit, View, Test, Warning Settings, Show/Hide, then Options only when
    ''' it has items. Calling this a second time would add a second full set of menus.
    ''' </summary>
    Private Sub initMenu()
        'File menu 
        Dim fileMenu As New ToolStripMenuItem("&" & MultiLang.Translate("File"))
        _menuBar.Items.Add(fileMenu)
        Dim showInClipMenu As New ToolStripMenuItem(MultiLang.Translate("Show in Clipboard"),
                                                    Nothing,
                                                    AddressOf MenuItem1_Click,
                                                    Keys.Control Or Keys.S)
        ' The overload used is (text, image, onClick, shortcutKeys), with no image. The shortcut
        ' works once the item sits in the form's main menu strip, even while the menu is closed.
        Dim excelMenuButton As New ToolStripMenuItem(MultiLang.Translate("Save as Excel"),
                                                     Nothing,
                                                     AddressOf saveExcel_Click,
                                                     Keys.Control Or Keys.E)
        Dim printMenuButton As New ToolStripMenuItem(MultiLang.Translate("Print"),
                                                     Nothing,
                                                     AddressOf printMenu_Click,
                                                     Keys.Control Or Keys.P)
        Dim printPreviewMenuButton As New ToolStripMenuItem(MultiLang.Translate("Print Preview"),
                                                            Nothing,
                                                            AddressOf printPreviewMenu_Click,
                                                            Keys.Control Or Keys.Shift Or Keys.P)
        ' Menu shortcuts are handled before the focused control sees the key. Ctrl+X therefore
        ' runs Exit_Click while this form has focus.
        Dim exitButton As New ToolStripMenuItem(MultiLang.Translate("Exit"),
                                                Nothing,
                                                AddressOf Exit_Click,
                                                Keys.Control Or Keys.X)
        ' Drop-down order follows these Add calls, so Save as Excel comes first and Print Preview
        ' sits above Print.
        fileMenu.DropDownItems.Add(excelMenuButton)
        fileMenu.DropDownItems.Add(New ToolStripSeparator)
        fileMenu.DropDownItems.Add(printPreviewMenuButton)
        fileMenu.DropDownItems.Add(printMenuButton)
        fileMenu.DropDownItems.Add(New ToolStripSeparator)
        fileMenu.DropDownItems.Add(exitButton)

        'Edit Menu 
        Dim editMenu As New ToolStripMenuItem(MultiLang.Translate("Edit"))
        ' Copy has no shortcut key and is reachable only through the menu.
        Dim copyMenuButton As New ToolStripMenuItem(MultiLang.Translate("Copy"),
                                                    Nothing,
                                                    AddressOf CopyEventForReports)
        Dim composeMsgButton As New ToolStripMenuItem(MultiLang.Translate("Compose Message"),
                                                      Nothing,
                                                      AddressOf MenuItem1_Click,
                                                      Keys.Control Or Keys.M)
        editMenu.DropDownItems.Add(copyMenuButton)
        editMenu.DropDownItems.Add(New ToolStripSeparator)
        editMenu.DropDownItems.Add(composeMsgButton)
        _menuBar.Items.Add(editMenu)

        'View menu 
        Dim viewMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("View"))
        Dim graphMenuButton As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Graph"),
                                                                         Nothing,
                                                                         AddressOf MenuItemGraph_Click)
        ' These View items are stored in fields and not locals, so other members of the class can
        ' still reach them after initMenu returns.
        _dataGraphMenuItem = New ToolStripMenuItem(MultiLang.Translate("3D Data Graph"),
                                                   Nothing,
                                                   AddressOf DataGraphMenuItem_Click)
        _rawDataMenuItem = New ToolStripMenuItem(MultiLang.Translate("Raw Data"),
                                                 Nothing,
                                                 AddressOf MenuItemRawData_Click)
        _scmConfigmenuItem = New ToolStripMenuItem(MultiLang.Translate("SCM Config"),
                                                   Nothing,
                                                   AddressOf MenuItemSCMConfig_Click)
        _maxDateSelectionMenuItem = New ToolStripMenuItem(MultiLang.Translate("Set End Date"),
                                                          Nothing,
                                                          AddressOf MenuItemTestSelection_Click)
        ' SCM Config starts disabled. It becomes clickable only when other code sets
        ' _scmConfigmenuItem.Enabled.
        _scmConfigmenuItem.Enabled = False
        Dim testRefreshMenuButton As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Refresh"),
                                                                               Nothing,
                                                                               AddressOf Refresh_Click, Keys.Control Or Keys.R)
        viewMenu.DropDownItems.Add(graphMenuButton)
        viewMenu.DropDownItems.Add(_dataGraphMenuItem)
        viewMenu.DropDownItems.Add(_rawDataMenuItem)
        viewMenu.DropDownItems.Add(_scmConfigmenuItem)
        viewMenu.DropDownItems.Add(_maxDateSelectionMenuItem)
        viewMenu.DropDownItems.Add(New ToolStripSeparator)
        viewMenu.DropDownItems.Add(testRefreshMenuButton)
        _menuBar.Items.Add(viewMenu)

        'Test menu 
        Dim testMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Test"))
        _menuBar.Items.Add(testMenu)

        Dim setBaseLineMenuButton As New ToolStripMenuItem(MultiLang.Translate("Set as Baseline"),
                                                           Nothing,
                                                           AddressOf SetAsBaseLine_Click)
        Dim setBaseLineOffMenuButton As New ToolStripMenuItem(MultiLang.Translate("Undo as Baseline"),
                                                              Nothing,
                                                              AddressOf SetAsBaseLineOff_Click)
        Dim deleteMenuButton As New ToolStripMenuItem(MultiLang.Translate("Delete"),
                                                      Nothing,
                                                      AddressOf Delete_Click)
        ' DropDownItems.Add(String) returns a ToolStripItem, and for plain text it creates a
        ' ToolStripMenuItem, so the CType succeeds. Show Tests is always the first Test item,
        ' whatever the rights are.
        Dim showTestMenuItem = CType(testMenu.DropDownItems.Add(MultiLang.Translate("Show Tests")), ToolStripMenuItem)
        Dim showTestsMenuItemAllTests As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("All Tests"),
                                                                                   Nothing,
                                                                                   AddressOf MenuItemAllTests_Click)
        ' The initial state is From Last Baseline checked and All Tests unchecked. CheckOnClick is
        ' not set, so the click handlers must move the check mark themselves.
        showTestsMenuItemAllTests.Checked = False
        Dim showTestsMenuItemLastBaseline As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("From Last Baseline"),
                                                                                       Nothing,
                                                                                       AddressOf MenuItemFromLastBaseline_Click)
        showTestsMenuItemLastBaseline.Checked = True
        ' The From Last Baseline item is kept in a field so the show-tests handlers can read or
        ' flip its check state.
        _showAllTestsLastToggleButtonRef = showTestsMenuItemLastBaseline

        showTestMenuItem.DropDownItems.Add(showTestsMenuItemAllTests)
        showTestMenuItem.DropDownItems.Add(showTestsMenuItemLastBaseline)
        ' Without baseline rights and delete rights, the Test menu holds only Show Tests.
        If _baselineRight Then
            testMenu.DropDownItems.Add(setBaseLineMenuButton)
            testMenu.DropDownItems.Add(setBaseLineOffMenuButton)
        End If
        If _deleteTestRight Then testMenu.DropDownItems.Add(deleteMenuButton)

        'warnings menu
        Dim warningsMenu As ToolStripMenuItem = _menuBar.Items.Add("&" & MultiLang.Translate("Warning Settings"))
        ' Visibility is recomputed on MouseDown, before the drop-down opens. Opening the menu from
        ' the keyboard raises no MouseDown, so the items then keep whatever visibility they last
        ' had.
        AddHandler warningsMenu.MouseDown, AddressOf warningSettingsMenuHandler

        'assign to 
        Dim assignToMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Assign To"), Nothing)
        ' The Assign To submenu is refreshed through assignToMenuHandler each time it has opened.
        AddHandler assignToMenu.DropDownOpened, AddressOf assignToMenuHandler
        warningsMenu.DropDownItems.Add(assignToMenu)

        ' The fourth constructor argument sets the item's Name, giving each assign-to item a fixed
        ' key that code can search for in place of the translated text.
        _checkedPlainButtonAsset = New ToolStripMenuItem(MultiLang.Translate("Asset"),
                                                         Nothing,
                                                         AddressOf AssetTemplateWarningSettings_Click,
                                                         "assignToAsset")
        _checkedPlainButtonGlobal = New ToolStripMenuItem(MultiLang.Translate("Global"),
                                                          Nothing,
                                                          AddressOf GlobalTemplateWarningSettings_Click,
                                                          "assignToGlobal")
        _checkedPlainButtonModel = New ToolStripMenuItem(MultiLang.Translate("Model"),
                                                         Nothing,
                                                         AddressOf modelTemplateWarningSettings_Click,
                                                         "assignToModel")
        assignToMenu.DropDownItems.Add(_checkedPlainButtonAsset)
        assignToMenu.DropDownItems.Add(_checkedPlainButtonGlobal)
        assignToMenu.DropDownItems.Add(_checkedPlainButtonModel)

        '"view warning" buttons
        Dim warningButtonAsset As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("View Asset Warnings"),
                                                                            Nothing,
                                                                            AddressOf Asset_Click,
                                                                            "viewAssetWarnings")
        Dim warningButtonGlobal As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("View Global Warnings"),
                                                                             Nothing,
                                                                             AddressOf Global_Click,
                                                                             "viewGlobalWarnings")
        Dim warningButtonModel As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("View Model Warnings"),
                                                                            Nothing,
                                                                            AddressOf Model_Click,
                                                                            "viewModelWarnings")

        ' Until the first mouse-down on Warning Settings, only View Asset Warnings shows. The
        ' handler changes only the Global and Model items, so the Asset item stays visible.
        warningButtonAsset.Visible = True
        warningButtonGlobal.Visible = False
        warningButtonModel.Visible = False

        warningsMenu.DropDownItems.Add(warningButtonAsset)
        warningsMenu.DropDownItems.Add(warningButtonGlobal)
        warningsMenu.DropDownItems.Add(warningButtonModel)

        'show/hide menu
        Dim hideShowMenu As ToolStripMenuItem = _menuBar.Items.Add(MultiLang.Translate("Show/Hide"))

        Dim hideRowsMenuButton As New ToolStripMenuItem(MultiLang.Translate("Hide Rows"),
                                                        Nothing,
                                                        AddressOf HideRows_Click)
        Dim hideColumnsMenuButton As New ToolStripMenuItem(MultiLang.Translate("Hide Columns"),
                                                           Nothing,
                                                           AddressOf HideColumns_Click)
        Dim showAllRowsMenuButton As New ToolStripMenuItem(MultiLang.Translate("Show All Rows"),
                                                           Nothing,
                                                           AddressOf ShowAllRows_Click)

        Dim showAllColumnsMenuButton As New ToolStripMenuItem(MultiLang.Translate("Show All Columns"),
                                                              Nothing,
                                                              AddressOf ShowAllColumns_Click)

        hideShowMenu.DropDownItems.Add(hideRowsMenuButton)
        hideShowMenu.DropDownItems.Add(hideColumnsMenuButton)
        hideShowMenu.DropDownItems.Add(New ToolStripSeparator)
        hideShowMenu.DropDownItems.Add(showAllRowsMenuButton)
        hideShowMenu.DropDownItems.Add(showAllColumnsMenuButton)
        ' checkRights runs only after all menus above it exist, so it can act on any of their
        ' items.
        checkRights()

        Dim optionsMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Options"))
        ' If the user lacks the delete right, Options stays empty and is never added to the bar.
        If _deleteTestRight Then optionsMenu.DropDownItems.Add(MultiLang.Translate("Change Test Location"),
                                                               Nothing, AddressOf TestLocationMenuItem_Click)
        If optionsMenu.DropDownItems.Count > 0 Then
            _menuBar.Items.Add(optionsMenu)
        End If
        ' Adding the strip to Controls displays it. MainMenuStrip makes it the form's main menu
        ' for Alt-key activation.
        Me.Controls.Add(_menuBar)
        Me.MainMenuStrip = _menuBar
    End Sub

    ''' <summary>
    ''' sender is the Warning Settings item itself. It passes as Object into a ToolStripMenuItem
    ''' parameter through a late-bound conversion.
    ''' </summary>
    Private Sub warningSettingsMenuHandler(sender As Object, e As MouseEventArgs)
        showRelevantViewWarningSettingsMenu(sender)
    End Sub

    ''' <summary>
    ''' Fires after the Assign To submenu has opened and hands that submenu to
    ''' showRelevantAssignToMenu.
    ''' </summary>
    Private Sub assignToMenuHandler(sender As Object, e As EventArgs)
        showRelevantAssignToMenu(sender)
    End Sub
    Private Sub showRelevantViewWarningSettingsMenu(ByRef warnings_menu As ToolStripMenuItem)
        ' These have no type, so they are Object, and the .visible calls below are late-bound and
        ' case-insensitive. If no item carries the matching Name, the variable stays Nothing and
        ' the first .visible call throws into the Catch.
        Dim globalButton = Nothing
        Dim modelButton = Nothing
        Dim i As Integer

        ' The dataset must contain a table named "MultiAssetDataset" with asset_org_site and
        ' asset_UUID columns, or NewRow and the column assignments throw.
        Dim ds As DataSet = BelmemexDataset.GetMultiAssetDataset
        Try
            ' Only the menu's direct children are scanned. The items inside Assign To are never
            ' examined.
            For i = 0 To warnings_menu.DropDownItems.Count - 1
                If warnings_menu.DropDownItems(i) IsNot Nothing Then
                    If warnings_menu.DropDownItems(i).Name IsNot Nothing Then
                        Select Case warnings_menu.DropDownItems(i).Name
                            Case "viewGlobalWarnings"
                                globalButton = warnings_menu.DropDownItems(i)
                            Case "viewModelWarnings"
                                modelButton = warnings_menu.DropDownItems(i)
                        End Select
                    End If
                End If
            Next
            ' The request is a single row holding this form's asset site and UUID. The whole
            ' dataset is passed to GetAssetAssignmentSummaryList.
            Dim r As DataRow = ds.Tables("MultiAssetDataset").NewRow
            r("asset_org_site") = _assetOrgSiteVal
            r("asset_UUID") = _assetUUIDVal
            ds.Tables("MultiAssetDataset").Rows.Add(r)

            Dim depotResult As DataSet = CType(_pdo.GetAssetAssignmentSummaryList(ds), DataSet)
            ' Only row 0 of table 0 is read. An empty result throws and lands in the Catch. When
            ' local_aa is "1", both Global and Model are hidden whatever warning_assignment_index
            ' holds.
            If depotResult.Tables(0).Rows(0)("local_aa").ToString = "1" Then
                globalButton.visible = False
                modelButton.visible = False
            Else
                ' For example, local_aa "0" with index "3" shows View Model Warnings and hides
                ' View Global Warnings. Index "1" does the reverse.
                Select Case depotResult.Tables(0).Rows(0)("warning_assignment_index").ToString
                    Case "1" 'global default
                        globalButton.visible = True
                        modelButton.visible = False
                    Case "2", "3" 'model assigned or user assigned
                        modelButton.visible = True
                        globalButton.visible = False
                    ' Any other value, including an empty one, hides both Global and Model,
                    ' leaving only View Asset Warnings.
                    Case Else 'e.g. == 4 i.e. asset assigned
                        globalButton.visible = False
                        modelButton.visible = False
                End Select
            End If
        Catch ex As Exception
            ' Any failure here, such as a missing table, row, column or named item, is logged and
            ' then reported in a message box. Items whose visibility was not reached keep their
            ' previous state.
            Debug.DisplayError(ex, "setting warning settings")
            MessageBox.Show(MultiLang.Translate("Error in checking default alarm setting"),
                            MultiLang.Translate("Alarm Template"),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        End Try
    End Sub
End Class
End Namespace
