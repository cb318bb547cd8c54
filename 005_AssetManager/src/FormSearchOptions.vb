' Shows an options dialog for search behaviour, default site, database detach, test messages, site
' visibility, temperature units and the default save location, and writes the choices back into
' preference rows. The caller builds the form, passes a controller to SetController and then calls
' SetupSites. The Set…Values methods then load the controls from the preference rows. SetupSites
' must run before SetPreferenceValues so that the default site can be found in the list. On Save,
' the rows are changed in place, the controller is asked to persist them, and the form closes only
' if that succeeded.
Imports AssetManager.belmemex.assetmanager.simplified
Imports belmemex.util
Imports belmemex.util.preferences
Public Class FormSearchOptions
    Inherits BelmemexForm

    Private _controller As SearchOptionsController

    Public Sub New(ByRef referenceObject As ReferenceObjects)
        MyBase.New(referenceObject, True)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim IsWorkstation As Boolean = References.UI.IsWorkstationInstalled

        ' The workstation tab can be used only when the workstation is installed; otherwise the
        ' label explaining why is shown instead.
        TabPage2.Enabled = IsWorkstation
        lblWorkStationSettings.Visible = Not IsWorkstation

        ' Starts on the first result count so the box is never empty before the search preferences
        ' are loaded.
        cbResultsCount.SelectedIndex = 0

        CenterToParent()
    End Sub

    Public Sub SetupSites()
        ' Uses _controller, so SetController must already have been called.
        Dim siteList = _controller.GetSiteList

        For Each site As Object In siteList
            cbSiteList.Items.Add(site)
        Next
        ' Selecting index 0 in an empty combo box throws ArgumentOutOfRangeException, so at least
        ' one site is expected here.
        cbSiteList.SelectedIndex = 0

    End Sub
    Public Sub SetController(ByRef controller As SearchOptionsController)
        _controller = controller
    End Sub

    Public Sub SetPreferenceValues(ByVal prefs As SystemPreferencesDS.StationTesterRow)
        With prefs
            ' The "Both" option stands for both flags being equal. True/True and False/False both
            ' check rbBoth, and SavePreferences then writes both flags as True.
            rbAssetId.Checked = .IdPartialSearch
            rbAssetName.Checked = .NamePartialSearch

            If (.NamePartialSearch = True And .IdPartialSearch = True) Then
                rbBoth.Checked = True
            End If

            If (.NamePartialSearch = False And .IdPartialSearch = False) Then
                rbBoth.Checked = True
            End If

            ' Each non-matching site clears the selection and a matching one selects it and stops
            ' the loop. If no site code equals DefaultSiteCode, nothing ends up selected.
            For Each item In cbSiteList.Items
                Dim site As SiteInfo = item
                If site.SiteCode = .DefaultSiteCode Then
                    cbSiteList.SelectedItem = site
                    Exit For
                Else
                    cbSiteList.SelectedItem = Nothing
                End If
            Next

            ' The checkbox is stored in inverted form: "limit to exact" checked means
            ' AllowPartialSearch is False.
            cbLimitToExact.Checked = Not (.AllowPartialSearch)
            ' Mirrors cbLimitResults_CheckedChanged, so the count controls match the checkbox even
            ' if its state was set before this call.
            cbResultsCount.Enabled = cbLimitResults.Checked

            lblResultsNumber.Enabled = cbLimitResults.Checked

            lblResultsNumber.Enabled = cbLimitResults.Checked

            lblResultsNumber.Enabled = cbLimitResults.Checked

            lblResultsDescription.Enabled = cbLimitResults.Checked
            cbOnScreenKeyboard.Checked = .DisplayOnScreenKeyboard
        End With

    End Sub

    Public Sub SetSystemPrefenceValues(ByVal prefs As SystemPreferencesDS.SystemPrefsRow)
        With prefs
            ' A stored value that matches no case leaves the radio buttons as they were in the
            ' designer. The same holds for each Select below.
            Select Case (.DetachDatabaseOnCloseOptions)
                Case DetachDatabaseOnCloseOptions.AlwaysDetach
                    rbAlwaysDetach.Checked = True

                Case DetachDatabaseOnCloseOptions.NeverDetach
                    rbNeverDetach.Checked = True

                Case DetachDatabaseOnCloseOptions.PromptOnDetach

                    rbAlwaysPrompt.Checked = True
            End Select

            Select Case .CreateMessageAfterSaveTest

                Case Is = CreateMessageAfterTestDataOptions.CreateMessageAfterTestAlways
                    rbAlwaysPromptTestMessage.Checked = True

                Case Is = CreateMessageAfterTestDataOptions.CreateMessageAfterTestNever
                    rbNeverPromptTestMessage.Checked = True

            End Select

            Select Case .ShowAllSites
                Case Is = ShowAllSitesDataOptions.HideAllSites
                    rbHideAllSites.Checked = True

                Case Is = ShowAllSitesDataOptions.ShowAllSites
                    rbShowAllSites.Checked = True
            End Select

            ' Int rounds down before the conversion, so a stored 1.7 is compared as 1.
            Select Case CInt(Int(.SpecialTempDisplay))
                Case Is = TempDisplayDataOptions.Celsius
                    rbCelsius.Checked = True

                Case Is = TempDisplayDataOptions.Fahrenheit
                    rbFahrenheit.Checked = True
            End Select

        End With

    End Sub
    Public Sub SetAgentSystemPrefenceValues(ByVal prefs As AgentPreferences.SystemRow)
        With prefs
            tboxDefaultSaveLocation.Text = prefs.DefaultSaveLocation
        End With

    End Sub
    Public Sub SetSearchPreferenceValues(ByVal prefs As AgentPreferences.SearchOptionsRow)
        With prefs
            cbLimitResults.Checked = .LimitResults
            ' With LimitResults True and ResultLimit 0, the checkbox is cleared again and the
            ' first count is selected. With LimitResults False, the stored limit is not shown.
            If .LimitResults Then
                cbResultsCount.Text = CStr(.ResultLimit)
                If .ResultLimit > 0 Then

                    cbLimitResults.Checked = True
                    ' SelectedItem is matched by equality against the list items, so it takes
                    ' effect only if the list holds an item equal to this value.
                    cbResultsCount.SelectedItem = prefs.ResultLimit
                Else
                    cbLimitResults.Checked = False
                    cbResultsCount.SelectedItem = cbResultsCount.Items(0)
                End If

            End If
        End With

    End Sub

    ''' <summary>
    ''' Radio buttons are tested in order and the first checked one wins. If none is checked, the
    ''' function ends without Return and yields the enum's default value, 0. The three functions
    ''' below work the same way.
    ''' </summary>
    Private Function GetSelectedDetachOptionValue() As DetachDatabaseOnCloseOptions

        If rbAlwaysDetach.Checked Then
            Return DetachDatabaseOnCloseOptions.AlwaysDetach
        End If

        If rbNeverDetach.Checked Then
            Return DetachDatabaseOnCloseOptions.NeverDetach
        End If

        If rbAlwaysPrompt.Checked Then
            Return DetachDatabaseOnCloseOptions.PromptOnDetach
        End If


    End Function

    Private Function GetSelectedTestMessageOptionValue() As CreateMessageAfterTestDataOptions

        If rbAlwaysPromptTestMessage.Checked Then
            Return CreateMessageAfterTestDataOptions.CreateMessageAfterTestAlways
        End If

        If rbNeverPromptTestMessage.Checked Then
            Return CreateMessageAfterTestDataOptions.CreateMessageAfterTestNever
        End If

    End Function

    Private Function GetSelectedShowAllSitesOptionValue() As ShowAllSitesDataOptions

        If rbHideAllSites.Checked Then
            Return ShowAllSitesDataOptions.HideAllSites
        End If

        If rbShowAllSites.Checked Then
            Return ShowAllSitesDataOptions.ShowAllSites
        End If

    End Function

    Private Function GetTempDisplayOptionValue() As TempDisplayDataOptions

        If rbCelsius.Checked Then
            Return TempDisplayDataOptions.Celsius
        End If
        If rbFahrenheit.Checked Then
            Return TempDisplayDataOptions.Fahrenheit
        End If

    End Function
    ''' <summary>
    ''' Writes the choices back into the program's preferences (station tester and system rows of the
    ''' system preferences, the agent's search and system rows) and saves them through the main window.
    ''' False when saving failed (the user is told).
    ''' </summary>
    Private Function SavePreferences() As Boolean
        Try
            Dim system_preferences As SystemPreferencesDS = UI.SystemPreferences()
            With system_preferences.StationTester(0)
                ' rbBoth turns on both partial-search flags; rbAssetId or rbAssetName turns on
                ' only its own flag.
                .IdPartialSearch = rbAssetId.Checked OrElse rbBoth.Checked
                .NamePartialSearch = rbAssetName.Checked OrElse rbBoth.Checked
                ' With no site selected, the stored default site code is kept unchanged.
                If cbSiteList.SelectedItem IsNot Nothing Then .DefaultSiteCode = CType(cbSiteList.SelectedItem, SiteInfo).SiteCode
                .AllowPartialSearch = Not cbLimitToExact.Checked
                .DisplayOnScreenKeyboard = cbOnScreenKeyboard.Checked
            End With
            With system_preferences.SystemPrefs(0)
                .DetachDatabaseOnCloseOptions = GetSelectedDetachOptionValue()
                .CreateMessageAfterSaveTest = GetSelectedTestMessageOptionValue()
                .ShowAllSites = GetSelectedShowAllSitesOptionValue()
                .SpecialTempDisplay = GetTempDisplayOptionValue()
            End With
            Dim agent_preferences As AgentPreferences = UI.AgentPreferences()
            agent_preferences.System(0).DefaultSaveLocation = tboxDefaultSaveLocation.Text
            With agent_preferences.SearchOptions(0)
                .LimitResults = cbLimitResults.Checked
                Dim limit As Integer
                ' Text that is not a whole number, for example an empty box, leaves the stored
                ' ResultLimit as it was.
                If Integer.TryParse(cbResultsCount.Text, limit) Then .ResultLimit = limit
            End With
            ' The rows above were changed in place, so the controller only has to persist them.
            _controller.SavePreferences()
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "SavePreferences")
            MessageBox.Show(MultiLang.Translate("The preferences could not be saved."), MultiLang.Translate("Preferences"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' The dialog stays open after a failed save so the user can change the values and try
        ' again.
        If SavePreferences() = True Then
            Close()
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Greys out the count and its labels while results are not limited; the value stays and is
    ''' still saved.
    ''' </summary>
    Private Sub cbLimitResults_CheckedChanged(sender As Object, e As EventArgs) Handles cbLimitResults.CheckedChanged
        Dim IsEnabled As Boolean = cbLimitResults.Checked

        cbResultsCount.Enabled = IsEnabled

        lblResultsNumber.Enabled = IsEnabled

        lblResultsNumber.Enabled = IsEnabled

        lblResultsNumber.Enabled = IsEnabled

        lblResultsDescription.Enabled = IsEnabled

    End Sub

    Sub HideStandAloneOptions()
        ' Hides the stand-alone group box for callers that do not use those options.
        gboxStandAlone.Visible = False
    End Sub

    Private Sub btnBrowseForDefLocation_Click(sender As Object, e As EventArgs) Handles btnBrowseForDefLocation.Click
        ' If the dialog is cancelled, the text box is restored to the path held before browsing.
        Dim tmp As String = tboxDefaultSaveLocation.Text

        If FolderBrowserDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            tboxDefaultSaveLocation.Text = FolderBrowserDialog.SelectedPath
        Else
            tboxDefaultSaveLocation.Text = tmp
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Replaces the text with the application's default save location; nothing is saved until
        ' Save is pressed.
        tboxDefaultSaveLocation.Text = UI.GetDefaultFileSaveLocation()
    End Sub

End Class
