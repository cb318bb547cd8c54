' Provides a search window over a site's assets and segments, listing matches in ListView1 and
' pushing the chosen row into the shared active selection. forminitialize must run before any
' search or sort, because it reads the result limit from preferences, creates the column sorter
' and, when _loadAssetsOnStartup is set, loads the whole site list once. Otherwise each search
' queries the database by name or user asset ID through PdO. Each list item keeps its DataRow in
' Tag, and the click, highlight and selection code reads entity_id, type, entity_site and parent
' fields from it. An advanced search form is created on demand, and _clsFromChild stops the parent
' and child from closing each other in a loop.
Imports AssetManager.AssetInterface
Imports AssetManager.Constants
Imports belmemex.util.General
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormSearch
    Inherits Global.belmemex.util.BelmemexForm
    ''' <summary>
    ''' Set True once forminitialize finishes its data load, or at once when no startup load is
    ''' done; it stays False if the database load fails.
    ''' </summary>
    Public isPassed As Boolean = False
    ''' <summary>
    ''' Last search result; the next-result button and ToggleNextSearchResultButton read it, so a
    ''' search must have run first.
    ''' </summary>
    Private _currentSearchResults As SearchResult = Nothing
    Private _assetInterface As AssetInterface = AssetInterface.GetInstance
    ''' <summary>
    ''' Created in forminitialize rather than the constructor; the column-click and radio handlers
    ''' use it, so they need forminitialize to have run.
    ''' </summary>
    Private _lvwColumnSorter As ListViewColumnSorter
    ''' <summary>
    ''' Typed as Object, so calls such as setSearchRef and CloseFromParent are resolved late; it is
    ''' created on the first Advanced click and then reused.
    ''' </summary>
    Private _frmAdvanceSearch As Object
    ''' <summary>
    ''' Rows from the startup load or the latest database search; reset and search code read its
    ''' first table.
    ''' </summary>
    Private _nodeListDataSet As System.Data.DataSet
    Private _siteCodeVal As String
    Private _siteNameVal As String = ""
    Private _clsFromChild As Boolean
    ''' <summary>
    ''' When True, the site's full list is fetched once in forminitialize and the next and reset
    ''' buttons can be shown.
    ''' </summary>
    Private _loadAssetsOnStartup As Boolean = False
    ''' <summary>
    ''' Zero means no limit is passed to the database queries; forminitialize sets it from the
    ''' search preferences.
    ''' </summary>
    Private _returnLimit As Integer = 0

    Public Sub New(ByRef references As ReferenceObjects)
        MyBase.New(references, True)

        ' This call is required by the designer.
        InitializeComponent()


    End Sub


    ' Overrides the MaximumSize property so it cannot be changed
    Public Overrides Property MaximumSize As Size
        Get
            Return MyBase.MaximumSize
        End Get
        Set(ByVal value As Size)
        End Set
    End Property
    Public WriteOnly Property setLocation As String
        Set(value As String)
            MyBase.AssemblyLocation = value
        End Set

    End Property
    Public WriteOnly Property setSiteCode As String
        Set(value As String)
            _siteCodeVal = value
        End Set

    End Property

    Public WriteOnly Property setSiteName As String
        Set(value As String)
            _siteNameVal = value
        End Set

    End Property

    ''' <summary>
    ''' Only in startup-load mode: it sorts ascending on column 1 (user_tag_ident) for the name
    ''' radio, otherwise on column 2 (lc_user_as_tag).
    ''' </summary>
    Private Sub checkRB_CheckedChanged(sender As Object, e As EventArgs)
        If _loadAssetsOnStartup Then
            If assetNameRB.Checked Then
                _lvwColumnSorter.SortColumn = 1
            Else
                _lvwColumnSorter.SortColumn = 2
            End If
            _lvwColumnSorter.Order = SortOrder.Ascending
            ListView1.Sort()
        End If
    End Sub
    ' This method initializes form and data
    Public Sub forminitialize()

        Try
            ' Reading row 0 throws if the preferences hold no search options; the catch falls back
            ' to no limit and hides the label.
            Dim uiOptions As AgentPreferences.SearchOptionsRow = UI.AgentPreferences.SearchOptions(0)
            Dim limitResults As Boolean = uiOptions.LimitResults
            If limitResults = True Then
                ' For example, LimitResults True with ResultLimit 50 makes every later query ask
                ' for at most 50 rows.
                _returnLimit = uiOptions.ResultLimit
                searchLimitLabel.Text = MultiLang.TranslateFormat("Results Limit: {0}", uiOptions.ResultLimit)
                searchLimitLabel.Visible = True
            Else
                searchLimitLabel.Visible = False
            End If
        Catch ex As Exception
            _returnLimit = 0
            searchLimitLabel.Visible = False
        End Try
        If _loadAssetsOnStartup = True Then
            Try

                btnNextSearchResult.Visible = True
                _nodeListDataSet = PdO.getSiteAssetAndSegmentWithUserTag(_siteCodeVal)

                ' A Nothing dataset is treated as a failed connection; exiting here leaves
                ' isPassed False and skips creating the sorter below.
                If _nodeListDataSet Is Nothing Then
                    MessageBox.Show(MultiLang.Translate("There was an error in trying to connect to the database"),
                    MultiLang.Translate("Connection error"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                If UI.activeselection.appMode = AppMode.ERM Then
                    ' In ERM mode segment rows are dropped, so only assets are listed.
                    removesegments(_nodeListDataSet)
                End If
                isPassed = True
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("There was an error in trying to connect to the database"),
                    MultiLang.Translate("Connection error"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try
            Me.PopulateListViewWithResults(_nodeListDataSet.Tables(0))

        Else
            isPassed = True
            btnNextSearchResult.Visible = False
        End If

        _clsFromChild = False

        userTagRB.Text = MultiLang.Translate("User Asset ID")
        assetNameRB.Text = MultiLang.Translate("Asset/Segment Name")
        ' Checked is set before the handler is attached, so this first assignment does not trigger
        ' a re-sort.
        assetNameRB.Checked = True
        AddHandler assetNameRB.CheckedChanged, AddressOf checkRB_CheckedChanged
        lbl_site.Text = MultiLang.TranslateFormat("Site Name: {0}", UI.activeselection.site.site_name)
        _lvwColumnSorter = New ListViewColumnSorter()
        ListView1.ListViewItemSorter = _lvwColumnSorter


    End Sub
    ' This method populates the listview with the results data 
    Private Sub PopulateListViewWithResults(ByRef resultsDatatable As DataTable)
        ' Select with no arguments returns every row of the table.
        Dim moreresults As System.Data.DataRow() = resultsDatatable.Select
        PopulateListViewWithResults(moreresults)
    End Sub
    ''' <summary>
    ''' Clears the list and adds one item per row: type_name, user_tag_ident, lc_user_as_tag (blank
    ''' when DBNull) and an empty path column that the highlight code fills in later.
    ''' </summary>
    Private Sub PopulateListViewWithResults(ByRef resultsDataRows As System.Data.DataRow())
        Try
            ListView1.Items.Clear()
            Dim row As Data.DataRow = Nothing

            For index = 0 To resultsDataRows.Length - 1
                row = resultsDataRows(index)

                Dim lvItem As New ListViewItem(row.Item("type_name").ToString, 1)

                lvItem.SubItems.Add(row("user_tag_ident"))

                If row("lc_user_as_tag") Is DBNull.Value Then
                    lvItem.SubItems.Add("")
                Else
                    lvItem.SubItems.Add(row("lc_user_as_tag"))
                End If
                lvItem.SubItems.Add("")
                ' The DataRow is kept on the item so selection and highlighting can read
                ' entity_id, type and parent fields without a second lookup.
                lvItem.Tag = row
                ListView1.Items.Add(lvItem)

                ' Lets the window repaint while a long list is being filled.
                Application.DoEvents()
            Next
        Catch ex As Exception

            MessageBox.Show(MultiLang.Translate("PopulateListViewWithResults() Failed"), MultiLang.Translate("Connection error"), MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub
    ''' <summary>
    ''' Removes rows whose type is 'S' from every table that has a type column; Select builds a
    ''' separate array first, so the table can be changed while the loop walks that array.
    ''' </summary>
    Private Sub removesegments(ds As DataSet)
        For Each dt As System.Data.DataTable In ds.Tables
            If dt.Columns.Contains("type") Then

                Dim segmentsToRemove() As DataRow = dt.Select("type='S'")
                For Each da As DataRow In segmentsToRemove
                    dt.Rows.Remove(da)
                Next
                ' Marks the removals as committed so the tables hold no pending row changes.
                dt.AcceptChanges()
            End If

        Next
    End Sub
    ''' <summary>
    ''' Clicking the same column again flips its order; for example, two clicks on column 3 sort
    ''' ascending, then descending. A different column always starts ascending.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)

        ' The clicked column was the currently selected column -> inverse sort order
        If e.Column = _lvwColumnSorter.SortColumn Then
            If _lvwColumnSorter.Order = SortOrder.Ascending Then
                _lvwColumnSorter.Order = SortOrder.Descending

            Else
                _lvwColumnSorter.Order = SortOrder.Ascending

            End If
            'The clicked column was NOT the currently selected column -> select ascending order
        Else
            _lvwColumnSorter.SortColumn = e.Column
            _lvwColumnSorter.Order = SortOrder.Ascending

        End If
        ' sort the column

        ListView1.Sort()

    End Sub
    ''' <summary>
    ''' Works on the first selected item; with none selected, SelectedItems(0) throws and the error
    ''' message is shown instead.
    ''' </summary>
    Private Sub selectNodeBySearchListView()
        Dim rowdata As System.Data.DataRow
        Dim key As String = ""

        Try
            unHighlightListview()


            ' An empty path makes highlightListviewByPath look up the display path only if that
            ' row's path column is still blank.
            highlightListviewByPath(ListView1.SelectedItems(0).Tag.item("entity_id").ToString, "")
            rowdata = ListView1.SelectedItems(0).Tag
            ' Type "A" rows update the asset selection; any other type is handled as a segment.
            If rowdata("type") = "A" Then
                _assetInterface.updateAssetActiveSelections(rowdata("entity_site"), rowdata("entity_id").ToString, True, tree_form_type.none, "", "")
                _assetInterface.AssetChange(tree_form_type.none)
            Else
                _assetInterface.updateSegmentActiveSelections(rowdata("entity_site"), rowdata("entity_id").ToString)
                _assetInterface.SegmentChange(tree_form_type.none, "")
            End If
            ' Under the enterprise override, results can come from any site, so the active site is
            ' switched to the row's site and the label is refreshed.
            If enterpriseOverride.isIDAEnterpriseOverride(UI.Licensing.EnterpriseID) Then
                _assetInterface.updateSiteActiveSelections(rowdata.Item("entity_site"), Nothing, False, tree_form_type.none)
                lbl_site.Text = MultiLang.TranslateFormat("Site Name: {0}", UI.activeselection.site.site_name)
            End If
        Catch ex As Exception

            MessageBox.Show(MultiLang.Translate("ERROR! Can't select asset in Search."))

        End Try

    End Sub
    Private Sub ButtonSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSearch.Click
        Dim message As String
        ' Both buttons stay disabled until the search and its message boxes finish, then both
        ' branches re-enable them below.
        ButtonSearch.Enabled = False
        btnAdvance.Enabled = False

        If TextBox1.Text.Trim = "" Then
            If userTagRB.Checked Then
                message = MultiLang.Translate("Please enter a User Asset Id to search for")
            Else
                message = MultiLang.Translate("Please enter a Segment or Asset name to search for")
            End If
            MessageBox.Show(message, MultiLang.Translate("Empty Search"), MessageBoxButtons.OK)
        Else
            Me.Cursor = Cursors.WaitCursor
            ' The text is lower-cased; the name radio selects a name search, otherwise a user
            ' asset ID search.
            LetsPerformASearch(TextBox1.Text.ToLower, assetNameRB.Checked, _returnLimit)
            updateResultsCount()
            Me.Cursor = Cursors.Default

            SelectTopRowAndRegainFocus()

            ' Unlike the Enter-key path, this also scrolls the top item into view or reports an
            ' empty result.
            If ListView1.Items.Count > 0 Then
                ListView1.TopItem.Selected = True
                ListView1.TopItem.EnsureVisible()
            Else
                message = MultiLang.TranslateFormat("Your search for '{0}' yielded no results", TextBox1.Text.Trim)
                MessageBox.Show(message, MultiLang.Translate("No Results"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
        btnAdvance.Enabled = True
        ButtonSearch.Enabled = True
    End Sub

    ''' <summary>
    ''' Steps the last result to its next match and selects it; this needs a search to have run,
    ''' because _currentSearchResults starts as Nothing.
    ''' </summary>
    Private Sub btnNextSearchResult_Click(sender As Object, e As EventArgs) Handles btnNextSearchResult.Click

        ListView1.TopItem.Selected = False

        _currentSearchResults.GoToNextSearchResult()
        Me.SelectSearchResult(_currentSearchResults)

        ListView1.SelectedItems.Clear()
        ListView1.Focus()
    End Sub

    ''' <summary>
    ''' Stores the new result, selects its current match when valid, refills the list from its rows
    ''' and then updates the button visibility.
    ''' </summary>
    Private Sub LetsPerformASearch(searchPhrase As String, searchByAssetName As Boolean, Optional returnLimit As Integer = 0)
        _currentSearchResults = Me.Search(searchPhrase, searchByAssetName, returnLimit)

        If _currentSearchResults.SearchResultsAreValid Then
            SelectSearchResult(_currentSearchResults)
        End If
        Me.PopulateListViewWithResults(_currentSearchResults.searchResults)

        ToggleNextSearchResultButton()
    End Sub

    ''' <summary>
    ''' Both buttons are hidden when there are no rows; with rows they are shown only in
    ''' startup-load mode, otherwise their visibility is left unchanged.
    ''' </summary>
    Private Sub ToggleNextSearchResultButton()
        If _currentSearchResults.searchResults.Length < 1 Then
            btnNextSearchResult.Visible = False
            btnResetSearch.Visible = False
        Else
            If _loadAssetsOnStartup = True Then
                btnNextSearchResult.Visible = True
                btnResetSearch.Visible = True
            End If
        End If
    End Sub
    Private Function Search(searchText As String, Optional assetNameSearch As Boolean = True, Optional returnLimit As Integer = 0) As SearchResult
        Dim strExpression As String = ""
        Dim output As System.Data.DataRow()
        ' In database mode the query is limited to the active site, or uses "-1" under the
        ' enterprise override, and returnLimit is passed through.
        If _loadAssetsOnStartup = False Then
            Dim siteCode As String = UI.activeselection.site.site_code
            If enterpriseOverride.isIDAEnterpriseOverride(UI.licensing.EnterpriseID) = True Then
                siteCode = "-1"
            End If
            If assetNameSearch Then
                _nodeListDataSet = Me.PdO.getSiteAssetandSegmentByLikeName(searchText, siteCode, returnLimit)
            Else
                _nodeListDataSet = Me.PdO.getSiteAssetByLikeUserAssetID(searchText, siteCode, returnLimit)
            End If
        Else


            If assetNameSearch Then
                strExpression = "user_tag_ident LIKE '%" & Replace(searchText, "'", "''") & "%'"
            Else
                strExpression = "user_tag LIKE '" & Replace(searchText, "'", "''") & "%'"
            End If
        End If
        output = _nodeListDataSet.Tables(0).Select("", strExpression)
        Return New SearchResult(output)
    End Function

    Private Sub SelectSearchResult(searchResult As SearchResult)
        Try
            ' A type of Nothing means there is no current match to select.
            If searchResult.type Is Nothing Then Exit Sub

            Dim accesspath As String
            Dim packagePath As String

            If searchResult.type = "A" Then
                accesspath = General.GetPathForDisplay(Me.PdO, searchResult.parent_site, searchResult.parent_id)

                packagePath = accesspath
                Me.unHighlightListview()
                Me.highlightListviewByPath(searchResult.entity_id, packagePath)

                ' Errors while updating the asset selection are ignored, so the highlight already
                ' applied stays in place.
                Try
                    _assetInterface.updateAssetActiveSelections(searchResult.entity_site, searchResult.entity_id, True, tree_form_type.none, "", "")
                    UI.AssetSelectionNotification()
                Catch
                End Try


                ' The asset summary is refreshed only when that form is open.
                If Not clsFormRef.AssetSummary Is Nothing Then
                    _assetInterface.assetSummary(False, False)
                End If
            Else
                accesspath = General.GetPathForDisplay(Me.PdO, searchResult.parent_site, searchResult.parent_id)
                packagePath = accesspath
                Me.unHighlightListview()
                Me.highlightListviewByPath(searchResult.entity_id, packagePath)

                ' Segments set the active selection fields directly, without the change call used
                ' by the list click path.
                UI.activeSelection.nodeType = "segment"
                UI.activeSelection.segment.segment_uuid = searchResult.entity_id
                UI.activeSelection.segment.segment_site = searchResult.entity_site

            End If

        Catch ex As Exception

            Debug.DisplayError(ex, "Selecting search result")
            MessageBox.Show(MultiLang.Translate("An exception occurred while trying to select a result"),
                            MultiLang.Translate("Selection error"),
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try

    End Sub
    ''' <summary>
    ''' Resets every row to white on black so only the next highlighted row stands out.
    ''' </summary>
    Private Sub unHighlightListview()
        Dim i As Integer
        For i = 0 To ListView1.Items.Count - 1
            ListView1.Items(i).BackColor = Color.White
            ListView1.Items(i).ForeColor = Color.Black
        Next
    End Sub

    ''' <summary>
    ''' Highlights every row whose entity_id equals key, without stopping at the first match.
    ''' </summary>
    Private Sub highlightListviewById(ByVal key As String, ByVal selectedNode As TreeNode)
        Dim i As Integer
        Dim row As System.Data.DataRow
        Dim utilHelper As New Util
        For i = 0 To ListView1.Items.Count - 1
            row = ListView1.Items(i).Tag
            If row.Item("entity_id") = key Then
                ListView1.Items(i).BackColor = Color.LightSteelBlue
                ListView1.Items(i).EnsureVisible()
            End If

        Next
    End Sub
    ''' <summary>
    ''' Stops at the first matching row and writes the tree node's full path into column 2.
    ''' </summary>
    Private Sub highlightListview(ByVal key As String, ByVal selectedNode As TreeNode)
        Dim i As Integer
        Dim utilHelper As New Util
        For i = 0 To ListView1.Items.Count - 1
            If ListView1.Items(i).Tag("entity_id") = key Then
                ListView1.Items(i).SubItems(2).Text = selectedNode.FullPath
                ListView1.Items(i).BackColor = Color.LightSteelBlue
                ListView1.Items(i).EnsureVisible()
                Exit For
            End If
        Next
    End Sub
    Private Sub ListView1_KeyUp(sender As Object, e As KeyEventArgs) Handles ListView1.KeyUp
        selectNodeBySearchListView()
    End Sub
    Private Sub ListView1_Click(sender As Object, e As EventArgs) Handles ListView1.Click
        selectNodeBySearchListView()
        sender.focus()
    End Sub


    ''' <summary>
    ''' entity_id is compared as a string; the first match is highlighted and scrolled into view.
    ''' </summary>
    Private Sub highlightListviewByPath(ByVal key As String, ByVal path As String)
        Dim i As Integer
        For i = 0 To ListView1.Items.Count - 1
            If ListView1.Items(i).Tag("entity_id").ToString = key Then
                Dim packagePath = path
                ' With no path given and column 3 blank, the path is built from the first selected
                ' item's parent_site and parent_id; a filled column is kept, so each row's path is
                ' looked up at most once per list fill.
                If packagePath = "" And ListView1.Items(i).SubItems(3).Text = "" Then
                    packagePath = General.GetPathForDisplay(Me.PdO, ListView1.SelectedItems.Item(0).Tag.item("parent_site"), ListView1.SelectedItems.Item(0).Tag.item("parent_id").ToString)
                End If
                If Not String.IsNullOrEmpty(packagePath) Then ListView1.Items(i).SubItems(3).Text = packagePath
                ListView1.Items(i).BackColor = Color.LightSteelBlue
                ListView1.Items(i).EnsureVisible()
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hides this form; on first use it creates the advanced form, registers it, hands it this form
    ''' and the site details, and initializes it, and later clicks show that same instance.
    ''' </summary>
    Private Sub btnAdvance_Click(sender As Object, e As EventArgs) Handles btnAdvance.Click
        Me.Hide()
        If _frmAdvanceSearch Is Nothing Then
            _frmAdvanceSearch = New FormAdvancedSearch(Me.References)
            UI.addform(_frmAdvanceSearch)

            _frmAdvanceSearch.setSearchRef = Me
            _frmAdvanceSearch.setSiteCode = _siteCodeVal
            _frmAdvanceSearch.setSiteName = _siteNameVal
            _frmAdvanceSearch.setlocation = Me.AssemblyLocation
            _frmAdvanceSearch.forminitialize()
        End If

        _frmAdvanceSearch.Show()
        _frmAdvanceSearch.BringToFront()
        _frmAdvanceSearch.Refresh()
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Skipped when the close began in the child, so the two forms do not close each other
        ' again.
        If _frmAdvanceSearch IsNot Nothing And _clsFromChild = False Then
            _frmAdvanceSearch.CloseFromParent()
            _frmAdvanceSearch = Nothing
        End If
    End Sub

    Public Sub CloseFromChild()
        ' The flag is set before Close so OnClosing does not call back into the child.
        _clsFromChild = True
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub btnResetSearch_Click(sender As Object, e As EventArgs) Handles btnResetSearch.Click
        ' Restores the full list from the last loaded dataset without querying again.
        PopulateListViewWithResults(_nodeListDataSet.Tables(0))

    End Sub


    ''' <summary>
    ''' Enter runs the same search as the button, but without disabling the buttons, changing the
    ''' cursor or reporting an empty result.
    ''' </summary>
    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown

        If e.KeyCode = Keys.Return Or e.KeyCode = Keys.Return Then
            If TextBox1.Text.Trim = "" Then
                Dim message As String
                If userTagRB.Checked Then
                    message = MultiLang.Translate("Please enter a User Asset Id to search for")
                Else
                    message = MultiLang.Translate("Please enter a Segment or Asset name to search for")
                End If
                MessageBox.Show(message, MultiLang.Translate("Empty Search"), MessageBoxButtons.OK)
            Else
                LetsPerformASearch(TextBox1.Text.ToLower, assetNameRB.Checked, _returnLimit)
                updateResultsCount()
                SelectTopRowAndRegainFocus()
            End If
        End If
    End Sub

    Private Sub SelectTopRowAndRegainFocus()
        ' Selects and focuses the top item only when the list has rows.
        If ListView1.Items.Count > 0 Then
            ListView1.TopItem.Selected = True
            ListView1.Focus()
        End If
    End Sub

    Private Sub updateResultsCount()
        ' Shows the number of rows currently in the list, which can be capped by the result limit.
        searchResultsLabel.Text = MultiLang.TranslateFormat("Search Results: {0}", ListView1.Items.Count)
    End Sub
End Class
End Namespace
