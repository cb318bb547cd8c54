' Forwards this test-history form's menu actions to the services that do the work: warning and
' model templates go to the asset interface, a test-location change goes to the data layer and a
' change dialog, and waterfall graphs and synced data go to graph component "2". The handlers
' share form state. `_memberSpreadSender` holds the spread currently selected, `_rightTabAttribs`
' holds the test tab being viewed, and `_viewedTests` holds the inner tab last viewed in each
' section. Bus messages reach `receiveBusMessage` on any thread. They are moved to the UI thread
' and filtered until only the completion of this form's own pending task triggers a graph.
Imports System.Data
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports ZenroLinVB
Imports belmemex.ModuleEnum
Imports belmemex.util
Imports Util
Imports eacDefinitions
Imports belmemexGraphClass
Imports BelteDor
Imports belmemexWebClass
Imports Newtonsoft.Json
Imports System.Configuration

Namespace belmemex.assetmanager
Partial Public Class FormEACTestHistory
    Inherits belmemexForm


    'These are to allow the UI to setup the viewing of the test history based on templates

    'These are to set the interface to the database asset

    Private Sub ViewAssetTemplateWarningSettings()
        Try
            ' Each template action sets the data object and UI references again before its call,
            ' so no action relies on an earlier one having set them.
            _assetInterface.setpdoRef(_pdo)
            _assetInterface.setUiRef(_ui)
            _assetInterface.assignWarningsToAsset(_assetOrgSiteVal, _assetUUIDVal, _asDBSite, _asDBID, _asTypeCode)
            ' Only the asset-level path refreshes the check menus afterwards.
            refreshAssetAndGlobalCheckMenu()

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There was an error in setting Warning Template."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub ViewGlobalTemplateWarningSettings()
        Try

            _assetInterface.setpdoRef(_pdo)
            _assetInterface.setUiRef(_ui)
            ' Unlike the other template calls, this one passes the form itself.
            _assetInterface.templateWarningSettingsAsset(_asDBSite, _asDBID, _asTypeCode, Me, _assetUUIDVal, _assetOrgSiteVal, _assetName)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There was an error in setting Warning Template."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub ViewModelTemplateWarningSettings()
        Try

            _assetInterface.setpdoRef(_pdo)
            _assetInterface.setUiRef(_ui)
            _assetInterface.modelWarningSettingsAsset(False, _assetOrgSiteVal, _assetUUIDVal, _asDBSite, _asDBID, _asTypeCode, _assetName)

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There was an error in setting Model Template."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub ChangeSelectedTestLocation()
        Try
            ' `TestSelectionChanged` clears this reference, so after switching tests the user must
            ' select a column again.
            If _memberSpreadSender Is Nothing Then
                MessageBox.Show(MultiLang.Translate("A selection of data must be made to change the test location"), MultiLang.Translate("Data Not Selected"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                Dim selections As FarPoint.Win.Spread.Model.CellRange() = _memberSpreadSender.ActiveSheet.GetSelections()
                If _memberSpreadSender.ActiveSheet.GetSelections().length = 0 Then
                    MessageBox.Show(MultiLang.Translate("A selection of data must be made to change the test location"), MultiLang.Translate("Data Not Selected"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else

                    ' Only the first selected range is checked, and it must span exactly one
                    ' column, since each column holds one test.
                    If selections(0).ColumnCount = 1 Then
                        Dim cellTestDTTag As String
                        ' Row 0 of each test column carries that test's date-time in its Tag,
                        ' which identifies the test.
                        Dim gmtDTTag As Object = _memberSpreadSender.ActiveSheet.Cells(0, selections(0).Column)
                        cellTestDTTag = gmtDTTag.Tag


                        ' The asset, section and test type come from the active selection, while
                        ' the date comes from the clicked column, and the same tag fills both date
                        ' arguments.
                        Dim dsTestData As DataSet = _pdo.getBelmeMexTestDataDataSet(_ui.activeselection.testHistory.asset_org_site, _ui.activeselection.testHistory.asset_UUID, _ui.activeselection.testHistory.belmemex_as_sect_id, _ui.activeselection.testHistory.test_type_id, cellTestDTTag, cellTestDTTag)
                        Dim _changeTestLocation As New ChangeTestLocation(_ui, dsTestData, cellTestDTTag)
                        _changeTestLocation.OpenChangeForm()
                    Else
                        MessageBox.Show(MultiLang.Translate("You can only select one test at a time to change the test location."), MultiLang.Translate("Too many tests selected"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If
            End If

        Catch ex As Exception
            ' The error is logged with its context before the user sees the generic message.
            DisplayError(ex, "Test Locations Change")
            MessageBox.Show(MultiLang.Translate("An error occurred while changing the test location."), MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub SectionTypeSelectionChanged(sender As TabControl)
        ' `_viewedTests` maps each left-tab index to the inner tab last shown there, as written in
        ' `TestSelectionChanged`, so returning to a section reopens the same test.
        Dim currTab As Integer = _viewedTests(_leftTabControl.SelectedIndex)

        ' The selected section page's first control is its inner tab control, and each inner
        ' page's Tag holds its test attributes.
        Dim _currentTechAttribs As belmemexTechSummaryAttribs = sender.SelectedTab.Controls(0).Controls(currTab).Tag
        _rightTabControl = sender.SelectedTab.Controls(0)

        'This will set these values to get the UpSync and Fetch the baselines.
        _isBaselineCalculated = True

        _firstNumTestsRunOnce = True

        ' The date-time is cleared before the first spread item is selected and the active
        ' selection is set. The test count then restarts at 0, and the attributes are cached for
        ' `DisplayWaterfallGraph` to read.
        resetGmtToNothing()
        selectFirstItemInSpread(_currentTechAttribs)
        setActiveSelection(_currentTechAttribs)
        Me.setCurrentTestTypeCount(_currentTechAttribs, 0)
        _rightTabAttribs = _currentTechAttribs
    End Sub

    Private Sub TestSelectionChanged(sender As Object)
        _isBaselineCalculated = True
        _firstNumTestsRunOnce = True
        ' The spread reference and the drag-and-drop spread are cleared so a selection from the
        ' previous test cannot be acted on.
        _memberSpreadSender = Nothing
        _ui.activeselection.reportitems_dragdrop.Spread = Nothing
        Me.loadInnerTabControl(sender, -1)
        ' The chosen inner tab is recorded under the current section for
        ' `SectionTypeSelectionChanged` to restore.
        _viewedTests(_leftTabControl.SelectedIndex) = _rightTabControl.SelectedIndex

        Dim selectedPage As TabPage = sender.TabPages(sender.SelectedIndex)
        Dim techattrib As belmemexTechSummaryAttribs = selectedPage.Tag
        ScrollFirstColumnIntoView(techattrib, selectedPage)
    End Sub

    Private Class ColumnTag
        Public TestDateTime As String
    End Class
    ''' <summary>
    ''' The selected columns are collected and their count is checked before their row-0 date tags
    ''' are read. For example, selecting columns 3 and 5 yields those two columns' tags in selection
    ''' order.
    ''' </summary>
    Private Sub DisplayWaterfallGraph()
        Try

            Dim intColumn As Integer
            Dim ColumnIndexList As List(Of Integer) = GetIndicesOfSelectedColumns()

            If Not IsValidWaterfallTestSelectionCount(ColumnIndexList.Count) Then Exit Sub

            'The array.
            Dim TestDatesList As New List(Of String)
            ' Type 12 tests get an extra check on the dates before the graph is requested.
            For Each intColumn In ColumnIndexList
                TestDatesList.Add(_memberSpreadSender.ActiveSheet.Cells(0, intColumn).Tag)
            Next

            'Validate for inrush prior to loading chart.
            'Note: a modified flow could more likely acheive this config, making this a little convoluted.. which is fine for now
            If _rightTabAttribs.test_type_ID = 12 Then
                'minimum amount of tests met for this test
                If Not IsValidInrushTestSelection(TestDatesList, ColumnIndexList.Count) Then Exit Sub

            End If

            ' The test identity is packed from the form's asset fields and the cached tab
            ' attributes, then passed to component "2".
            Dim graphArgs As New DataGraphArgs
            graphArgs.SelectedDates = TestDatesList
            graphArgs.AssetOrgSite = _assetOrgSiteVal
            graphArgs.AssetUUID = _assetUUIDVal
            graphArgs.AssetSectionId = _rightTabAttribs.belmemex_as_sect_id
            graphArgs.TestTypeId = _rightTabAttribs.test_type_id

            'Run.. general
            References.GetComponentRef("2").methodinterface("displaywaterfallgraph", graphArgs)

        Catch ex As Exception
            ' The error is reported with an empty context string.
            DisplayError(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' This is a value type, so each property is set on the local copy before that copy is handed
    ''' to the component.
    ''' </summary>
    Private Structure DataGraphArgs
        Public Property AssetOrgSite As String
        Public Property AssetUUID As String
        Public Property AssetSectionId As Integer
        Public Property TestTypeId As Integer
        Public Property SelectedDates As List(Of String)
    End Structure


    ''' <summary>
    ''' These four handlers only switch the cursor while the pointer is over the MCE and EMAX
    ''' buttons.
    ''' </summary>
    Private Sub btnMCE_MouseEnter(sender As Object, e As EventArgs)
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub btnMCE_MouseLeave(sender As Object, e As EventArgs)
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub btnEMAX_MouseEnter(sender As Object, e As EventArgs)
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub btnEMAX_MouseLeave(sender As Object, e As EventArgs)
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Calls from other threads are re-sent through `Invoke` to the UI thread. Messages are dropped
    ''' if the form is disposed or not yet initialised, if the text contains "syncStatus", or if
    ''' this agent sent them. They are also dropped if they target another agent or carry a task ID
    ''' other than `_currentTaskID`.
    ''' </summary>
    Public Sub receiveBusMessage(ByVal bus_message As String, ByRef response_message As String)
        Try
            If Me.IsDisposed Then
                Return
            End If
            If Not _formInitialized Then Return
            If Me.InvokeRequired Then
                Me.Invoke(New receiveBusMessageDelegate(AddressOf receiveBusMessage), bus_message, response_message)
            Else


                Dim beiTemp As New bodInterface(bus_message)
                Dim sourceID As String = beiTemp.getSenderID
                Dim destID As String = beiTemp.getReceiverID

                ' This is a plain substring test on the raw message, so the word anywhere in it is
                ' enough to discard the message.
                If bus_message.Contains("syncStatus") Then Exit Sub

                ' Check sender ID to see if this is the sender
                If sourceID = UI.activeSelection.Agent.agent_uuid Then Exit Sub

                Dim processExecuted As Boolean = False

                ' The task ID is compared as text against the pending task's ID.
                If beiTemp.getTaskID.ToString = _currentTaskID Then
                    processExecuted = True
                End If

                ' Check destination ID to see if this machine should execute the command
                If destID <> UI.activeSelection.Agent.agent_uuid Then Exit Sub
                If Not processExecuted Then Exit Sub


                If bus_message.Contains("syncRetrievedData") Then
                    _testUpsynced = True
                    ' `_testUpsynced` is set on every matching message, but the `_finishedTask`
                    ' guard lets only the first one stop the timer and draw the graph.
                    If _finishedTask Then Exit Sub
                    _finishedTask = True
                    ' Stopping the timer keeps the task-completion check from firing after the
                    ' data has arrived.
                    _timerCheckTaskCompleted.Stop()

                    UI.activeSelection.segment.receivedCurrentTask = True

                    Dim compRef As Object = UI.getComponentRef("2")
                    ' The graph is drawn for the segment's EAM identifier and the active test's
                    ' date-time.
                    compRef.graphFromEAM_ATD(UI.activeSelection.segment.eamuuid.ToString, UI.activeselection.testhistory.gmt_date_time, References)

                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The signature matches `receiveBusMessage` so `Invoke` can re-enter it on the UI thread.
    ''' </summary>
    Delegate Sub receiveBusMessageDelegate(ByVal bus_message As String, ByRef response_message As String)

End Class
End Namespace
