' Drives the bottom button panel of the simplified interface. It docks a SimplifiedControlPanel
' into a parent control and opens screens through late-bound calls on named UI components
' (AssetManager, Messaging, Diagnostic), then sets which panel buttons apply to the screen just
' opened. Forms can add their own buttons under their hash code, and a snapshot of the button
' states can be stored per form so that closing the top form restores the next form's panel. Each
' Open method is wrapped in the data-retrieval started and finished events, a started event also
' shows a progress dialog on a separate thread, and a shared _loading flag makes an Open call that
' finds it set return early.
Imports belmemex.util
Imports belmemex.util.events.DataAccessEvents
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
''' <summary>
'''  This controller class handles the menu interface for the Simplified interface
''' </summary>
Public Class SimplifiedMenuController
    ''' <summary>
    ''' Created by the constructor and handed this controller; every button change in this class
    ''' goes through it.
    ''' </summary>
    Private _simplifiedControlPanel As SimplifiedControlPanel
    Private _refs As ReferenceObjects
    ''' <summary>
    ''' Extra buttons added by forms, grouped under the hash code of the owning form so that
    ''' RemoveAdditionalButtons can take one form's buttons off the panel when it closes.
    ''' </summary>
    Private _buttonOwners As New Dictionary(Of Integer, List(Of Button))
    Private _additionalButtons As New List(Of Button)
    ''' <summary>
    ''' Snapshots of the six main buttons' state per form hash code, written by
    ''' SaveCurrentEnabledState, read back by PerformPanelRefresh and dropped in
    ''' PerformPanelCleanup.
    ''' </summary>
    Private _mainButtonEnabledState As New Dictionary(Of Integer, SimpleControlPanelButtonsState)
    ''' <summary>
    ''' Set while an Open method is working; each Open method checks it after raising the started
    ''' event, and its Finally block clears it again.
    ''' </summary>
    Private _loading As Boolean = False

    ''' <summary>
    ''' A null refs is rejected up front, since nearly every member here reads _refs.UI or
    ''' _refs.Pdo.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects)
        If refs IsNot Nothing Then
            _refs = refs
        Else
            Throw New ArgumentNullException("Refs cannot be null")
        End If

        _simplifiedControlPanel = New SimplifiedControlPanel(Me)
        ' These handlers react to the events raised by this class's own Open methods, so each
        ' RaiseDataRetrievalStarted below also opens a progress window through
        ' DataRetrievalStarted_Handler.
        AddHandler DataRetrievalStarted, AddressOf DataRetrievalStarted_Handler
        AddHandler DataRetrievalFinished, AddressOf DataRetrievalFinished_Handler

    End Sub


    ''' <summary>
    ''' Docking is set before the panel is added, so the parent lays it out along its lower edge; a
    ''' failure is reported and not rethrown.
    ''' </summary>
    Public Sub LoadSimplifiedInterfaceControlPanel(ByRef parent As Control)
        Try
            _simplifiedControlPanel.Dock = DockStyle.Bottom
            parent.Controls.Add(_simplifiedControlPanel)
        Catch ex As Exception
            Debug.DisplayError(ex, "Failed to add the control panel in the simple interface")
        End Try
    End Sub


    ''' <summary>
    ''' Asks the data layer for the latest tests of the selected asset and opens the test history
    ''' for the one with the most recent event time, or the plain history view when the asset has
    ''' none.
    ''' </summary>
    Public Sub OpenTestHistory()
        Try
            RaiseDataRetrievalStarted(New Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs("Loading Test History..."))
            If _loading Then
                Exit Sub
            End If
            _loading = True

            Dim dbSuccess As DataSet
            Dim MaxGmt As DateTime
            Dim GmtEvent As DateTime
            Dim MaxRow As DataRow = Nothing
            Dim t As DataTable
            Dim entity As Object
            ' The query is keyed by the site and UUID of the active asset, so an active selection
            ' with an asset is required; if it is missing, the exception lands in the Catch below.
            dbSuccess = _refs.Pdo.getLatestTestsByAssetList(_refs.UI.activeselection.asset.asset_org_site, _refs.UI.activeselection.asset.asset_UUID)

            t = dbSuccess.Tables("q_belmemex_latest_tests_by_asset_id")
            entity = _refs.UI.getComponentRef("AssetManager")


            ' An empty result still opens the history screen, only without a test type or section
            ' to focus on.
            If t.Rows.Count = 0 Then
                entity.methodinterface("showTestHistory")
            Else
                ' Linear scan for the newest row: start with the first row, then replace it
                ' whenever a row's MaxOfgmt_event parses to a later time. With three rows where
                ' the second is newest, MaxRow ends as the second row; on a tie the earlier row
                ' stays because the comparison is strict.
                MaxRow = t.Select()(0)
                MaxGmt = DateTime.Parse(MaxRow.Item("MaxOfgmt_event"))

                For Each row As DataRow In t.Select()
                    GmtEvent = DateTime.Parse(row.Item("MaxOfgmt_event"))
                    If GmtEvent > MaxGmt Then
                        MaxRow = row
                        MaxGmt = GmtEvent
                    End If

                Next

                ' Carries the asset identity from the active selection plus the tech class, test
                ' type and section of the newest row, so the history opens on that test.
                Dim t_param As New methodInterfaceObjects.showTestHistoryByTestTypeAndSectionInterface
                t_param.AssetOrgSite = _refs.UI.activeselection.asset.asset_org_site
                t_param.AssetUUID = _refs.UI.activeselection.asset.asset_UUID
                t_param.as_db_site = _refs.UI.activeselection.asset.as_db_site
                t_param.as_db_id = _refs.UI.activeselection.asset.as_db_id
                t_param.as_Type_Code = _refs.UI.activeselection.asset.as_type_code
                t_param.AssetName = _refs.UI.activeselection.asset.name
                t_param.techTypeId = MaxRow.Item("belmemex_tech_class_id")
                t_param.test_type_id = MaxRow.Item("test_type_id")
                t_param.belmemex_as_sect_id = MaxRow.Item("belmemex_as_sect_id")
                Dim testParams As Object = {
                 _refs.UI.activeselection.asset.asset_org_site,
                _refs.UI.activeselection.asset.asset_UUID,
                _refs.UI.activeselection.asset.as_db_site,
                  _refs.UI.activeselection.asset.as_db_id,
                 _refs.UI.activeselection.asset.as_type_code,
                _refs.UI.activeselection.asset.name,
                                 MaxRow.Item("belmemex_tech_class_id"),
                MaxRow.Item("test_type_id"),
                 MaxRow.Item("belmemex_as_sect_id")}
                entity.methodinterface("showTestHistoryByTestTypeInterface", t_param)
            End If
            ' OpenFaultZones applies the same set of values as this screen.
            Dim buttonState = New SimpleControlPanelButtonsState(True)
            With buttonState
                .ComposeNote.SetValues(True, True)
                .GoBack.SetValues(True, True)
                .TestSelection.SetValues(False, False)
                .FaultZone.SetValues(True, False)
                .TestHistory.SetValues(True, False)
                .MessageCenter.SetValues(True, True)
            End With
            _simplifiedControlPanel.SetButtonEnabledState(buttonState)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        Finally
            ' The Finally block runs on every path, including the early Exit Sub and a caught
            ' exception, so the finished event follows the started one each time.
            RaiseDataRetrievalFinished(New Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs("Test history loaded."))
            _loading = False

        End Try
    End Sub


    ''' <summary>
    ''' Opens the tests that are appropriate for the selected node.
    ''' </summary>
    ''' <returns>returns 'true' if it can successfully open the test page and false if we aren't on an asset node.</returns>
    Public Function OpenAssetTestScreen() As Boolean
        ' Return False inside the Try still runs the Finally block, so the finished event is
        ' raised and _loading cleared on that path too; after a caught exception the function
        ' falls through to Return True.
        Try
            RaiseDataRetrievalStarted(New Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs("Loading Testing screen..."))
            If _loading Then
                Return False
            End If
            _loading = True

            Dim p
            p = _refs.UI.activeselection.asset

            ' The node type is compared case-insensitively, then written back in lower case before
            ' AssetManager's simpleTestSelection runs.
            If _refs.UI.activeselection.nodeType.tolower.Equals("asset") Then
                _refs.UI.activeSelection.nodeType = "asset"
                _refs.UI.executemethod("simpleTestSelection", "AssetManager")
            Else
                Return False
            End If

            ' Unlike the history and fault zone screens, fault zone and test history both get
            ' True, True here, while test selection is turned off.
            Dim buttonState As New SimpleControlPanelButtonsState(True)
            With buttonState
                .ComposeNote.SetValues(True, True)
                .GoBack.SetValues(True, True)
                .TestSelection.SetValues(False, False)
                .FaultZone.SetValues(True, True)
                .TestHistory.SetValues(True, True)
                .MessageCenter.SetValues(True, True)
            End With
            _simplifiedControlPanel.SetButtonEnabledState(buttonState)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        Finally
            RaiseDataRetrievalFinished(New Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs("Test Screen complete."))
            _loading = False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Hands off to the Messaging component's composeGeneralMessage. Unlike the other Open methods,
    ''' it leaves the button states unchanged and reports a failure to the user with a translated
    ''' message box as well as the debug report.
    ''' </summary>
    Public Sub OpenComposeMessage()
        Try
            RaiseDataRetrievalStarted(New Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs("Opening panel to compose a message..."))
            If _loading Then
                Exit Sub
            End If

            _loading = True
            ' Ensure that we don't overlay this dialog multiple times
            Dim messaging = _refs.UI.getComponentRef("Messaging")
            messaging.methodInterface("composeGeneralMessage", Nothing)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to open the Compose message window"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Debug.DisplayError(ex, "")
        Finally
            RaiseDataRetrievalFinished(New Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs("Compose message completed."))
            _loading = False

        End Try
    End Sub

    ''' <summary>
    ''' Opens the Messaging startup view and sets the panel through this class's
    ''' SetButtonEnabledState, which forwards to the panel; GoBack is not set here, so it keeps
    ''' whatever the state object's constructor gives it.
    ''' </summary>
    Public Sub OpenMessageCenter()
        Try
            RaiseDataRetrievalStarted(New Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs("Opening Message Center..."))
            If _loading Then
                Exit Sub
            End If

            _loading = True

            Dim messaging = _refs.UI.getComponentRef("Messaging")
            messaging.methodInterface("showMessageStartup", Nothing)

            Dim buttonState = New SimpleControlPanelButtonsState(True)
            With buttonState
                .ComposeNote.SetValues(True, True)
                .TestHistory.SetValues(True, False)
                .MessageCenter.SetValues(True, False)
                .TestSelection.SetValues(False, False)
                .FaultZone.SetValues(True, False)
            End With
            Me.SetButtonEnabledState(buttonState)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        Finally
            RaiseDataRetrievalFinished(New Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs("Message Center opened."))
            _loading = False

        End Try
    End Sub

    ''' <summary>
    ''' Asks the Diagnostic component for the fault zones of the active selection; the panel changes
    ''' only when that call returns something, so a Nothing result leaves the buttons as they were.
    ''' </summary>
    Public Sub OpenFaultZones()
        Try
            RaiseDataRetrievalStarted(New Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs("Calculating FaultZones..."))
            If _loading Then
                Exit Sub
            End If

            _loading = True

            Dim diagnostic = _refs.UI.getComponentRef("Diagnostic")
            If diagnostic.methodInterface("ShowFaultZonesByActiveSelection", Nothing) IsNot Nothing Then
                Dim buttonState = New SimpleControlPanelButtonsState(True)
                With buttonState
                    .ComposeNote.SetValues(True, True)
                    .GoBack.SetValues(True, True)
                    .TestSelection.SetValues(False, False)
                    .FaultZone.SetValues(True, False)
                    .TestHistory.SetValues(True, False)
                    .MessageCenter.SetValues(True, True)
                End With

                SetButtonEnabledState(buttonState)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        Finally
            RaiseDataRetrievalFinished(New Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs("Loaded FaultZones."))
            ' Besides clearing _loading, the Finally block sets _refs.UI.Enabled to True on every
            ' path.
            _refs.UI.Enabled = True
            _loading = False
        End Try
    End Sub

    ''' <summary>
    ''' Delegates straight to the UI's CloseMainApp.
    ''' </summary>
    Public Sub CloseMceGold()
        _refs.UI.CloseMainApp()
    End Sub

    ''' <summary>
    ''' There is no Try here, so an exception from CloseTheTopForm propagates and the finished event
    ''' is skipped.
    ''' </summary>
    Public Sub CloseTheTopForm()
        RaiseDataRetrievalStarted(New Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs("Going Back..."))
        _refs.UI.openformdata.CloseTheTopForm()
        RaiseDataRetrievalFinished(New Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs("Closing this view..."))
    End Sub


    ''' <summary>
    ''' Delete any additional buttons then reset controls for the topmost form
    ''' </summary>
    ''' <param name="hashcode"></param>

    Public Sub PerformPanelCleanup(hashcode As Integer)
        ' If we have more than one form open, display the back button
        Dim currentFormCount As Integer = _refs.UI.openformdata.CurrentFormCount
        Debug.WriteLine(String.Format("PerformPanelCleanup: currentFormCount: {0}", currentFormCount))

        If currentFormCount > 1 Then
            _simplifiedControlPanel.DisplayBackButton()
        Else
            Debug.WriteLine(String.Format("activeselection.asset.asset_UUID is: {0}", _refs.UI.activeselection.asset.asset_UUID))
            ' With a single form open, Back is hidden and the main buttons shown only when
            ' asset_UUID compares unequal to Nothing; otherwise their visibility is left as it is.
            If _refs.UI.activeselection.asset.asset_UUID <> Nothing Then
                _simplifiedControlPanel.HideBackButton()
                _simplifiedControlPanel.ShowButtons()
            End If
        End If

        ' Always show these buttons
        _simplifiedControlPanel.ShowAuxButtons()

        ' Order matters: the closing form's extra buttons come off first, then the panel takes the
        ' saved state of whatever form is now on top, and only then is the closing form's snapshot
        ' removed. If the new top form has no snapshot, the buttons keep their current state.
        RemoveAdditionalButtons(hashcode)
        PerformPanelRefresh(CurrentFormHashCode())

        Try
            If _mainButtonEnabledState.ContainsKey(hashcode) Then
                _mainButtonEnabledState.Remove(hashcode)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The top form's hash code comes from openformdata and is the same key used in both
    ''' dictionaries.
    ''' </summary>
    Private Function CurrentFormHashCode() As Integer
        Return _refs.UI.openformdata.GetTopFormsHashCode()
    End Function


    Public Sub SaveCurrentEnabledState(formHash As Integer)
        ' A hash code of 0 is never stored, so a caller passing 0 saves nothing.
        If formHash = 0 Then
            Exit Sub
        End If

        ' Captures the panel as it is now and adds or overwrites the entry, so saving twice for
        ' one form keeps only the latest snapshot.
        Dim currentEnabledState = Me.GetCurrentEnabledState()
        If Not _mainButtonEnabledState.ContainsKey(formHash) Then
            _mainButtonEnabledState.Add(formHash, currentEnabledState)
        Else
            _mainButtonEnabledState(formHash) = currentEnabledState
        End If

    End Sub


    ''' <summary>
    ''' Returns Nothing for a form with no snapshot, which PerformPanelRefresh treats as leaving the
    ''' panel unchanged.
    ''' </summary>
    Private Function GetFormsButtonEnabledState(formHash As Integer) As SimpleControlPanelButtonsState
        If _mainButtonEnabledState.ContainsKey(formHash) Then
            Return _mainButtonEnabledState(formHash)
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Get the button enabled state
    ''' </summary>
    ''' <returns>A constructed ButtonEnableState</returns>
    Private Function GetCurrentEnabledState() As SimpleControlPanelButtonsState
        ' Reads Enabled and Visible from each of the six panel buttons. The mapping pairs btnNotes
        ' with MessageCenter, btnData with TestHistory and btnTest with TestSelection, so a
        ' restored snapshot lands on the same buttons.
        Dim buttonState As New SimpleControlPanelButtonsState(True)
        With buttonState
            .ComposeNote.Enabled = _simplifiedControlPanel.btnComposeMessage.Enabled
            .ComposeNote.Visible = _simplifiedControlPanel.btnComposeMessage.Visible
            .FaultZone.Enabled = _simplifiedControlPanel.btnFaultZone.Enabled
            .FaultZone.Visible = _simplifiedControlPanel.btnFaultZone.Visible
            .GoBack.Enabled = _simplifiedControlPanel.btnGoBack.Enabled
            .GoBack.Visible = _simplifiedControlPanel.btnGoBack.Visible
            .MessageCenter.Enabled = _simplifiedControlPanel.btnNotes.Enabled
            .MessageCenter.Visible = _simplifiedControlPanel.btnNotes.Visible
            .TestHistory.Enabled = _simplifiedControlPanel.btnData.Enabled
            .TestHistory.Visible = _simplifiedControlPanel.btnData.Visible
            .TestSelection.Enabled = _simplifiedControlPanel.btnTest.Enabled
            .TestSelection.Visible = _simplifiedControlPanel.btnTest.Visible
        End With

        Return buttonState
    End Function


    Public Sub DisplayBackButton()
        Debug.WriteLine("Display the back button")
        _simplifiedControlPanel.DisplayBackButton()
    End Sub

    Public Sub HideBackButton()
        Debug.WriteLine("Hide the back button")
        _simplifiedControlPanel.HideBackButton()
    End Sub


    ''' <summary>
    ''' Restores the saved state of the given form, if there is one, through PerformPanelRefresh.
    ''' </summary>
    Public Sub ShowFormOwnedButtons(formHashCode As Integer)
        PerformPanelRefresh(formHashCode)
    End Sub


    Private Sub PerformPanelRefresh(formHashCode As Integer)
        Try
            Dim buttonState = GetFormsButtonEnabledState(formHashCode)
            If buttonState IsNot Nothing Then
                Me.SetButtonEnabledState(buttonState)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' If we are further down a navigation path, don't allow us to go all the way back
    ''' </summary>
    ''' <returns></returns>
    Public Function ShouldGoBackBeDisplayed() As Boolean
        ' True only when more than one form is open, the same count check PerformPanelCleanup uses
        ' for the back button.
        If _refs.UI.openformdata.CurrentFormCount > 1 Then
            Return True
        End If
        Return False
    End Function


    Public Sub SetButtonEnabledState(buttonStates As SimpleControlPanelButtonsState)
        _simplifiedControlPanel.SetButtonEnabledState(buttonStates)
    End Sub

    ''' <summary>
    ''' Records the button under its form's hash code, creating the list on that form's first
    ''' button, before putting it on the panel.
    ''' </summary>
    Public Sub AddButtonToPanel(ByRef buttonToAdd As Button, formHashCode As Integer)

        If _buttonOwners.ContainsKey(formHashCode) Then
            _buttonOwners(formHashCode).Add(buttonToAdd)
        Else
            _buttonOwners.Add(formHashCode, New List(Of Button))
            _buttonOwners.Item(formHashCode).Add(buttonToAdd)
        End If
        _simplifiedControlPanel.AddButton(buttonToAdd)
    End Sub

    ''' <summary>
    ''' A hash code with no recorded buttons does nothing; Nothing entries in the list are passed
    ''' over.
    ''' </summary>
    Private Sub RemoveAdditionalButtons(hashcode As Integer)
        If _buttonOwners.ContainsKey(hashcode) Then
            For Each ownedButton As Button In _buttonOwners(hashcode)
                If ownedButton IsNot Nothing Then
                    _simplifiedControlPanel.RemoveButton(ownedButton)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' When the tag is a SimplifiedButtonTag, it records the chosen icon and copies the button's
    ''' current text as its tooltip; the image is applied to the button either way.
    ''' </summary>
    Public Sub ChangeIcon(ByRef button As Button, icon As SimplifiedIconSelection)
        If TypeOf button.Tag Is SimplifiedButtonTag Then
            Dim tag = DirectCast(button.Tag, SimplifiedButtonTag)
            tag.SelectedIcon = icon
            tag.ToolTipText = button.Text
        End If
        _simplifiedControlPanel.AddImageToButton(button, icon)
    End Sub

    ''' <summary>
    ''' Each started event starts a new thread that shows a modal progress window, so the raising
    ''' thread goes on without waiting; the event args become the thread's parameter.
    ''' </summary>
    Private Sub DataRetrievalStarted_Handler(sender As Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs)
        Dim th As Threading.Thread = New Threading.Thread(AddressOf OpenProgressWindow)
        th.Start(sender)
    End Sub

    Private Sub DataRetrievalFinished_Handler(sender As Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs)
    End Sub

    ''' <summary>
    ''' Runs on the thread started above. ShowDialog blocks only this thread until the window
    ''' closes, and the Catch keeps an exception from escaping the thread, which in .NET would end
    ''' the process.
    ''' </summary>
    Private Sub OpenProgressWindow(params)
        Try
            Dim doingWork As New DoingWork
            doingWork.FormInitialize(params)
            doingWork.ShowDialog()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Location of the assembly behind the UI component, as reported by _refs.UI.
    ''' </summary>
    Public ReadOnly Property RootLocation() As String
        Get
            Return _refs.UI.getComponentAssemblyLocation("UI")
        End Get
    End Property

End Class
