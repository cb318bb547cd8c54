' Loads, caches and saves one agent's preferences, and hands system-wide preferences to a
' SystemPreferences object. At construction, agent preferences are loaded for the current app
' mode. In standalone test mode they come from an XML file beside the UI assembly; in every other
' mode they come from a database profile reached through the "pdl" component. Whatever is loaded
' is merged with freshly initialized defaults. When nothing is stored, a default set is built,
' seeded from a legacy usercfg.xml if one exists, and saved at once. SavePreferences writes the
' cached agent preferences back along the same mode split, then saves system preferences unless
' running in network mode without a workstation install.
Imports belmemex.util
Imports belmemex.dal
Imports System.IO

Namespace belmemex.ui
    Public Class BelmemexPreferences

        ''' <summary>
        ''' Cached agent preferences. GetAgentPreferences fills this on a successful load, and the
        ''' AgentPreferences property reloads it on demand if it is still Nothing.
        ''' </summary>
        Private _currentAgentPrefs As AgentPreferences
        ''' <summary>
        ''' Created in the constructor only after the agent preferences have loaded, and read
        ''' directly by SavePreferences and the SystemPreferences property.
        ''' </summary>
        Public _systemPrefs As SystemPreferences
        Private _uiRef As MainForm
        Private _agentUUID As String
        Private _agentOrgSite As String

        ''' <summary>
        ''' ui_ref must already have an active selection, because its app mode picks the storage
        ''' used for agent preferences. Agent preferences are loaded before system preferences are
        ''' created.
        ''' </summary>
        Sub New(ByRef ui_ref As MainForm, agent_uuid As String, agent_org_site As String)
            _uiRef = ui_ref
            _agentUUID = agent_uuid
            _agentOrgSite = agent_org_site

            ' GetAgentPreferences caches its result itself on success. Assigning here as well also
            ' covers its error path, which returns an empty set without caching it.
            LoadAgentPreferences(_agentUUID, _agentOrgSite, _uiRef.activeSelection.appMode)
            _systemPrefs = New SystemPreferences(_uiRef, agent_org_site)
        End Sub

        ''' <summary>
        ''' Saves the current AgentPreferences object. If no object is provided, the preferences currently cached in memory are saved.
        ''' </summary>
        ''' <param name="agent_preferences">Optional agent preferences to be used in the save</param>
        Private Sub SaveAgentPreferences(Optional ByVal agent_preferences As AgentPreferences = Nothing)
            ' Exceptions outside the inner database Try, such as a failed file write in standalone
            ' mode or a Nothing preference set, are logged and rethrown as a generic translated
            ' message. Database-path errors are caught by the inner Try and only logged, so
            ' callers never see them.
            Try

                'If we don't have a new set of prefs to save, use the ones currently cached in memory
                If agent_preferences Is Nothing Then
                    ' If both the argument and the cache are Nothing, the first member access
                    ' below throws, and the outer Catch turns that into the generic exception.
                    agent_preferences = _currentAgentPrefs
                End If

                If (_uiRef.activeSelection.appMode = AppMode.Testmode_Workstation_Standalone) Then
                    ' Same path that GetAgentPreferences reads in standalone mode, so a save here
                    ' is picked up on the next load.
                    Dim prefsPath As String = IO.Path.Combine(_uiRef.getComponentAssemblyLocation("UI"), "UserPreferences.spf")
                    agent_preferences.WriteXml(prefsPath)
                Else
                    'Save to the database for all other application modes.

                    Try
                        Dim pdl = _uiRef.getComponentRef("pdl")

                        ' Starts at 0, so if the lookup leaves it unchanged the code takes the
                        ' create branch.
                        Dim count As Integer = 0
                        ' Existence check for this agent's profile. Only the count matters here;
                        ' the returned data is not used.
                        pdl.getAgentProfile("", agent_preferences.AgentUUID, True, count)
                        Debug.WriteLine($"Getting the count of profiles with agent id: {agent_preferences.AgentUUID} on site {agent_preferences.AgentOrgSite}. Count was {count}")
                        ' No existing profile leads to a create. Any other count updates the
                        ' existing row, so a profile is never created twice through this method.
                        If count = 0 Then

                            'Save the agent preference
                            Dim result = pdl.createAgentProfile(agent_preferences.AgentOrgSite, agent_preferences.AgentUUID, agent_preferences, _uiRef.activeSelection.site.site_code)


                            If result Then
                                Debug.WriteLine("SUCCESS :prefs saved to the database")
                            Else
                                Debug.WriteLine("FAILED to save prefs to the database on a CREATE")

                                Debug.WriteLine($"AgentOrgSite: {agent_preferences.AgentOrgSite}, AgentId: {agent_preferences.AgentUUID}")

                                'Save the preferences as an XML file for debug
                                Dim preference_file_path = IO.Path.Combine(_uiRef.getComponentAssemblyLocation("ui"), "mcegold.fps")
                                Debug.WriteLine($"The preferences file has been saved for debug to {preference_file_path}")
                                agent_preferences.WriteXml(preference_file_path)

                                ' Show a warning to the user to let them know the preferences may be different next start up
                                MessageBox.Show(MultiLang.Translate("Your user preferences failed to save correctly. Next time you start MCEGold, your preferences may be different."), MultiLang.Translate("Failed to Save"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                            End If
                        Else
                            Debug.Write($"Getting profile to save for agent: {agent_preferences.AgentUUID} on site {agent_preferences.AgentOrgSite}")
                            Dim agent_profile As DataSet = pdl.getAgentProfile(agent_preferences.AgentOrgSite, agent_preferences.AgentUUID)
                            ' Takes the first row of the first table as this agent's profile. Only
                            ' data_value is replaced and the rest of the row is kept, so
                            ' editAgentProfile updates the existing record.
                            Dim row = agent_profile.Tables(0).Rows(0)
                            ' The stored value is the XML text of the whole preference set, the
                            ' same text GetAgentPreferences parses back with a StringReader.
                            row("data_value") = agent_preferences.GetXml

                            ' The active selection's site code is passed here, which is separate
                            ' from the agent's own org site stored in the preferences.
                            Dim result = pdl.editAgentProfile(agent_profile, _uiRef.activeSelection.site.site_code)

                            If result Then
                                Debug.WriteLine("SUCCESS :prefs saved to the database")
                            Else
                                Debug.WriteLine("FAILED to save prefs to the database on an UPDATE")

                                ' Show a warning to the user to let them know the preferences may be different next start up
                                MessageBox.Show(MultiLang.Translate("Your user preferences failed to save correctly. Next time you start MCEGold, your preferences may be different."), MultiLang.Translate("Failed to Save"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                        End If
                    Catch ex As Exception
                        ' A database failure here is logged only. No message box is shown and
                        ' nothing is rethrown, unlike a create or update that returns False.
                        Debug.DisplayError(ex)
                    End Try

                End If


            Catch ex As Exception
                Debug.DisplayError(ex)
                Throw New Exception(MultiLang.Translate("Unable to save the agent preferences."))
            End Try

        End Sub

        ''' <summary>
        ''' Loads the agent preferences and caches them in the current object
        ''' </summary>
        Private Sub LoadAgentPreferences(agent_uuid As String, agent_org_site As String, app_mode As Integer)
            ' Only logs and caches; all the real work, including a possible first-time save,
            ' happens in GetAgentPreferences.
            Debug.WriteLine("Loading User Config...")

            _currentAgentPrefs = GetAgentPreferences(agent_uuid:=agent_uuid, agent_org_site:=agent_org_site, app_mode:=app_mode)


            Debug.Write("Loaded.")
        End Sub

        ''' <summary>
        ''' Returns a usable set in every case. Stored data is read, a default set is created when
        ''' nothing is stored, missing fields are filled from defaults, identity is stamped, and new
        ''' sets are saved. Any failure shows an error and returns a bare, uncached set.
        ''' </summary>
        Private Function GetAgentPreferences(agent_uuid As String, agent_org_site As String, app_mode As AppMode) As AgentPreferences
            Try
                Dim result As New AgentPreferences

                If (app_mode = AppMode.Testmode_Workstation_Standalone) Then
                    Dim preference_file_path As String = IO.Path.Combine(_uiRef.getComponentAssemblyLocation("UI"), "UserPreferences.spf")
                    ' A missing file leaves the "system" table empty, which sends the code down
                    ' the default-creation path below.
                    If IO.File.Exists(preference_file_path) Then
                        result.ReadXml(preference_file_path)
                    End If
                Else
                    'Try loading from the database:
                    Try

                        Debug.WriteLine($"Retrieving profile for {agent_uuid} on site {agent_org_site}")

                        ' Any exception here is caught just below, so an unreachable database also
                        ' ends in a new default set that is then saved.
                        Dim fromDb As DataSet = _uiRef.getComponentRef("pdl").getAgentProfile(agent_org_site, agent_uuid)
                        If fromDb.Tables(0).Rows.Count > 0 Then
                            Debug.WriteLine($"Rows in Table(0) in dataset: {fromDb.Tables(0).Rows.Count}")
                            ' Select with no filter returns every row; only the first is parsed.
                            Dim rows() As DataRow = fromDb.Tables(0).Select()
                            If rows.Length > 0 Then
                                Dim reader = New StringReader(rows(0)("data_value"))
                                result.ReadXml(reader)
                            End If
                        Else
                            Debug.WriteLine("ERROR! ---------- the preferences dataset from the database was EMPTY")
                        End If

                    Catch ex As Exception
                        Debug.DisplayError(ex, "FAILED to get the user preferences from the database.")
                    End Try
                End If

                Dim hasCreatedNewPrefs As Boolean = False

                'If need be, create a new set of preferences and initialize the data. This will help populate the preferences file with new data items that may have been added
                If result.Tables("system").Rows.Count = 0 Then
                    ' Discards anything partially read and starts from a fully initialized default
                    ' set.
                    result = New AgentPreferences()
                    result.InitializeData()
                    result.AcceptChanges()
                    ' Legacy values overwrite the defaults just accepted. That routine calls
                    ' AcceptChanges itself.
                    CheckForAndLoadPreviousAgentSettings(settings:=result) ' Pulls values from preference file in the ui sub-folder
                    hasCreatedNewPrefs = True
                End If

                ' Also applied to freshly created sets, so any field the defaults or legacy import
                ' left empty is still filled.
                result = FillInMissingData(userPrefs:=result)

                ' Set after the merge, so the identity always matches the caller's arguments
                ' rather than anything stored.
                result.AgentUUID = agent_uuid
                result.AgentOrgSite = agent_org_site

                'If we created new prefs, save them to the database
                If hasCreatedNewPrefs Then
                    ' An immediate save means the next start finds a stored set. In database modes
                    ' the save then takes the update path. A save failure throws into the Catch
                    ' below, which shows an error and returns an empty set.
                    SaveAgentPreferences(result)
                End If

                'Cache the preferences in the current object.
                _currentAgentPrefs = result

                'Log the timezone
                Try
                    ' Logging runs in its own Try, so a missing timezone row or column does not
                    ' fail the load.
                    Debug.Info("Selected Timezone Id: " & _currentAgentPrefs.TimezoneSelection.Rows(0).Item("Id"))
                    Debug.Info("Selected Timezone Standard Name: " & _currentAgentPrefs.TimezoneSelection.Rows(0).Item("StandardName"))
                Catch ex As Exception
                    Debug.DisplayError(ex)
                End Try

                Return result

            Catch ex As Exception
                Debug.DisplayError(ex)
                MessageBox.Show(MultiLang.Translate("An error occurred while attempting to load the user preferences."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                ' This fallback has no InitializeData call, so its tables hold no default rows. It
                ' is not assigned to the cache, so the AgentPreferences property will try loading
                ' again.
                Dim new_prefs = New AgentPreferences
                new_prefs.AgentUUID = agent_uuid
                new_prefs.AgentOrgSite = agent_org_site
                Return new_prefs
            End Try

        End Function

        ''' <summary>
        ''' In cases where the user preferences file is missing data, this populates the missing fields with the default values found in a clean instantiation of the data structure.
        ''' </summary>
        ''' <param name="userPrefs">The user prefs currently loaded</param>
        ''' <returns>Data Structure for the User Preferences</returns>
        Private Function FillInMissingData(userPrefs As AgentPreferences) As AgentPreferences
            ' Any error is logged, and the loaded set is returned in whatever state the merge
            ' reached.
            Try
                Dim newPrefs = New AgentPreferences
                newPrefs.InitializeData()

                ' Both the defaults and the loaded set are handed to the helper. The loaded set is
                ' what this method returns, so any filled values must land there.
                DatasetDataPopulateHelper.IterateAndFill(newPrefs, userPrefs)

                Dim fileSystem As DataRow() = userPrefs.Tables("System").Select

                If fileSystem.Length > 0 Then
                    ' An empty DefaultSaveLocation counts as missing and is replaced with the
                    ' default value, independent of the general fill above.
                    If String.IsNullOrEmpty(fileSystem(0).Item("DefaultSaveLocation")) Then
                        fileSystem(0).Item("DefaultSaveLocation") = newPrefs.Tables("System").Select()(0).Item("DefaultSaveLocation")
                    End If

                End If

                ' Marks the merged values as the unchanged baseline of the data set.
                userPrefs.AcceptChanges()

            Catch ex As Exception
                Debug.DisplayError(ex, "Error when attempting to fill in missing data for the preferences: FillInMissingData")
            End Try

            Return userPrefs
        End Function

        ''' <summary>
        ''' Search for a prefs file from before we truncated down the user's ability to modify the preferences from within the user interface. This will attempt to copy
        ''' over values that will still pertain to the new preference structure. 
        ''' </summary>
        ''' <param name="settings">The user preferences</param>
        Private Sub CheckForAndLoadPreviousAgentSettings(ByRef settings As AgentPreferences)
            Try
                Dim legacyPrefs = IO.Path.Combine(_uiRef.getComponentAssemblyLocation("UI"), "usercfg.xml")

                ' With no legacy file, only AcceptChanges runs and the defaults stay as
                ' initialized.
                If System.IO.File.Exists(legacyPrefs) = True Then
                    Dim legacy_ds As DataSet = New DataSet
                    legacy_ds.ReadXml(legacyPrefs)

                    Dim tempRows() As DataRow
                    If legacy_ds.Tables.Contains("user") Then
                        tempRows = legacy_ds.Tables("user").Select
                        If tempRows.Length > 0 Then
                            Dim userRow As DataRow = tempRows(0)
                            With settings.System(0)
                                ' Each call pairs a legacy column name with a target property. The
                                ' legacy names differ in case and wording, for example hours_day
                                ' maps to HoursPerDay.
                                DatasetDataPopulateHelper.SetValueIfExisting(userRow, "isSystemTimeZone", .isSystemTimeZone)
                                DatasetDataPopulateHelper.SetValueIfExisting(userRow, "UserDefinedTimeZone", .UserDefinedTimeZone)
                                DatasetDataPopulateHelper.SetValueIfExisting(userRow, "isSystemDateTimeFormat", .isSystemDateTimeFormat)
                                DatasetDataPopulateHelper.SetValueIfExisting(userRow, "UserDefinedDateFormat", .UserDefinedDateFormat)
                                DatasetDataPopulateHelper.SetValueIfExisting(userRow, "UserDefinedTimeFormat", .UserDefinedTimeFormat)
                            End With
                        End If
                    End If


                    If legacy_ds.Tables.Contains("energy_profile") Then
                        tempRows = legacy_ds.Tables("energy_profile").Select

                        If tempRows IsNot Nothing And tempRows.Length > 0 Then
                            Dim i As Integer
                            With settings
                                ' Legacy energy rows map to EnergyProfile rows by position. If
                                ' there are more legacy rows than initialized rows, Item(i)
                                ' throws, and the Catch below ends the rest of the import.
                                For i = 0 To tempRows.Length - 1
                                    With .EnergyProfile.Item(i)
                                        DatasetDataPopulateHelper.SetValueIfExisting(tempRows(i), "assetTypeStatus", .AssetTypeStatus)
                                        DatasetDataPopulateHelper.SetValueIfExisting(tempRows(i), "hours_day", .HoursPerDay)
                                        DatasetDataPopulateHelper.SetValueIfExisting(tempRows(i), "additional_minutes", .AdditionalMinutes)
                                        DatasetDataPopulateHelper.SetValueIfExisting(tempRows(i), "days_year", .DaysPerYear)
                                        DatasetDataPopulateHelper.SetValueIfExisting(tempRows(i), "energy_price", .EnergyPrice)
                                        DatasetDataPopulateHelper.SetValueIfExisting(tempRows(i), "monthly_demand", .MonthlyDemand)
                                        DatasetDataPopulateHelper.SetValueIfExisting(tempRows(i), "peak_demand_months", .PeakDemandMonths)
                                    End With
                                Next
                            End With
                        End If
                    End If

                    If legacy_ds.Tables.Contains("EmaxAutoTestResultsFormLayout") Then
                        tempRows = legacy_ds.Tables("EmaxAutoTestResultsFormLayout").Select
                        Dim layoutRows As DataRow() = tempRows

                        If layoutRows.Length > 0 Then
                            For i As Integer = 0 To layoutRows.Length - 1
                                Dim newRow As AgentPreferences.EmaxAutoTestResultsFormLayoutRow

                                ' Layout rows are appended as new rows rather than merged into
                                ' existing rows. Each legacy row yields one new row.
                                newRow = settings.EmaxAutoTestResultsFormLayout.NewEmaxAutoTestResultsFormLayoutRow

                                With newRow
                                    DatasetDataPopulateHelper.SetValueIfExisting(layoutRows(i), "Name", .Name)
                                    DatasetDataPopulateHelper.SetValueIfExisting(layoutRows(i), "TestDisplayName", .TestDisplayName)
                                    DatasetDataPopulateHelper.SetValueIfExisting(layoutRows(i), "TestTypeID", .TestTypeId)
                                    DatasetDataPopulateHelper.SetValueIfExisting(layoutRows(i), "ReportTypeID", .ReportTypeId)
                                    DatasetDataPopulateHelper.SetValueIfExisting(layoutRows(i), "FullTitle", .FullTitle)
                                    DatasetDataPopulateHelper.SetValueIfExisting(layoutRows(i), "ShortTitle", .ShortTitle)
                                    DatasetDataPopulateHelper.SetValueIfExisting(layoutRows(i), "interface", ._Interface)
                                    DatasetDataPopulateHelper.SetValueIfExisting(layoutRows(i), "ButtonName", .ButtonName)
                                    DatasetDataPopulateHelper.SetValueIfExisting(layoutRows(i), "Rank", .Rank)
                                    DatasetDataPopulateHelper.SetValueIfExisting(layoutRows(i), "Mode", .Mode)
                                End With

                                ' A row is added even when none of its columns existed in the
                                ' legacy table.
                                settings.EmaxAutoTestResultsFormLayout.Rows.Add(newRow)
                            Next
                        End If
                    End If

                    If legacy_ds.Tables.Contains("time_zone_selection") Then
                        tempRows = legacy_ds.Tables("time_zone_selection").Select

                        If tempRows.Length > 0 Then
                            Dim timezoneRow As DataRow = tempRows(0)
                            With settings.TimezoneSelection(0)
                                DatasetDataPopulateHelper.SetValueIfExisting(timezoneRow, "id", .Id)
                                DatasetDataPopulateHelper.SetValueIfExisting(timezoneRow, "daylight_name", .DaylightName)
                                DatasetDataPopulateHelper.SetValueIfExisting(timezoneRow, "display_name", .DisplayName)
                                ' The machine's local offset is set first, so a legacy row without
                                ' base_utc_offset still ends up with a sensible offset.
                                .BaseUtcOffset = TimeZoneInfo.Local.BaseUtcOffset
                                DatasetDataPopulateHelper.SetValueIfExisting(timezoneRow, "base_utc_offset", .BaseUtcOffset)
                                DatasetDataPopulateHelper.SetValueIfExisting(timezoneRow, "standard_name", .StandardName)
                                DatasetDataPopulateHelper.SetValueIfExisting(timezoneRow, "supports_daylight_saving_time", .SupportsDaylightSavingTime)
                            End With
                        End If
                    End If

                    If legacy_ds.Tables.Contains("station_tester_search_prefs") Then
                        tempRows = legacy_ds.Tables("station_tester_search_prefs").Select

                        If tempRows.Length > 0 Then

                            Dim searchRow As DataRow = tempRows(0)
                            ' Only the first legacy search row is used, copied onto the first
                            ' SearchOptions row.
                            With settings.SearchOptions.Item(0)
                                DatasetDataPopulateHelper.SetValueIfExisting(searchRow, "limit_search_results", .LimitResults)
                                DatasetDataPopulateHelper.SetValueIfExisting(searchRow, "results_count", .ResultLimit)
                            End With
                        End If
                    End If
                End If

                ' Runs on both paths, so the imported values become the accepted baseline before
                ' the caller merges defaults.
                settings.AcceptChanges()

            Catch ex As Exception
                ' An error partway through keeps values already copied; later tables are skipped.
                Debug.DisplayError(ex, "An error occurred during the agent preference catch up routine")
            End Try
        End Sub

        ''' <summary>
        ''' Saves the agent and system preferences
        ''' </summary>
        Public Sub SavePreferences()
            Debug.WriteLine("Saving agent preferences...")

            ' Skipped while nothing is cached. A save error from the outer Try propagates as the
            ' generic exception and stops system preferences from saving.
            If Not _currentAgentPrefs Is Nothing Then
                SaveAgentPreferences(_currentAgentPrefs)
            End If

            'fixes 0001704: System Preferences Not Saved to \Maintenance\Config in Network Mode
            If Not _uiRef.IsWorkstationInstalled() And _uiRef.activeSelection.appMode = AppMode.Network Then Debug.WriteLine("Skipping saving the system preferences because we are in Network Mode (AppMode 4)") : Exit Sub

            ' Reached only after the agent save, and only when the preceding check did not exit
            ' for network mode without a workstation install.
            Debug.WriteLine("Saving system preferences...")
            _systemPrefs.SaveSystemPreferences()
        End Sub

        ''' <summary>
        ''' Property to use when accessing the preferences reads like this "_uiRef.prefManager.AgentPreferences."
        ''' </summary>
        Public ReadOnly Property AgentPreferences() As AgentPreferences
            Get

                'If we aren't initialized, return a fresh set of defaults.
                If _currentAgentPrefs Is Nothing Then
                    ' Reloads with the constructor's identity and the current app mode. That may
                    ' differ from the mode at construction, and may trigger a save of new
                    ' defaults.
                    _currentAgentPrefs = GetAgentPreferences(_agentUUID, _agentOrgSite, _uiRef.activeSelection.appMode)
                End If

                Return _currentAgentPrefs
            End Get
        End Property

        ''' <summary>
        ''' Returns the data set held by the SystemPreferences object created in the constructor.
        ''' </summary>
        Public ReadOnly Property SystemPreferences() As SystemPreferencesDS
            Get
                Return _systemPrefs.SystemPreferences
            End Get
        End Property

    End Class
End Namespace
