' Lets the user add, delete or edit band alarms held in the "BandAlarms" table of a DataSet handed
' in by the caller, stepping through rows by their LCOrderSeq value. The caller sets the UI,
' parent form and active test data through the write-only properties, then calls FormInitialize,
' which finds the starting row, fills the position list and calls LoadBandAlarm. LoadBandAlarm
' moves the single BandSelected flag to the current row and copies its values into text boxes and
' read-only labels. Edits enable Apply, and VerifyAlarmData writes the boxes back into the row
' through UpdateAlarmDS before the parent form's add, edit or delete method receives the whole
' DataSet. Frequencies are kept in a base unit, multiplied by _speedMultiplier for display and
' divided by it on save.
Imports belmemex.util
Public Class formBandAlarms

    ''' <summary>
    ''' Held as Object, so calls on these fields are resolved at run time, and a missing member
    ''' surfaces as an exception only when it is called.
    ''' </summary>
    Private _UI As Object
    Private _charting As Object
    Private _parentForm As Object

    ''' <summary>
    ''' Supplies the demod settings read throughout: the count of default band alarms, the plot
    ''' mode, the sample frequency and the spectrum data; it must be set before FormInitialize.
    ''' </summary>
    Private _ATD As ZenroLin.belmemex.emax.ActiveTestData
    Private _ampTypeSelected As AmplitudeType
    Private _alarmDS As System.Data.DataSet
    ''' <summary>
    ''' Holds an AlarmFormType value (Add, Delete or Edit) that picks the captions, the editable
    ''' controls and the branch taken by OK.
    ''' </summary>
    Private _actionType As Short
    Private _graphType As Short
    ''' <summary>
    ''' The LCOrderSeq of the row currently shown, counted from 1; rows up to defaultBandAlarmCount
    ''' are the default bands.
    ''' </summary>
    Private _selectedItem As Short
    Private _totalBandsCnt As Short
    ''' <summary>
    ''' Either 1 or 60; a stored centre of 25 is shown as 1500 when the multiplier is 60, and
    ''' entries are divided by it on save.
    ''' </summary>
    Private _speedMultiplier As Short = 1
    Private _allowNegNums As Boolean

    ''' <summary>
    ''' Must be assigned before FormInitialize, which asks it for the "Charting" component.
    ''' </summary>
    Public WriteOnly Property SetUI() As Object
        Set(ByVal value As Object)
            _UI = value
        End Set
    End Property

    Public WriteOnly Property SetParentForm() As Object
        Set(ByVal value As Object)
            _parentForm = value
        End Set
    End Property

    Public WriteOnly Property SetActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
        Set(ByVal value As ZenroLin.belmemex.emax.ActiveTestData)
            _ATD = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True once the form is loaded and False if anything throws; in Delete mode with no
    ''' user-defined rows it leaves through Exit Function, so the result stays False and no row is
    ''' loaded.
    ''' </summary>
    Public Function FormInitialize(ByVal Type As Byte, ByVal graphType As Byte, ByVal speedType As Byte, ByVal ds As System.Data.DataSet, ByVal ampSelected As AmplitudeType) As Boolean

        Try
            Select Case Type
                Case Emax.AlarmFormType.Add
                    Me.Text = MultiLang.Translate("Add Alarm")
                Case Emax.AlarmFormType.Delete
                    Me.Text = MultiLang.Translate("Delete Alarm")
                Case Emax.AlarmFormType.Edit
                    Me.Text = MultiLang.Translate("Edit Alarm")
            End Select


            _charting = _UI.getComponentRef("Charting")

            _actionType = Type
            _graphType = graphType
            _alarmDS = ds

            If speedType = 2 Then       'need to multiply by 60 to get to RPMs base value for data is CPMs
                _speedMultiplier = 60
            End If

            ' Runs after _actionType is stored, because the captions and Apply state it sets
            ' depend on it.
            SetActionTypeDefaults()

            'set position array and get selected position
            Dim rows() As System.Data.DataRow
            Dim i As Integer
            ' The row already flagged BandSelected gives the starting position; with no flagged
            ' row the form opens on position 1.
            rows = _alarmDS.Tables("BandAlarms").Select("BandSelected=True")
            If rows.Length = 0 Then     'default for initial opening
                _selectedItem = 1
            Else
                _selectedItem = CShort(rows(0).Item("LCOrderSeq"))
            End If

            rows = _alarmDS.Tables("BandAlarms").Select()
            _totalBandsCnt = CShort(rows.Length)

            'If an existing alarm is selected to be deleted, do not start with a user defined alarm, unless it's the only one
            If _actionType = emax.AlarmFormType.Delete And _selectedItem <= _ATD.demod.defaultBandAlarmCount Then
                ' Delete skips the default bands: with 3 defaults, a selection of 2 and 5 rows,
                ' the form starts on 4; with only 3 rows, 4 exceeds the count and initialisation
                ' stops.
                _selectedItem = _ATD.demod.defaultBandAlarmCount + 1
                If _selectedItem > _totalBandsCnt Then
                    Exit Function
                End If
            End If

            'cboPOsition is set to start with a user defined alarm
            For i = _ATD.demod.defaultBandAlarmCount + 1 To _totalBandsCnt
                ' The combo lists only user positions, from defaultBandAlarmCount + 1 up to the
                ' row count, e.g. 4 and 5 for 3 defaults and 5 rows, so index 0 stands for
                ' position 4, as LoadBandAlarm expects.
                Me.cboPosition.Items.Add(i)
            Next i

            LoadBandAlarm()

            If _ATD.demod.Spec.PlotMode = _ATD.demod.Spec.dBPlot Then
                _allowNegNums = True
            End If

            _ampTypeSelected = ampSelected
            SetupControlsForAmplitudeType()

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The DB type disables the alarm and alert boxes and hides Apply; Line enables them. Disabled
    ''' boxes are skipped by the level check in VerifyAlarmData and by UpdateAlarmDS, so their row
    ''' values stay unchanged.
    ''' </summary>
    Private Sub SetupControlsForAmplitudeType()
        If _ampTypeSelected = AmplitudeType.DB Then
            Me.txtAlert.Enabled = False
            Me.txtAlarm.Enabled = False
            Me.cmdApply.Visible = False
        ElseIf _ampTypeSelected = AmplitudeType.Line Then
            Me.txtAlert.Enabled = True
            Me.txtAlarm.Enabled = True
            Me.cmdApply.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Clears the boxes, moves the BandSelected flag to the row at _selectedItem, fills the boxes
    ''' and labels from it, and picks box or label for each field. Any exception is swallowed, so if
    ''' no row matches _selectedItem the fields remain blank.
    ''' </summary>
    Private Sub LoadBandAlarm()
        Dim rows() As System.Data.DataRow
        Dim enUSculture As System.Globalization.CultureInfo
        Try

            Me.txtName.Text = ""
            Me.txtCenter.Text = ""
            Me.txtRange.Text = ""
            Me.txtAlarm.Text = ""
            Me.txtAlert.Text = ""
            Me.txtPeakLevel.Text = ""
            Me.txtPeakFreq.Text = ""

            'there can be only 1 selected
            rows = _alarmDS.Tables("BandAlarms").Select("BandSelected=True")
            If rows.Length > 0 Then rows(0).Item("BandSelected") = False

            'now select current one
            rows = _alarmDS.Tables("BandAlarms").Select("LCOrderSeq ='" & _selectedItem & "'")
            rows(0).Item("BandSelected") = True
            If _selectedItem > _ATD.demod.defaultBandAlarmCount Then
                'since default items can not be selected, don't need to remove one from difference
                Me.cboPosition.SelectedIndex = Val(rows(0).Item("LCOrderSeq")) - (_ATD.demod.defaultBandAlarmCount + 1)
                Me.cboPosition.Text = Me.cboPosition.SelectedItem
            Else
                ' Default positions are not in the combo list, so only its text is set.
                Me.cboPosition.Text = rows(0).Item("LCOrderSeq")
                _selectedItem = Val(rows(0).Item("LCOrderSeq"))     'use selected to incase it's a deleted one
            End If

            Me.txtName.Text = rows(0).Item("BandName")

            ' The current thread culture is used both to parse the stored values and to format
            ' them.
            enUSculture = Threading.Thread.CurrentThread.CurrentCulture
            ' The stored value times the multiplier is turned into text, parsed again and printed
            ' with up to four decimals, e.g. 25.5 times 60 shows as "1530".
            Me.txtCenter.Text = Single.Parse((rows(0).Item("centerFreq") * _speedMultiplier), enUSculture).ToString("0.####", enUSculture)
            Me.txtRange.Text = Single.Parse((rows(0).Item("freqRange") * _speedMultiplier), enUSculture).ToString("0.####", enUSculture)

            ' A graph type of 1 reads the plain level columns and any other value reads the dB
            ' columns. A stored 0 leaves the box empty, so an unset level and a zero level look
            ' the same.
            If _graphType = 1 Then
                If rows(0).Item("alarmLevel") <> 0 Then Me.txtAlarm.Text = Single.Parse(rows(0).Item("alarmLevel"), enUSculture).ToString("0.####", enUSculture)
                If rows(0).Item("alertLevel") <> 0 Then Me.txtAlert.Text = Single.Parse(rows(0).Item("alertLevel"), enUSculture).ToString("0.####", enUSculture)
                If rows(0).Item("PeakLevel") <> 0 Then Me.txtPeakLevel.Text = Single.Parse(rows(0).Item("PeakLevel"), enUSculture).ToString("0.####", enUSculture)
                If rows(0).Item("PeakFreq") <> 0 Then Me.txtPeakFreq.Text = Single.Parse((rows(0).Item("PeakFreq") * _speedMultiplier), enUSculture).ToString("0.####", enUSculture)
            Else
                If rows(0).Item("dBalarmLevel") <> 0 Then Me.txtAlarm.Text = Single.Parse(rows(0).Item("dBalarmLevel"), enUSculture).ToString("0.####", enUSculture)
                If rows(0).Item("dBalertLevel") <> 0 Then Me.txtAlert.Text = Single.Parse(rows(0).Item("dBalertLevel"), enUSculture).ToString("0.####", enUSculture)
                If rows(0).Item("dBPeakLevel") <> 0 Then Me.txtPeakLevel.Text = Single.Parse(rows(0).Item("dBPeakLevel"), enUSculture).ToString("0.####", enUSculture)
                If rows(0).Item("dBPeakFreq") <> 0 Then Me.txtPeakFreq.Text = Single.Parse((rows(0).Item("dBPeakFreq") * _speedMultiplier), enUSculture).ToString("0.####", enUSculture)
            End If

            rows(0).Item("BandSelected") = True

            Dim visbleBox As Boolean = False
            'Set changeable entry fields to show textbox instead of label
            'if selected position is a define one, then is not editable and can be shown as text
            If _selectedItem > _ATD.demod.defaultBandAlarmCount And _actionType <> emax.AlarmFormType.Delete Then
                visbleBox = True
            End If

            ' In Delete mode alarm and alert appear as labels only; in every other mode the boxes
            ' are shown.
            If _actionType = emax.AlarmFormType.Delete Then
                Me.txtAlarm.Visible = False
                Me.lblAlarmVal.Visible = True
                Me.txtAlert.Visible = False
                Me.lblAlertVal.Visible = True
            Else
                Me.txtAlarm.Visible = True
                Me.lblAlarmVal.Visible = False
                Me.txtAlert.Visible = True
                Me.lblAlertVal.Visible = False
            End If
            ' The labels copy the box text after loading, so whichever control is visible shows
            ' the same value.
            Me.lblAlarmVal.Text = Me.txtAlarm.Text
            Me.lblAlertVal.Text = Me.txtAlert.Text

            'all non-entrybox controls are for display info only
            Me.txtPeakLevel.Visible = False
            ' Peak values are display only; UpdatePeaks writes to these labels without touching
            ' the row.
            Me.lblPeakLevelVal.Visible = True
            Me.lblPeakLevelVal.Text = Me.txtPeakLevel.Text
            Me.txtPeakFreq.Visible = False
            Me.lblPeakFreqVal.Visible = True
            Me.lblPeakFreqVal.Text = Me.txtPeakFreq.Text

            'change the bookend labels to textbox if user selection is being displayed
            Me.txtName.Visible = visbleBox
            Me.lblNameVal.Visible = Not (visbleBox)
            Me.lblNameVal.Text = Me.txtName.Text

            Me.txtCenter.Visible = visbleBox
            Me.lblCenterVal.Visible = Not (visbleBox)
            Me.lblCenterVal.Text = Me.txtCenter.Text

            Me.txtRange.Visible = visbleBox
            Me.lblRangeVal.Visible = Not (visbleBox)
            Me.lblRangeVal.Text = Me.txtRange.Text

            Me.cboPosition.Visible = visbleBox
            Me.lblPositionVal.Visible = Not (visbleBox)
            Me.lblPositionVal.Text = Me.cboPosition.Text

            ' Filling the boxes fires the shared TextChanged handler, which enables Apply in Edit
            ' mode, so Apply is switched off again once loading ends.
            Me.cmdApply.Enabled = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Add hides the selection panel so the user cannot step between rows; Edit keeps the designer
    ''' defaults.
    ''' </summary>
    Private Sub SetActionTypeDefaults()
        Select Case _actionType
            Case emax.AlarmFormType.Add
                Me.cmdOK.Text = MultiLang.Translate("Add")
                Me.cmdApply.Enabled = False
                Me.PanelAlarmSelection.Visible = False
            Case emax.AlarmFormType.Delete
                Me.cmdOK.Text = MultiLang.Translate("Delete")
                Me.cmdApply.Enabled = False
        End Select
    End Sub

    ''' <summary>
    ''' A failed check or a failed parent call leaves through Exit Sub, so the form stays open with
    ''' the user's entries; Edit with Apply off just closes.
    ''' </summary>
    Private Sub OK_Selected()
        Select Case _actionType
            Case emax.AlarmFormType.Add
                If Not VerifyAlarmData() Then Exit Sub

                ' VerifyAlarmData has already written the entries into the selected row, so the
                ' parent reads them from the DataSet.
                If _parentForm.AddNewBandAlarm(_alarmDS) = False Then
                    InformUser.Exception(MultiLang.Translate("An error occurred while attempting to add the band alarm"), Nothing, "Error")
                    Exit Sub
                End If
            Case emax.AlarmFormType.Delete
                ' Delete does no field check; the row flagged BandSelected is the one shown.
                If _parentForm.DeleteSelectedBandAlarm(_alarmDS) = False Then Exit Sub
            Case Else
                'will be edit or view
                If Me.cmdApply.Enabled = True Then
                    'need to verify values
                    If Not VerifyAlarmData() Then Exit Sub
                    If _parentForm.EditBandAlarm(_alarmDS) = False Then Exit Sub

                    LoadBandAlarm()
                End If
        End Select

        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        OK_Selected()
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click

        ' The row is already changed in the DataSet when EditBandAlarm is called, whatever that
        ' call returns.
        If Not VerifyAlarmData() Then Exit Sub
        ' LoadBandAlarm runs only when the edit succeeds, and Apply then stays disabled because of
        ' the reload.
        If _parentForm.EditBandAlarm(_alarmDS) = True Then
            cmdApply.Enabled = False
            LoadBandAlarm()
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Steps back with wraparound, from 1 to the last row; pending edits are first offered for
    ''' saving and Cancel keeps the user on the current row.
    ''' </summary>
    Private Sub cmdPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrev.Click
        If Me.cmdApply.Enabled = True Then
            If PromptUserToApplyChanges() = False Then          'user wants to keep current edit
                Exit Sub
            End If
        End If

        If _selectedItem > 1 Then
            _selectedItem = (_selectedItem - 1)
        Else
            _selectedItem = _totalBandsCnt
        End If

        'if this is for delete action, we need to start with the defined bands and then go to user defined ones
        If _actionType = emax.AlarmFormType.Delete And _selectedItem <= (_ATD.demod.defaultBandAlarmCount) Then
            _selectedItem = _totalBandsCnt
        End If

        ' The parent is told of the new position before the row is reloaded here.
        _parentForm.selectBandAlarm(_selectedItem)
        LoadBandAlarm()
        cmdApply.Enabled = False
    End Sub

    ''' <summary>
    ''' Steps forward with wraparound from the last row to 1, with the same prompt for pending edits
    ''' as cmdPrev_Click.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        If Me.cmdApply.Enabled = True Then
            If PromptUserToApplyChanges() = False Then          'user wants to keep current edit
                Exit Sub
            End If
        End If

        If _selectedItem < _totalBandsCnt Then
            _selectedItem = (_selectedItem + 1)
        Else
            _selectedItem = 1
        End If

        'if this is for delete action, we need to start with the defined bands and then go to user defined ones
        If _actionType = emax.AlarmFormType.Delete And (_selectedItem <= _ATD.demod.defaultBandAlarmCount) Then
            ' In Delete mode wrapping to 1 moves on to the first user row, e.g. 5 then 1 becomes 4
            ' with 3 defaults.
            _selectedItem = _ATD.demod.defaultBandAlarmCount + 1
        End If

        _parentForm.selectBandAlarm(_selectedItem)
        LoadBandAlarm()
        cmdApply.Enabled = False
    End Sub

    ''' <summary>
    ''' True lets the caller move to another row. Cancel, a failed check or a failed edit reach the
    ''' end without a Return, so the result is False.
    ''' </summary>
    Private Function PromptUserToApplyChanges() As Boolean
        Dim vbhResponse As MsgBoxResult

        Try
            vbhResponse = System.Windows.Forms.MessageBox.Show(MultiLang.Translate("Do you wish to apply your changes?  No, will result in changes being lost"), MultiLang.Translate("Apply Changes?"), Windows.Forms.MessageBoxButtons.YesNoCancel)

            Select Case vbhResponse
                Case MsgBoxResult.Cancel
                    'do nothing
                Case MsgBoxResult.Yes
                    If Not VerifyAlarmData() Then Exit Function
                    If _parentForm.EditBandAlarm(_alarmDS) = True Then
                        LoadBandAlarm()
                        cmdApply.Enabled = False
                        Return True
                    End If
                Case MsgBoxResult.No
                    Return True
            End Select
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Collects numbered messages after two header slots: with a missing name and range, slot 2
    ''' holds "1) ..." and slot 3 holds "2) ...". On success it saves the entries into the DataSet
    ''' through UpdateAlarmDS, so calling it is also the save step.
    ''' </summary>
    Private Function VerifyAlarmData() As Boolean
        'This function verifies the bandwidth information is correct
        'primary focus is if information is onscreen when operator exits, that this information is not lost

        Dim ErrorMsg(5) As String
        Dim j As Integer = 1
        Dim errorOccurred As Boolean

        Try
            ErrorMsg(0) = MultiLang.Translate("Invalid entry.")
            ErrorMsg(1) = MultiLang.Translate("Please correct the following entry error(s) before continuing.")

            If Me.txtName.Enabled = True Then
                If Me.txtName.Text = "" Then
                    j = j + 1
                    ErrorMsg(j) = CStr(j - 1) & MultiLang.Translate(") Alarm name is required.")
                End If
            End If

            If Not IsInputValid(Me.txtCenter) Then
                j = j + 1
                ErrorMsg(j) = CStr(j - 1) & MultiLang.Translate(") Center must be greater then 0(zero).")

            End If

            If Not IsInputValid(Me.txtRange) Then
                j = j + 1
                ErrorMsg(j) = CStr(j - 1) & MultiLang.Translate(") Range must be greater then 0(zero).")
            End If

            ' Levels are compared only when both boxes are enabled. An alarm of 0 skips the test,
            ' while an alarm of 2 with an alert of 3 is an error. Both plot modes use the same
            ' comparison, and only the message differs.
            If Me.txtAlert.Enabled And Me.txtAlarm.Enabled Then
                Dim alarmLevel As Double = MultiLang.TVal(Me.txtAlarm.Text)
                Dim alertLevel As Double = MultiLang.TVal(Me.txtAlert.Text)

                Select Case _ATD.demod.Spec.PlotMode
                    Case _ATD.demod.Spec.LinearPlot
                        'ensure amplitude is true peak for line (line has no -to+, it's 0 to +)
                        If alarmLevel <> 0 And alarmLevel < alertLevel Then
                            j = j + 1
                            ErrorMsg(j) = CStr(j - 1) & MultiLang.Translate(") Alarm level must be greater than Alert level.")

                        End If

                    Case _ATD.demod.Spec.dBPlot
                        'for digital signals is dbl -to+ so value will be negative
                        If alarmLevel <> 0 And alarmLevel < alertLevel Then
                            j = j + 1
                            ErrorMsg(j) = CStr(j - 1) & MultiLang.Translate(") Alarm db level must be less than Alert level.")

                        End If
                End Select
            End If

            ' j starts at 1 and grows by one per error, so a value above 1 means at least one
            ' message was added.
            If j > 1 Then
                'error occurred so do not save and let user handle the error
                Dim frmdlg As New FormOKMessageBox
                frmdlg.FormInitialize(ErrorMsg)
                frmdlg.StartPosition = FormStartPosition.CenterParent
                frmdlg.ShowDialog()
                errorOccurred = True
            End If

            If Not errorOccurred Then
                'no error occurred so save and continue
                UpdateAlarmDS()

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Rejects an empty box or one whose value TVal reads as zero; any other value, negatives
    ''' included, passes. A disabled box reaches the end without a Return, so the result is False
    ''' and it is reported as an error.
    ''' </summary>
    Private Function IsInputValid(ByRef tbox As System.Windows.Forms.TextBox) As Boolean
        'check validity on controls that are enabled for entry

        Try
            If tbox.Enabled = True Then
                If MultiLang.TVal(tbox.Text) = 0 Or tbox.Text.Equals(String.Empty) Then
                    Return False
                End If
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes the enabled boxes into the row at _selectedItem. Frequencies are divided back to the
    ''' base unit, e.g. 1500 with a multiplier of 60 is stored as 25. Levels go to the plain level
    ''' columns only. Errors are shown and rethrown, and VerifyAlarmData turns them into False.
    ''' </summary>
    Private Sub UpdateAlarmDS()
        Dim rows() As System.Data.DataRow

        Try
            'We know only one record is selected so get it
            rows = _alarmDS.Tables("BandAlarms").Select("LCOrderSeq='" & _selectedItem & "'")
            If rows.Length = 1 Then
                If Me.cboPosition.Enabled Then
                    ' The row's LCOrderSeq follows the chosen position, and _selectedItem moves
                    ' with it so the next LoadBandAlarm finds the same row.
                    _selectedItem = CShort(MultiLang.TVal(Me.cboPosition.Text))
                    rows(0).Item("LCOrderSeq") = _selectedItem
                End If

                If Me.txtName.Enabled = True Then rows(0).Item("BandName") = Me.txtName.Text
                If Me.txtCenter.Enabled = True Then rows(0).Item("centerFreq") = MultiLang.TVal(Me.txtCenter.Text) / _speedMultiplier
                If Me.txtRange.Enabled = True Then rows(0).Item("freqRange") = MultiLang.TVal(Me.txtRange.Text) / _speedMultiplier
                If Me.txtAlarm.Enabled = True Then rows(0).Item("alarmLevel") = MultiLang.TVal(Me.txtAlarm.Text)
                If Me.txtAlert.Enabled = True Then rows(0).Item("alertLevel") = MultiLang.TVal(Me.txtAlert.Text)
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Blocks typing so the position changes only by picking from the list; a keystroke still
    ''' counts as an edit in Edit mode.
    ''' </summary>
    Private Sub cboPosition_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboPosition.KeyPress
        'do not allow keyboard change of value in combobox
        e.Handled = True
        If _actionType = emax.AlarmFormType.Edit Then
            Me.cmdApply.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Leaving the centre or range box recomputes the peak labels for the new band.
    ''' </summary>
    Private Sub txtRange_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCenter.LostFocus, txtRange.LostFocus
        UpdatePeaks()
    End Sub

    Private Sub txtName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtName.KeyPress
        If _actionType = emax.AlarmFormType.Edit Then
            Me.cmdApply.Enabled = True
        End If
    End Sub

    Private Sub txtCenter_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCenter.KeyPress, txtRange.KeyPress

    End Sub

    Private Sub txtAlarm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlarm.KeyPress, txtPeakLevel.KeyPress, txtPeakFreq.KeyPress, txtAlert.KeyPress

    End Sub

    ''' <summary>
    ''' One handler for every editable field; any change in Edit mode enables Apply, including
    ''' changes made while LoadBandAlarm fills the boxes.
    ''' </summary>
    Private Sub cboPosition_Click(sender As Object, e As EventArgs) Handles txtAlert.TextChanged, txtAlarm.TextChanged, txtName.TextChanged, txtCenter.TextChanged, txtRange.TextChanged, txtPeakFreq.TextChanged, txtPeakLevel.TextChanged, cboPosition.Click, cboPosition.TextChanged
        If _actionType = emax.AlarmFormType.Edit Then
            Me.cmdApply.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Turns the displayed centre and range into band limits in the base unit, e.g. centre 1500,
    ''' range 60 and multiplier 60 give 24 to 26. It takes the spectrum data with the highest range
    ''' and searches the linear or dB array by plot mode. Errors are ignored and the labels keep
    ''' their old text.
    ''' </summary>
    Private Sub UpdatePeaks()
        Dim CenterMinusRange As Single
        Dim CenterPlusRange As Single
        Dim PeakFreq As Double
        Dim PeakLevel As Double
        Dim Data() As Single = Nothing
        Dim dB() As Single = Nothing
        Dim Max As Integer = 0
        Try

            CenterMinusRange = CSng((MultiLang.TVal(Me.txtCenter.Text) - MultiLang.TVal(Me.txtRange.Text)) / _speedMultiplier)
            CenterPlusRange = CSng((MultiLang.TVal(Me.txtCenter.Text) + MultiLang.TVal(Me.txtRange.Text)) / _speedMultiplier)

            BandAlarmCalculations.getDataWithHighestRange(Data, dB, Max, _ATD.demod.dsDemodSpectrumData)
            If _ATD.demod.Spec.PlotMode = _ATD.demod.Spec.LinearPlot Then
                BandAlarmCalculations.FindPeak(Data, Max, CenterMinusRange, _
                    CenterPlusRange, PeakFreq, PeakLevel, _
                     _ATD.demod.SampFreq, _ATD.demod.SampFreqFactor)
            Else
                BandAlarmCalculations.FindPeak(dB, Max, CenterMinusRange, _
                   CenterPlusRange, PeakFreq, PeakLevel, _
                    _ATD.demod.SampFreq, _ATD.demod.SampFreqFactor)
            End If

            ' The "#.####" format prints a zero result as an empty string, so a band with no peak
            ' shows blank labels.
            Me.lblPeakFreqVal.Text = Double.Parse((PeakFreq * _speedMultiplier), Threading.Thread.CurrentThread.CurrentCulture).ToString("#.####", Threading.Thread.CurrentThread.CurrentCulture)
            Me.lblPeakLevelVal.Text = Double.Parse(PeakLevel, Threading.Thread.CurrentThread.CurrentCulture).ToString("#.####", Threading.Thread.CurrentThread.CurrentCulture)

        Catch ex As Exception

        End Try
    End Sub

End Class
