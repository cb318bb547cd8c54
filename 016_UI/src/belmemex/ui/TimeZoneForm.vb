' Lets the user pick a time zone and date and time display formats, preview them, and save them
' into the main program's preferences. The change handlers stage each choice in a
' NewRegionSettings instance. checkForChanges compares those staged values with the ui object's
' current values and enables Accept and Apply when they differ. ApplyChanges then writes the
' staged values back through ApplyTimeZoneChanges and ApplyDateTimeChanges. SharedDateTime holds
' the moment used in the previews and is reset to Now before each redraw. setUiRef must be called
' before init, because init and the event handlers it fires read the ui object.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports belmemex.util

Namespace belmemex.ui
Partial Public Class TimeZoneForm
    Private m_zones As ReadOnlyCollection(Of TimeZoneInfo)   'Timezones for timezone selection
    Private selected_timezone As TimeZoneInfo
    Private ui, pdo As Object  'UI and pdo references for cross references to the main program
    Private SharedDateTime As Date       'Environment shared datetime for updating both regions
    ''' <summary>
    ''' Pending choices from the dialog. They are compared with the ui object's settings until they
    ''' are applied.
    ''' </summary>
    Private NewRegionSettings As New NewRegionSettings
    ''' <summary>
    ''' Set to False by IncorrectFormat. TabRegSettings_SelectedIndexChanged uses it to send the
    ''' user back to the rejected combo box.
    ''' </summary>
    Private isValidationGood As Boolean = True
    ''' <summary>
    ''' The combo box that last failed validation, so focus can be returned to it after a tab
    ''' switch.
    ''' </summary>
    Private SelectControl As Control
    Private _agentPrefs As AgentPreferences

    ''' <summary>
    ''' Also caches the agent preferences, whose System(0) entry receives every applied setting.
    ''' </summary>
    Public Sub setUiRef(ByRef ui As Object)
        Me.ui = ui
        Me._agentPrefs = ui.AgentPreferences
    End Sub

    Public Sub setpdoRef(ByRef pdo As Object)
        Me.pdo = pdo
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler Me.TabRegSettings.SelectedIndexChanged, AddressOf Me.TabRegSettings_SelectedIndexChanged
        AddHandler optUserDTFormat.CheckedChanged, AddressOf optionDateTime_CheckedChanged
        AddHandler optSystemDTFormat.CheckedChanged, AddressOf optionDateTime_CheckedChanged
        AddHandler optUserDefinedTZ.CheckedChanged, AddressOf optionTimeZone_CheckedChanged
        AddHandler cmdAccept.Click, AddressOf Me.cmdAccept_Click
        AddHandler cmdCancel.Click, AddressOf Me.cmdCancel_Click
        AddHandler cmdApply.Click, AddressOf Me.cmdApply_Click
        AddHandler Me.cmbTimeZone.SelectedIndexChanged, AddressOf Me.cmbTimeZone_SelectedIndexChanged

        AddHandler Me.cboUserDateFormat.SelectedIndexChanged, AddressOf Me.cboUserDateFormat_SelectedIndexChanged
        AddHandler Me.cboUserDateFormat.TextChanged, AddressOf Me.cboUserDateFormat_TextChanged
        AddHandler Me.cboUserDateFormat.Leave, AddressOf Me.cboUserDateFormat_Leave
        AddHandler Me.cboUserTimeFormat.SelectedIndexChanged, AddressOf Me.cboUserTimeFormat_SelectedIndexChanged
        AddHandler Me.cboUserTimeFormat.TextChanged, AddressOf Me.cboUserTimeFormat_TextChanged
        AddHandler Me.cboUserTimeFormat.Leave, AddressOf Me.cboUserTimeFormat_Leave
    End Sub

    Public Sub init()

        Dim tmpSelectedZone As Boolean = False 'marker for seting the logged on user's tiemzone selected, otherwise there is a default selection

        ' Every zone known to the operating system, in the order the system returns them.
        m_zones = TimeZoneInfo.GetSystemTimeZones

        Dim i As Integer
        Dim tmpSelection As Integer
        Dim tmpDropdownbox As System.Windows.Forms.ComboBox

        'change all text to translated text
        Me.cmbTimeZone.DisplayMember = "Text"

        'add all the possible timezones to the dropdown list
        For i = 0 To m_zones.Count - 1
            ' Each list entry is a bare ComboBox used only as a holder: Text shows the translated
            ' name through DisplayMember "Text", and Tag carries the TimeZoneInfo that later
            ' handlers read back.
            tmpDropdownbox = New System.Windows.Forms.ComboBox
            tmpDropdownbox.Text = MultiLang.Translate(m_zones(i).DisplayName)
            tmpDropdownbox.Tag = DirectCast(m_zones(i), TimeZoneInfo)
            cmbTimeZone.Items.Add(tmpDropdownbox)

            'check for default selected timezone either the timezone the log on user chose or the computer's default timezone
            If m_zones(i).Id = BelmemexTimeZoneInformation.SelectedTimeZone.Id Then
                tmpSelection = i
                tmpSelectedZone = True
            End If
        Next i

        ' If no zone matches, tmpSelection keeps its default of 0 and the first system zone is
        ' selected. Setting the index raises cmbTimeZone_SelectedIndexChanged, which already reads
        ' ui.
        Me.cmbTimeZone.SelectedIndex = tmpSelection

        'set current displayed timezone
        'if no item selected manually update data
        If Not tmpSelectedZone Then
            ' When there is no match, the combo box itself is given the stored zone and its
            ' display name, so that zone's name can still be shown.
            cmbTimeZone.Tag = BelmemexTimeZoneInformation.SelectedTimeZone
            cmbTimeZone.Text = cmbTimeZone.Tag.displayName
        End If

        ' Only the user-defined time zone option is handled here. The staged flag is always 0
        ' after init, whatever ui.TimeZone.UseLocal holds.
        Me.optUserDefinedTZ.Checked = True
        NewRegionSettings.isSystemTimeZone = CStr(0)

        'add dropdown date and pattern combo boxes for user defined date and time.
        LoadDateTime()

        ' The radio button that starts checked follows the saved format mode, and the staged flag
        ' is set to match, so checkForChanges sees no difference at start.
        If ui.DateTimeFormat.UseLocal Then
            Me.optSystemDTFormat.Checked = True
            NewRegionSettings.isSystemDateTimeFormat = CStr(1)
        Else
            Me.optUserDTFormat.Checked = True
            NewRegionSettings.isSystemDateTimeFormat = CStr(0)
        End If

    End Sub

    Private Sub LoadDateTime()
        'add dropdown date and pattern combo boxes for user defined date and time.
        cboUserDateFormat.Items.Clear()
        ' The date list is built from the default patterns. The saved pattern at index 0, the most
        ' recently applied one, is selected if it appears among them.
        Dim datePatterns() As String = ui.DateTimeFormat.defaultDatePatterns
        For Each cur As String In datePatterns
            cboUserDateFormat.Items.Add(cur)
            If ui.DateTimeFormat.DatePattern(0) = cur Then
                cboUserDateFormat.SelectedItem = cur
            End If
        Next
        ' A saved date pattern that is not among the defaults is added at the top and selected.
        Dim savedDatePattern As String = ui.DateTimeFormat.DatePattern(0)
        If cboUserDateFormat.SelectedItem Is Nothing AndAlso Not String.IsNullOrEmpty(savedDatePattern) Then
            cboUserDateFormat.Items.Insert(0, savedDatePattern)
            cboUserDateFormat.SelectedIndex = 0
        End If

        cboUserTimeFormat.Items.Clear()
        cboUserTimeFormat.DisplayMember = "Text"

        ' The time list holds only the saved patterns, most recent first; Nothing slots are
        ' skipped. Selecting index 0 expects at least one non-Nothing entry.
        Dim patterns() As String = ui.DateTimeFormat.TimePattern
        For i As Int16 = 0 To patterns.GetUpperBound(0)
            If patterns(i) IsNot Nothing Then
                cboUserTimeFormat.Items.Add(patterns(i))
            End If
        Next
        cboUserTimeFormat.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Shows the local SharedDateTime together with the stored zone's names, whatever is picked in
    ''' the list.
    ''' </summary>
    Private Sub UpdateSystemTimeZone()
        'update the display of the system timezone information
        lblSystemDisplayed.Text = SharedDateTime.ToShortDateString & " " & SharedDateTime.ToLongTimeString
        lblSystemTZName.Text = BelmemexTimeZoneInformation.SelectedTimeZone.StandardName
        lblSystemTZDesc.Text = BelmemexTimeZoneInformation.SelectedTimeZone.DisplayName
    End Sub

    '******************************************************************************
    'Procedure:  UpdateUserTimeZone
    'Description:
    'Parameters: None
    'Returns:    Nothing
    '******************************************************************************
    Private Sub UpdateUserTimeZone()
        'populate the user display area with data from the timezone information

        Dim userDisplayTimeUtc As DateTime = DateTime.UtcNow

        ' Reads the TimeZoneInfo held in the holder entry's Tag and converts the current UTC time
        ' into that zone. The zone Id is then staged and checkForChanges is called, so choosing a
        ' zone can enable Accept and Apply.
        Dim lcltzi As TimeZoneInfo = cmbTimeZone.SelectedItem.tag
        If Not lcltzi Is Nothing Then
            Dim userDisplayTime As DateTime = TimeZoneInfo.ConvertTimeFromUtc(userDisplayTimeUtc, lcltzi)
            lblUserDefDisplayed.Text = userDisplayTime.ToShortDateString & " " & userDisplayTime.ToShortTimeString
            lblUserDefTZName.Text = lcltzi.StandardName
            lblUserDefTZDesc.Text = lcltzi.DisplayName
            NewRegionSettings.UserDefinedTimeZone = lcltzi.Id
            checkForChanges()
        End If
    End Sub

    '******************************************************************************
    'Procedure:  optionTimeZone_CheckedChanged
    'Description:This is a radio button key event triggered when the groupbox with the 
    '            radio button is checked.
    '
    'Parameters: sender (object) triggering object
    '            e (eventargs) generic event arguments
    'Returns:    Nothing
    '******************************************************************************

    Private Sub optionTimeZone_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Runs for the button being checked, not for the one being cleared.
        If sender.checked = False Then Exit Sub
        Dim strName As String = sender.Name
        Select Case strName
            Case Me.optUserDefinedTZ.Name
                Me.PanelSystemTZ.Enabled = False
                Me.PanelUserDefinedTZ.Enabled = True
                NewRegionSettings.isSystemTimeZone = CStr(0)
        End Select
        ' Refreshing the shared time first keeps both preview areas showing the same moment.
        SharedDateTime = Now()
        UpdateSystemTimeZone()
        UpdateUserTimeZone()
    End Sub

    Private Sub DateTimePicker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        SharedDateTime = Now()
        UpdateSystemTimeZone()
        UpdateUserTimeZone()
    End Sub

    Private Sub cmbTimeZone_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        SharedDateTime = Now()
        UpdateSystemTimeZone()
        UpdateUserTimeZone()
        ' If SelectedTimezone is already set and the user-defined option is checked, it takes
        ' BelmemexTimeZoneInformation.CurrentTimeZone. Otherwise it takes the zone of the selected
        ' entry, so the first change, while it is still Nothing, uses the list item.
        If Not SelectedTimezone Is Nothing AndAlso optUserDefinedTZ.Checked = True Then
            SelectedTimezone = BelmemexTimeZoneInformation.CurrentTimeZone
        Else
            SelectedTimezone = cmbTimeZone.SelectedItem.tag
        End If
    End Sub

    Private Sub tmrTimeUpdate_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        SharedDateTime = Now()
        UpdateSystemTimeZone()
        UpdateUserTimeZone()
    End Sub

    Private Sub cmdAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ApplyChanges()
        Me.Close()
    End Sub

    Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ApplyChanges()
    End Sub

    ''' <summary>
    ''' The wait cursor is restored on both the normal path and the exception path.
    ''' </summary>
    Private Sub ApplyChanges()
        Try
            Cursor = Cursors.WaitCursor
            ' VB And does not short-circuit, so the date and time changes are applied even when
            ' the time zone step returns False.
            If ApplyTimeZoneChanges() And ApplyDateTimeChanges() Then
                MessageBox.Show(MultiLang.Translate("Preferences have been saved!"), MultiLang.Translate("Preferences Saved"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(MultiLang.Translate("Preferences failed to saved!"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' After saving, the main program refreshes its time data. The format lists are then
            ' reloaded so the newly applied pattern appears first, and the buttons stay disabled
            ' until the next change.
            ui.SetPdoTimeInfo()
            LoadDateTime()
            EnableCommandButtons(False)
        Catch ex As Exception
            Cursor = Cursors.Default
            MessageBox.Show(MultiLang.Translate("Preferences failed to saved!"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Copies the staged time zone mode and the user-defined zone Id into ui and the agent
    ''' preferences. It saves preferences once, and only if something differed. Any exception
    ''' reaches the Catch in ApplyChanges.
    ''' </summary>
    Private Function ApplyTimeZoneChanges() As Boolean
        Dim fUpdateSettingsFile As Boolean
        '***TimeZone***
        If Me.NewRegionSettings.isSystemTimeZone <> ui.TimeZone.UseLocal Then
            ui.TimeZone.UseLocal = Me.NewRegionSettings.isSystemTimeZone
            _agentPrefs.System(0).isSystemTimeZone = Me.NewRegionSettings.isSystemTimeZone
            fUpdateSettingsFile = True
        End If

        ' In user-defined mode the selected list entry's zone becomes the stored zone and is saved
        ' on every apply, even when the Id is unchanged.
        If Me.NewRegionSettings.isSystemTimeZone = 0 Then
            Dim tag As ComboBox = CType(cmbTimeZone.SelectedItem, ComboBox)
            BelmemexTimeZoneInformation.SelectedTimeZone = tag.Tag
            BelmemexTimeZoneInformation.SaveTimeZoneInformation(ui)
            If Me.NewRegionSettings.UserDefinedTimeZone <> ui.TimeZone.tzName Then
                ui.TimeZone.tzName = Me.NewRegionSettings.UserDefinedTimeZone
                _agentPrefs.System(0).UserDefinedTimeZone = Me.NewRegionSettings.UserDefinedTimeZone
                fUpdateSettingsFile = True
            End If
        End If

        If fUpdateSettingsFile Then
            ui.SavePreferences()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Applies the staged format mode and patterns. Each pattern history is rebuilt with the new
    ''' pattern first, and any exception makes it return False.
    ''' </summary>
    Private Function ApplyDateTimeChanges() As Boolean
        '***Time Format***
        Dim entryCount As Int16
        Try 'Apply all settings
            Dim fUpdateSettingsFile As Boolean
            If Me.NewRegionSettings.isSystemDateTimeFormat <> ui.DateTimeFormat.UseLocal Then
                ui.DateTimeFormat.UseLocal = Me.NewRegionSettings.isSystemDateTimeFormat
                _agentPrefs.System(0).isSystemDateTimeFormat = Me.NewRegionSettings.isSystemDateTimeFormat
                fUpdateSettingsFile = True
            End If

            Dim i As Int16
            If Me.NewRegionSettings.isSystemDateTimeFormat = 0 Then
                'Save DatePattern
                Dim oldvalue As Boolean
                Dim i2 As Short
                Dim uddt(), uddtNew() As String
                ' The history is only rebuilt when the new pattern differs from the current first
                ' entry. Example: history {a,b,c} with new b gives {b,a,Nothing,c}; the pass below
                ' compacts it to {b,a,c}. With new d it gives {d,a,b,c}.
                If Me.NewRegionSettings.UserDefinedDateFormat <> ui.DateTimeFormat.DatePattern(0) Then
                    uddt = ui.DateTimeFormat.DatePattern
                    i = CType(uddt.Length, Int16)
                    ' Caps the result at 10 slots (indices 0 to 9). With 10 or more old entries,
                    ' only the first 9 are carried behind the new one, and the rest are dropped.
                    If i > 9 Then i = 9 'Max 10 entry
                    ReDim uddtNew(i)
                    uddtNew(0) = Me.NewRegionSettings.UserDefinedDateFormat
                    For i2 = 1 To i
                        If uddtNew(0) = uddt(i2 - 1) Then
                            oldvalue = True
                        Else
                            entryCount += 1
                            uddtNew(i2) = uddt(i2 - 1)
                        End If
                    Next
                    ' Only when the new pattern was already in the history: its old slot stayed
                    ' Nothing, and entryCount old entries plus the new one fill exactly entryCount
                    ' + 1 slots.
                    If oldvalue Then
                        Dim uddtVal() As String = uddtNew
                        ReDim uddtNew(entryCount)
                        'Reset array to not display double entry
                        entryCount = 0
                        For i2 = 0 To uddtVal.GetUpperBound(0)
                            If uddtVal(i2) IsNot Nothing Then
                                uddtNew(entryCount) = uddtVal(i2)
                                entryCount += 1
                            End If
                        Next
                    End If
                    'Apply new pattern setting
                    ui.DateTimeFormat.DatePattern = uddtNew
                    ' Stored in the preferences as one string with the entries separated by "|".
                    _agentPrefs.System(0).UserDefinedDateFormat = Join(uddtNew, "|")
                    fUpdateSettingsFile = True
                End If

                'Save Time pattern
                oldvalue = False
                entryCount = 0
                ' Same rebuild for time patterns. The flag and counter were reset above so the
                ' date pass does not affect this pass.
                If Me.NewRegionSettings.UserDefinedTimeFormat <> ui.DateTimeFormat.TimePattern(0) Then
                    uddt = ui.DateTimeFormat.TimePattern
                    i = CType(uddt.Length, Int16)
                    If i > 9 Then i = 9 'Max 10 entry
                    ReDim uddtNew(i)
                    uddtNew(0) = Me.NewRegionSettings.UserDefinedTimeFormat
                    For i2 = 1 To i
                        If uddtNew(0) = uddt(i2 - 1) Then
                            oldvalue = True
                        Else
                            entryCount += 1
                            uddtNew(i2) = uddt(i2 - 1)
                        End If
                    Next
                    If oldvalue Then
                        Dim uddtVal() As String = uddtNew
                        ReDim uddtNew(entryCount)
                        'Reset array to not display double entry
                        entryCount = 0
                        For i2 = 0 To uddtVal.GetUpperBound(0)
                            If uddtVal(i2) IsNot Nothing Then
                                uddtNew(entryCount) = uddtVal(i2)
                                entryCount += 1
                            End If
                        Next
                    End If
                    'Apply new pattern setting
                    ui.DateTimeFormat.TimePattern = uddtNew
                    _agentPrefs.System(0).UserDefinedTimeFormat = Join(uddtNew, "|")
                    fUpdateSettingsFile = True
                End If
            End If
            If fUpdateSettingsFile Then
                ui.SavePreferences()
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub optionDateTime_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.checked = False Then Exit Sub
        Dim strName As String = sender.Name
        Select Case strName
            Case Me.optSystemDTFormat.Name
                Me.PanelSystemDT.Enabled = True
                Me.PanelUserDefinedDT.Enabled = False
                NewRegionSettings.isSystemDateTimeFormat = CStr(1)
            Case Me.optUserDTFormat.Name
                Me.PanelSystemDT.Enabled = False
                Me.PanelUserDefinedDT.Enabled = True
                NewRegionSettings.isSystemDateTimeFormat = CStr(0)
        End Select
        SharedDateTime = Now()
        UpdateSystemDateTime()
        UpdateUserDateTime()
    End Sub

    ''' <summary>
    ''' Previews the current culture's short date and long time patterns. It returns False if
    ''' formatting raises.
    ''' </summary>
    Private Function UpdateSystemDateTime() As Boolean
        'update the system defined datetime fileds on the main screen.

        Try
            lblSystemDateSample.Text = SharedDateTime.ToShortDateString
            lblSystemDateFormat.Text = DateTimeFormatInfo.CurrentInfo.ShortDatePattern
            lblSystemTimeSample.Text = SharedDateTime.ToLongTimeString
            lblSystemTimeFormat.Text = DateTimeFormatInfo.CurrentInfo.LongTimePattern
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Formats previews with the text typed or picked in each combo box. A pattern that raises a
    ''' format exception blanks its sample and makes the result False. Both texts are still staged
    ''' before checkForChanges, and if the outer Try catches, the function returns the default
    ''' False.
    ''' </summary>
    Private Function UpdateUserDateTime() As Boolean
        'update the user defined datetime fileds on the main screen.

        Try
            Dim userDefTimeFormat As String = ""
            Dim userDefDateFormat As String = ""
            Dim validFormat As Boolean = True

            'get dtp text
            Try

                If cboUserDateFormat.Text <> " " Then
                    userDefDateFormat = cboUserDateFormat.Text
                    ' The date sample uses the date part of SharedDateTime, while the time sample
                    ' below uses a fresh Date.Now.
                    lblUserDateSample.Text = SharedDateTime.Date.ToString(userDefDateFormat)
                Else
                    lblUserDateSample.Text = ""
                End If

            Catch ex As Exception
                lblUserDateSample.Text = ""
                validFormat = False
            End Try

            'set time field
            Try
                If cboUserTimeFormat.Text <> " " Then
                    userDefTimeFormat = cboUserTimeFormat.Text
                    lblUserTimeSample.Text = Date.Now.ToString(userDefTimeFormat)
                Else
                    lblUserTimeSample.Text = ""
                End If

            Catch ex As Exception
                lblUserTimeSample.Text = ""
                validFormat = False
            End Try

            NewRegionSettings.UserDefinedDateFormat = userDefDateFormat
            NewRegionSettings.UserDefinedTimeFormat = userDefTimeFormat
            checkForChanges()
            Return validFormat
        Catch ex As Exception
        End Try
    End Function

    Private Sub cboUserDateFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Ignores list and text changes while neither format option is checked, for example while
        ' LoadDateTime fills the lists during init.
        If optSystemDTFormat.Checked = False And optUserDTFormat.Checked = False Then Exit Sub
        ComboBoxChanged(sender)
    End Sub

    Private Sub cboUserTimeFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If optSystemDTFormat.Checked = False And optUserDTFormat.Checked = False Then Exit Sub
        ComboBoxChanged(sender)
    End Sub

    Private Sub cboUserDateFormat_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If optSystemDTFormat.Checked = False And optUserDTFormat.Checked = False Then Exit Sub
        ComboBoxChanged(sender)
    End Sub

    Private Sub cboUserTimeFormat_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If optSystemDTFormat.Checked = False And optUserDTFormat.Checked = False Then Exit Sub
        ComboBoxChanged(sender)
    End Sub

    Private Sub cboUserTimeFormat_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If sender.text = "" Then
                IncorrectFormat(sender, "Time")
            Else
                ' The time pattern is checked by formatting the date with it and converting the
                ' text back to Date. A pattern whose output cannot be converted raises an
                ' exception and is reported as an incorrect format.
                Dim dateoutput As Date = SharedDateTime.Date.ToString(cboUserTimeFormat.Text)
                NewRegionSettings.UserDefinedTimeFormat = cboUserTimeFormat.Text
                isValidationGood = True
            End If
        Catch ex As Exception
            IncorrectFormat(sender, "Time")
        End Try
    End Sub

    Private Sub cboUserDateFormat_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If sender.text = "" Then
                IncorrectFormat(sender, "Date")
            Else
                ' The date pattern is only checked for being empty before it is staged.
                Dim dateoutput As String = cboUserDateFormat.Text
                NewRegionSettings.UserDefinedDateFormat = dateoutput
                isValidationGood = True
            End If
        Catch ex As Exception
            IncorrectFormat(sender, "Date")
        End Try
    End Sub

    Private Sub IncorrectFormat(ByVal cbo As ComboBox, ByVal Name As String)
        ' Complains only while the date and time tab is selected. The flag and the remembered
        ' control make TabRegSettings_SelectedIndexChanged pull the user back to this combo box.
        If TabRegSettings.SelectedTab.Name = TabPageDateTime.Name Then
            MessageBox.Show(MultiLang.TranslateFormat("You have entered an incorrect format for {0}.", Name), MultiLang.Translate("Incorrect Format"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            isValidationGood = False
            SelectControl = cbo
            cbo.Select()
        End If
    End Sub

    Private Sub ComboBoxChanged(ByVal cbo As ComboBox)
        Dim checkResult As Boolean = True
        ' A separator entry cannot be chosen; selection moves to the next item, which raises the
        ' change event again for that item.
        If cbo.Text = "--------------------" Then
            cbo.SelectedIndex = cbo.SelectedIndex + 1
        Else
            SharedDateTime = Now()
            UpdateSystemDateTime()
            UpdateUserDateTime()
        End If
    End Sub

    Private Sub TabRegSettings_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim testTabControl As TabControl = CType(sender, TabControl)
        Select Case testTabControl.SelectedTab.Name
            Case TabPageTimeZone.Name
                ' Resetting the flag before changing SelectedIndex stops the re-raised event from
                ' bouncing back. Index 1 is chosen when the time zone tab was picked, and index 0
                ' when the date and time tab was picked.
                If isValidationGood = False Then
                    isValidationGood = True
                    TabRegSettings.SelectedIndex = 1
                    SelectControl.Select()
                End If
            Case TabPageDateTime.Name
                If isValidationGood = False Then
                    isValidationGood = True
                    TabRegSettings.SelectedIndex = 0
                    SelectControl.Select()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Enables Accept and Apply when any staged value differs from the applied one. Patterns are
    ''' compared only with the first, most recent entry of each history, and only in user-defined
    ''' mode.
    ''' </summary>
    Private Sub checkForChanges()
        'Check if something has changed and need to apply that setting
        Dim isEnabled As Boolean = False
        If Me.NewRegionSettings.isSystemTimeZone <> ui.TimeZone.UseLocal Then
            isEnabled = True
        End If

        If Me.NewRegionSettings.isSystemTimeZone = 0 Then
            If Me.NewRegionSettings.UserDefinedTimeZone <> ui.TimeZone.tzName Then
                isEnabled = True
            End If
        End If

        If Me.NewRegionSettings.isSystemDateTimeFormat <> ui.DateTimeFormat.UseLocal Then
            isEnabled = True
        End If

        If Me.NewRegionSettings.isSystemDateTimeFormat = 0 Then
            If Me.NewRegionSettings.UserDefinedDateFormat <> ui.DateTimeFormat.DatePattern(0) Then
                isEnabled = True
            End If
            If Me.NewRegionSettings.UserDefinedTimeFormat <> ui.DateTimeFormat.TimePattern(0) Then
                isEnabled = True
            End If
        End If

        EnableCommandButtons(isEnabled)
    End Sub

    Private Sub EnableCommandButtons(ByVal isEnabled As Boolean)
        cmdAccept.Enabled = isEnabled
        cmdApply.Enabled = isEnabled
    End Sub

    Public Property SelectedTimezone() As TimeZoneInfo
        Get
            Return selected_timezone
        End Get
        Set(ByVal value As TimeZoneInfo)
            selected_timezone = value
        End Set
    End Property
End Class
End Namespace
