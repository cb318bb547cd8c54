' Starts the test history form on a technology class and test type, builds its menu bar, and keeps
' its asset identity and user rights in step. Both start overloads fetch the charting component
' once, call showAllTests(False) and load the class panel. They then pick the right-hand test tab
' through SelectTestTab and scroll its first column into view; the longer overload first selects
' the left tab by section id. The write-only properties and updateAssetInfo share the asset
' identity fields, so updates for other assets are ignored. initMenu uses the rights fields to
' decide which Test and Options items appear, and the Warning Settings menu recomputes its view
' items from GetAssetAssignmentSummaryList each time it is pressed.
Imports System.Data.SqlClient
Imports ProcessLayerDef
Imports AssetManager.belmemex.assetmanager.MDICHartForm
Imports belmemex.util
Imports belmemex.beltedor
Imports belmemex.migration
Imports System.IO
Imports System.Windows.Forms
Imports ZenroLin
Imports belmemex.util.BELMEMEX_Color
Imports belmemex.util.BELMEMEXSpread

Namespace belmemex.assetmanager
    Partial Public Class TestHistoryForm : Inherits Form : Implements ZenroLin.Simplified.IFormStackable

#Region "Members"


#Region "UI Components"

#End Region

#Region "Data Security"

#End Region

#Region "Control Security"

#End Region

#End Region

        ''' <summary>
        ''' Entry point for a class and test type. The charting component is looked up only on the
        ''' first call and is then held in _charting. belmemex_tech_class_id goes through CInt, so
        ''' "12" becomes 12 while empty text fails. test_type_id is passed as a string into
        ''' SelectTestTab's Integer parameter, so it must also be numeric text.
        ''' </summary>
        Public Sub start(belmemex_tech_class_id As String, test_type_id As String)
            If _charting Is Nothing Then
                _charting = _ui.getComponentRef("Charting")
            End If
            _comboSelection = belmemex_tech_class_id
            showAllTests(False)
            LoadTechClassTypePanel(CInt(belmemex_tech_class_id))
            ' The right tabs are hidden while the selection changes, and SelectTestTab shows them
            ' again at its end.
            _rightTabControl.Visible = False
            SelectTestTab(test_type_id)
            ' Reads the page that SelectTestTab left selected; its Tag must hold a
            ' belmemexTechSummaryAttribs, which supplies the scroll target.
            Dim selectedPage = DirectCast(_rightTabControl.TabPages(_rightTabControl.SelectedIndex), TabPage)
            Dim attribs = DirectCast(selectedPage.Tag, belmemexTechSummaryAttribs)

            ScrollFirstColumnIntoView(attribs, selectedPage)
        End Sub
        ''' <summary>
        ''' Every right page's Tag must hold a belmemexTechSummaryAttribs, or the test_type_id read
        ''' fails. The loop does not stop at a match, so if several pages share a type id the last
        ''' one wins and the inner load runs once per match. With no match, nothing is loaded but
        ''' the control is still made visible.
        ''' </summary>
        Private Sub SelectTestTab(testTypeId As Integer)
            Dim attribs As belmemexTechSummaryAttribs
            For i = 0 To _rightTabControl.TabPages.Count - 1
                attribs = DirectCast(_rightTabControl.TabPages(i).Tag, belmemexTechSummaryAttribs)
                If attribs.test_type_id = testTypeId Then
                    _rightTabControl.SelectedIndex = _rightTabControl.TabPages(i).TabIndex
                    ' The flag is raised before loadInnerTabControl runs, so that call already
                    ' sees it set.
                    _firstNumTestsRunOnce = True
                    loadInnerTabControl(_rightTabControl, 0)

                    ' Remembers which right tab was viewed for the current left tab, keyed by the
                    ' left index: left tab 2 showing right tab 5 stores _viewedTests(2) = 5.
                    _viewedTests(_leftTabControl.SelectedIndex) = _rightTabControl.SelectedIndex
                End If
            Next
            _rightTabControl.Visible = True
        End Sub
        ''' <summary>
        ''' Variant that also picks the left-hand section tab before the test tab. As in the shorter
        ''' overload, the charting component is fetched only once and the class id must be numeric
        ''' text.
        ''' </summary>
        Public Sub start(belmemex_tech_class_id As String, test_type_id As String, belmemex_as_sect_id As String)
            If _charting Is Nothing Then
                _charting = _ui.getComponentRef("Charting")
            End If
            _comboSelection = belmemex_tech_class_id
            showAllTests(False)
            LoadTechClassTypePanel(CInt(belmemex_tech_class_id))

            ' Every left page's Tag must hold a belmemexTechSummaryAttribs. The loop does not stop
            ' on a match, so with duplicate section ids the last page wins. For each match the
            ' selection handler is called directly, so its work for the new left tab is done
            ' before SelectTestTab searches the right tabs.
            For i = 0 To _leftTabControl.TabPages.Count - 1
                Dim leftPage As TabPage = DirectCast(_leftTabControl.TabPages(i), TabPage)

                Dim tA As belmemexTechSummaryAttribs = DirectCast(leftPage.Tag, belmemexTechSummaryAttribs)
                If tA.belmemex_as_sect_id = belmemex_as_sect_id Then
                    _leftTabControl.SelectedIndex = i
                    leftTabControl_SelectedIndexChanged(_leftTabControl, New EventArgs())
                End If

            Next
            SelectTestTab(test_type_id)

            ' Unlike the shorter overload, the scroll target comes from the _rightTabAttribs field
            ' rather than from the selected page's Tag.
            ScrollFirstColumnIntoView(_rightTabAttribs, _rightTabControl.TabPages(_rightTabControl.SelectedIndex))

            ' SelectTestTab has already made the right tabs visible, so this only repeats that
            ' state.
            _rightTabControl.Visible = True

        End Sub

        ''' <summary>
        ''' Shows the wait cursor around the tab load and calls resetGmtToNothing first. Any
        ''' exception from loadTabControl is caught and reported in a translated message box, so the
        ''' cursor is always switched to AppStarting afterwards.
        ''' </summary>
        Private Sub startLoading()
            Cursor.Current = Cursors.WaitCursor
            resetGmtToNothing()
            Try
                loadTabControl(_belmemexTechSummaryListDS)
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("There was an error in loading controls for the tabs."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Cursor.Current = Cursors.AppStarting
        End Sub
        ''' <summary>
        ''' These setters store the asset interface and the database site, id and type code.
        ''' updateAssetInfo compares the last three against incoming values, so they must be set
        ''' before updates arrive.
        ''' </summary>
        Public WriteOnly Property setAssetInterface() As Object
            Set(ByVal Value As Object)
                _assetInterface = Value
            End Set
        End Property
        Public WriteOnly Property as_db_site() As String
            Set(ByVal Value As String)
                _asDBSite = Value
            End Set
        End Property
        Public WriteOnly Property as_db_id() As String
            Set(ByVal Value As String)
                _asDBID = Value
            End Set
        End Property
        Public WriteOnly Property as_type_code() As String
            Set(ByVal Value As String)
                _asTypeCode = Value
            End Set
        End Property

        ''' <summary>
        ''' Loads the baseline, delete and set-CC rights into the fields that initMenu reads. Any
        ''' exception is swallowed, leaving the fields as they were.
        ''' </summary>
        Private Sub checkRights()
            Try
                If _ui.activeSelection.appMode <> AppMode.ReportMode Then ' no rights in the database to stop data insertions in bd, by using this form is report mode
                    _baselineRight = _ui.activeselection.agentrights.checkRights(agentRightsEnum.baseline)
                    _deleteTestRight = _ui.activeselection.agentrights.checkRights(agentRightsEnum.delete)
                    _setCCRight = _ui.activeselection.agentrights.checkRights(agentRightsEnum.setcc)
                Else
                    ' In report mode all three rights are granted without asking the agent rights.
                    _baselineRight = True
                    _deleteTestRight = True
                    _setCCRight = True
                End If
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Applies a changed asset record to this form's title and warning menu.
        ''' </summary>
        Public Sub updateAssetInfo(asset_UUID As String, asset_org_site As String, as_db_site As String, as_db_id As String, as_type_code As String, dsAsset As DataSet)
            ' Ignores updates for any other asset, because all five identity values must match
            ' this form's; a matching UUID with a different as_db_id still exits.
            If asset_UUID <> Me.AssetUUID Or asset_org_site <> Me.AssetOrgSite Or as_db_id <> _asDBID Or as_db_site <> _asDBSite Or as_type_code <> _asTypeCode Then Exit Sub
            ' Reads the first row of the asset table, so an empty table raises an error here.
            _assetName = dsAsset.Tables("asset").Rows(0).Item("user_tag_ident")
            Me.Text = MultiLang.Translate("Test History - ") & _assetName
            Dim lc_aa_local_as As String = dsAsset.Tables("asset").Rows(0).Item("lc_aa_local_as")
            Dim lc_aa_tmp_id As String = dsAsset.Tables("asset").Rows(0).Item("lc_aa_tmp_id")
            ' The asset and global check menu is refreshed only when the local assignment flag or
            ' the template id differs from the stored values.
            If lc_aa_local_as <> _lcAALocalAs Or lc_aa_tmp_id <> _lcAATmpID Then
                refreshAssetAndGlobalCheckMenu()
            End If
        End Sub

#Region "Menues"

#Region "Initialize menus"

        ''' <summary>
        ''' Builds the menu bar in a fixed order: File, Edit, View, Test, Warning Settings,
        ''' Show/Hide, then Options only when it has items. Items guarded by rights read
        ''' _baselineRight and _deleteTestRight.
        ''' </summary>
        Private Sub initMenu()

            Dim menuItemFile As New ToolStripMenuItem("&" & MultiLang.Translate("File"))
            _menuBar.Items.Add(menuItemFile)

            Dim menuItemClipboard As New ToolStripMenuItem(MultiLang.Translate("Show in Clipboard"), Nothing, AddressOf MenuItem1_Click, Keys.Control Or Keys.S)
            Dim menuItemSaveExcel As New ToolStripMenuItem(MultiLang.Translate("Save as Excel"), Nothing, AddressOf saveExcel_Click, Keys.Control Or Keys.E)
            Dim menuItemPrint As New ToolStripMenuItem(MultiLang.Translate("Print"), Nothing, AddressOf printMenu_Click, Keys.Control Or Keys.P)
            Dim menuItemPrintPreview As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click, Keys.Control Or Keys.Shift Or Keys.P)
            Dim menuItemExit As New ToolStripMenuItem(MultiLang.Translate("Exit"), Nothing, AddressOf Exit_Click, Keys.Control Or Keys.X)

            menuItemFile.DropDownItems.Add(menuItemSaveExcel)
            menuItemFile.DropDownItems.Add(New ToolStripSeparator())

            menuItemFile.DropDownItems.Add(menuItemPrintPreview)
            menuItemFile.DropDownItems.Add(menuItemPrint)
            menuItemFile.DropDownItems.Add(New ToolStripSeparator())
            menuItemFile.DropDownItems.Add(menuItemExit)

            Dim menuItemEdit As New ToolStripMenuItem(MultiLang.Translate("Edit"))

            Dim menuItemCopy As New ToolStripMenuItem(MultiLang.Translate("Copy"), Nothing, AddressOf CopyEventForReports)
            Dim menuItemCompose As New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, AddressOf MenuItem1_Click, Keys.Control Or Keys.M)

            menuItemEdit.DropDownItems.Add(menuItemCopy)
            menuItemEdit.DropDownItems.Add(New ToolStripSeparator())
            menuItemEdit.DropDownItems.Add(menuItemCompose)
            _menuBar.Items.Add(menuItemEdit)

            Dim menuItemView As New ToolStripMenuItem(MultiLang.Translate("View"))

            Dim menuItemGraphs As New ToolStripMenuItem(MultiLang.Translate("Graph"), Nothing, AddressOf MenuItemGraph_Click)
            Dim menuItemDataGraphs As New ToolStripMenuItem(MultiLang.Translate("Data Graph"), Nothing, AddressOf DataGraphMenuItem_Click)
            ' Raw Data is kept in a field, unlike its siblings, so it stays reachable after
            ' initMenu returns.
            _rawDataButton = New ToolStripMenuItem(MultiLang.Translate("Raw Data"), Nothing, AddressOf MenuItemRawData_Click)
            Dim menuItemRefresh As New ToolStripMenuItem(MultiLang.Translate("Refresh"), Nothing, AddressOf Refresh_Click, Keys.Control Or Keys.R)

            menuItemView.DropDownItems.Add(menuItemGraphs)
            menuItemView.DropDownItems.Add(menuItemDataGraphs)
            menuItemView.DropDownItems.Add(_rawDataButton)
            menuItemView.DropDownItems.Add(New ToolStripSeparator())
            menuItemView.DropDownItems.Add(menuItemRefresh)
            _menuBar.Items.Add(menuItemView)

            Dim menuItemTest As New ToolStripMenuItem(MultiLang.Translate("Test"))
            _menuBar.Items.Add(menuItemTest)

            Dim menuItemSetBaseline As New ToolStripMenuItem(MultiLang.Translate("Set as Baseline"), Nothing, AddressOf SetAsBaseLine_Click)
            Dim menuItemSetBaselineOff As New ToolStripMenuItem(MultiLang.Translate("Undo as Baseline"), Nothing, AddressOf SetAsBaseLineOff_Click)
            Dim menuItemDelete As New ToolStripMenuItem(MultiLang.Translate("Delete"), Nothing, AddressOf Delete_Click)

            Dim menuItemShowTests As ToolStripMenuItem = DirectCast(menuItemTest.DropDownItems.Add(MultiLang.Translate("Show Tests")), ToolStripMenuItem)
            Dim menuItemAllTests As New ToolStripMenuItem(MultiLang.Translate("All Tests"), Nothing, AddressOf MenuItemAllTests_Click)
            ' The two Show Tests choices start with From Last Baseline checked, matching the
            ' showAllTests(False) call in both start overloads; that item's reference is kept in
            ' _showAllTestsLastToggleButtonRef.
            menuItemAllTests.Checked = False
            Dim menuItemFromLastBaseline As New ToolStripMenuItem(MultiLang.Translate("From Last Baseline"), Nothing, AddressOf MenuItemFromLastBaseline_Click)
            menuItemFromLastBaseline.Checked = True
            _showAllTestsLastToggleButtonRef = menuItemFromLastBaseline

            menuItemShowTests.DropDownItems.Add(menuItemAllTests)
            menuItemShowTests.DropDownItems.Add(menuItemFromLastBaseline)

            ' The baseline and delete entries appear only when the matching right field is True at
            ' this point.
            If _baselineRight = True Then
                menuItemTest.DropDownItems.Add(menuItemSetBaseline)
                menuItemTest.DropDownItems.Add(menuItemSetBaselineOff)
            End If
            If _deleteTestRight = True Then
                menuItemTest.DropDownItems.Add(menuItemDelete)
            End If

            Dim menuItemAlarms As ToolStripMenuItem = DirectCast(_menuBar.Items.Add("&" & MultiLang.Translate("Warning Settings")), ToolStripMenuItem)
            ' Visibility of the view warnings items is recomputed on MouseDown, before the
            ' dropdown shows; Assign To is handled on DropDownOpened instead.
            AddHandler menuItemAlarms.MouseDown, AddressOf warningSettingsMenuHandler

            Dim _subMenuItemAssignTo As New ToolStripMenuItem(MultiLang.Translate("Assign To"), Nothing)
            AddHandler _subMenuItemAssignTo.DropDownOpened, AddressOf assignToMenuHandler

            menuItemAlarms.DropDownItems.Add(_subMenuItemAssignTo)
            ' The fourth argument sets each item's Name, which serves as a lookup key.
            _checkedPlainButtonAsset = New ToolStripMenuItem(MultiLang.Translate("Asset"), Nothing, AddressOf AssetTemplateWarningSettings_Click, "assignToAsset")
            _checkedPlainButtonGlobal = New ToolStripMenuItem(MultiLang.Translate("Global"), Nothing, AddressOf GlobalTemplateWarningSettings_Click, "assignToGlobal")
            _checkedPlainButtonModel = New ToolStripMenuItem(MultiLang.Translate("Model"), Nothing, AddressOf modelTemplateWarningSettings_Click, "assignToModel")
            _subMenuItemAssignTo.DropDownItems.Add(_checkedPlainButtonAsset)
            _subMenuItemAssignTo.DropDownItems.Add(_checkedPlainButtonGlobal)
            _subMenuItemAssignTo.DropDownItems.Add(_checkedPlainButtonModel)

            Dim menuItemViewWarningsAsset As New ToolStripMenuItem(MultiLang.Translate("View Asset Warnings"), Nothing, AddressOf Asset_Click, "viewAssetWarnings")
            Dim menuItemeViewWarningsGlobal As New ToolStripMenuItem(MultiLang.Translate("View Global Warnings"), Nothing, AddressOf Global_Click, "viewGlobalWarnings")
            Dim menuItemViewWarningsModel As New ToolStripMenuItem(MultiLang.Translate("View Model Warnings"), Nothing, AddressOf Model_Click, "viewModelWarnings")
            ' Only the Asset view item starts visible; the MouseDown handler later sets visibility
            ' from the assignment summary.
            menuItemViewWarningsAsset.Visible = True
            menuItemeViewWarningsGlobal.Visible = False
            menuItemViewWarningsModel.Visible = False


            menuItemAlarms.DropDownItems.Add(menuItemViewWarningsAsset)
            menuItemAlarms.DropDownItems.Add(menuItemeViewWarningsGlobal)
            menuItemAlarms.DropDownItems.Add(menuItemViewWarningsModel)


            'HideShow menu
            Dim menuHideRowsColumns As ToolStripMenuItem = DirectCast(_menuBar.Items.Add(MultiLang.Translate("Show/Hide")), ToolStripMenuItem)

            Dim menuItemHideRows As New ToolStripMenuItem(MultiLang.Translate("Hide Rows"), Nothing, AddressOf HideRows_Click)
            Dim menuItemHideColumns As New ToolStripMenuItem(MultiLang.Translate("Hide Columns"), Nothing, AddressOf HideColumns_Click)
            Dim menuItemShowRows As New ToolStripMenuItem(MultiLang.Translate("Show All Rows"), Nothing, AddressOf ShowAllRows_Click)
            Dim menuItemShowColumns As New ToolStripMenuItem(MultiLang.Translate("Show All Columns"), Nothing, AddressOf ShowAllColumns_Click)

            menuHideRowsColumns.DropDownItems.Add(menuItemHideRows)
            menuHideRowsColumns.DropDownItems.Add(menuItemHideColumns)
            menuHideRowsColumns.DropDownItems.Add(New ToolStripSeparator())
            menuHideRowsColumns.DropDownItems.Add(menuItemShowRows)
            menuHideRowsColumns.DropDownItems.Add(menuItemShowColumns)

            'Options -> change test location
            checkRights()

            Dim menuOptions As New ToolStripMenuItem(MultiLang.Translate("Options"))

            If _deleteTestRight = True Then
                menuOptions.DropDownItems.Add(MultiLang.Translate("Change Test Location"), Nothing, AddressOf TestLocationMenuItem_Click)
            End If

            ' An empty Options menu is never added.
            If menuOptions.DropDownItems.Count > 0 Then
                _menuBar.Items.Add(menuOptions)
            End If

        End Sub

#End Region

#Region "Handle menu events"

        ''' <summary>
        ''' sender is the Warning Settings menu item itself; it is handed to a ByRef
        ''' ToolStripMenuItem parameter.
        ''' </summary>
        Private Sub warningSettingsMenuHandler(sender As Object, e As MouseEventArgs)
            showRelevantViewWarningSettingsMenu(sender)
        End Sub

        Private Sub assignToMenuHandler(sender As Object, e As EventArgs)
            showRelevantAssignToMenu(sender)
        End Sub

#End Region

        ' hide all warning assignment boxes in notpossible warningasignments
        Private Sub showRelevantViewWarningSettingsMenu(ByRef warningsMenu As ToolStripMenuItem)
            ' Items are found by the Name keys set in initMenu: the item named viewGlobalWarnings
            ' goes into viewAssetWarningsMenu, and viewModelWarnings goes into
            ' viewModelWarningsMenu. If either is absent, its variable stays Nothing and the
            ' late-bound visible set below throws into the Catch.
            Dim viewAssetWarningsMenu, viewModelWarningsMenu As Object
            viewAssetWarningsMenu = Nothing
            viewModelWarningsMenu = Nothing
            Dim i As Integer
            Dim dsTemplates As DataSet
            Dim dsMultiAssets As DataSet = BelmemexDataset.GetMultiAssetDataset()
            Try

                For i = 0 To warningsMenu.DropDownItems.Count - 1 'check if no items in the menu
                    If warningsMenu.DropDownItems(i) IsNot Nothing AndAlso warningsMenu.DropDownItems(i).Name IsNot Nothing Then
                        If warningsMenu.DropDownItems(i).Name = "viewGlobalWarnings" Then
                            viewAssetWarningsMenu = warningsMenu.DropDownItems(i)
                        End If
                        If warningsMenu.DropDownItems(i).Name = "viewModelWarnings" Then
                            viewModelWarningsMenu = warningsMenu.DropDownItems(i)
                        End If
                    End If
                Next

                ' Builds a one-row request holding this form's org site and UUID, so
                ' GetAssetAssignmentSummaryList is asked about this asset alone; only the first
                ' result row is read.
                Dim row = dsMultiAssets.Tables("MultiAssetDataset").NewRow()
                row("asset_org_site") = AssetOrgSite
                row("asset_UUID") = AssetUUID
                dsMultiAssets.Tables("MultiAssetDataset").Rows.Add(row)

                dsTemplates = _pdo.GetAssetAssignmentSummaryList(dsMultiAssets)

                ' A local assignment of "1" hides both items whatever the assignment index is.
                If dsTemplates.Tables(0).Rows(0).Item("local_aa").ToString() = "1" Then
                    viewAssetWarningsMenu.visible = False
                    viewModelWarningsMenu.visible = False
                Else
                    ' Otherwise the index picks one item: "1" shows viewAssetWarningsMenu, "2" or
                    ' "3" shows viewModelWarningsMenu, and anything else hides both. For example,
                    ' index "3" leaves only the model item visible.
                    Select Case dsTemplates.Tables(0).Rows(0).Item("warning_assignment_index").ToString()

                        Case "1"
                            viewAssetWarningsMenu.visible = True
                            viewModelWarningsMenu.visible = False

                        Case "2", "3"
                            viewModelWarningsMenu.visible = True
                            viewAssetWarningsMenu.visible = False
                        Case Else
                            viewAssetWarningsMenu.visible = False
                            viewModelWarningsMenu.visible = False
                    End Select
                End If

            Catch ex As Exception
                ' Any failure, including an empty result table, is logged through
                ' Debug.DisplayError and then shown to the user.
                Debug.DisplayError(ex, "setting warning settings")
                MessageBox.Show(MultiLang.Translate("Error in checking default alarm setting"), MultiLang.Translate("Alarm Template"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Sub

#End Region


    End Class
End Namespace
