' Loads the preferences dataset from an XML file in the UI component's folder when constructed,
' makes sure each of its two tables has at least one row, and writes the whole dataset back to
' that same path when saved.
Namespace belmemex.ui

    ''' <summary>
    ''' The program-wide preferences (ZenroLin SystemPreferencesDS, tables SystemPrefs and StationTester,
    ''' row 0 each), kept as XML in SystemPreferences.xml beside the program. A missing or unreadable
    ''' file gives one row of defaults in each.
    ''' </summary>
    Public Class SystemPreferences

        Private _uiRef As MainForm
        Private _systemPrefs As SystemPreferencesDS

        Public Sub New(ByRef ui_ref As MainForm, agent_org_site As String)
            _uiRef = ui_ref
            _systemPrefs = New SystemPreferencesDS
            ' A read failure is reported and not rethrown, so construction always finishes and the
            ' default rows below are still added.
            Try
                If IO.File.Exists(PreferencesPath) Then _systemPrefs.ReadXml(PreferencesPath)
            Catch ex As Exception
                Debug.DisplayError(ex, "Unable to read the system preferences.")
            End Try
            If _systemPrefs.SystemPrefs.Count = 0 Then
                _systemPrefs.SystemPrefs.AddSystemPrefsRow(_systemPrefs.SystemPrefs.NewSystemPrefsRow())
            End If
            If _systemPrefs.StationTester.Count = 0 Then
                _systemPrefs.StationTester.AddStationTesterRow(_systemPrefs.StationTester.NewStationTesterRow())
            End If
            ' Marks the loaded and default rows as unchanged, so only edits made after
            ' construction count as changes.
            _systemPrefs.AcceptChanges()
        End Sub

        Private ReadOnly Property PreferencesPath As String
            Get
                Return IO.Path.Combine(_uiRef.getComponentAssemblyLocation("UI"), "SystemPreferences.xml")
            End Get
        End Property

        Public ReadOnly Property SystemPreferences As SystemPreferencesDS
            Get
                Return _systemPrefs
            End Get
        End Property

        Public Sub SaveSystemPreferences()
            ' Pending edits are committed before the file is overwritten.
            _systemPrefs.AcceptChanges()
            _systemPrefs.WriteXml(PreferencesPath)
        End Sub

    End Class

End Namespace
