' Wires the advanced channel configuration form's inputs to its per-slot channel item data for
' slots 1 to 4. Text boxes and combo boxes write their value into the channel item table through
' setDataSetChannelItemValue, keyed by slot number and column name, and then call
' buildCalculatedLabels so the derived labels follow each edit. Each of those writes and rebuilds
' waits for _finishedBuildingEntireForm, except the fallback to 1 after a non-numeric physical
' configuration entry. Key filters on the physical configuration combos check _dtChannelItems to
' block typing for some application types. Other handlers save the trigger duration to a text
' file, switch back to the basic configuration form and toggle a diagnostic marker file.
Imports System.IO

Imports ZenroLinVB

Partial Public Class FormEAC_SCMConfigurationAdvanced
    Inherits Global.belmemex.util.BelmemexForm

    'this controls for the form and from an outside sources what object collection should be used


    ' Set Sensor Output Rating
    Private Sub txtBoxSensorOutRating_slot3_TextChanged(sender As Object, e As EventArgs) Handles txtBoxSensorOutRating_slot3.TextChanged

        'set value and reload labels
        Try
            ' While _finishedBuildingEntireForm is false, text changes are neither stored nor used
            ' to rebuild labels. Once it is true, the value is stored in slot 3's channel item
            ' before the labels are rebuilt, and any exception from either call is discarded
            ' without feedback.
            If _finishedBuildingEntireForm Then
                setDataSetChannelItemValue(3, "sensor_output_rating", txtBoxSensorOutRating_slot3.Text)

                buildCalculatedLabels()
            End If
        Catch ex As Exception

        End Try

    End Sub


    ' Set Sensor Output Rating
    Private Sub txtBoxSensorOutRating_slot4_TextChanged(sender As Object, e As EventArgs) Handles txtBoxSensorOutRating_slot4.TextChanged

        'set value and reload labels
        Try
            ' Follows the slot 3 handler, writing into slot 4's sensor_output_rating.
            If _finishedBuildingEntireForm Then
                setDataSetChannelItemValue(4, "sensor_output_rating", txtBoxSensorOutRating_slot4.Text)
                buildCalculatedLabels()
            End If
        Catch ex As Exception

        End Try


    End Sub

    ' Set Sensor Input Rating
    Private Sub txtBoxSensorInRating_slot1_TextChanged(sender As Object, e As EventArgs) Handles txtBoxSensorInRating_slot1.TextChanged
        'PDM-2488
        Try
            ' Input ratings go to the sensor_input_rating column, kept apart from the output
            ' rating. The raw text is passed on with no numeric check here.
            If _finishedBuildingEntireForm Then
                setDataSetChannelItemValue(1, "sensor_input_rating", txtBoxSensorInRating_slot1.Text)
                buildCalculatedLabels()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub txtBoxSensorInRating_slot2_TextChanged(sender As Object, e As EventArgs) Handles txtBoxSensorInRating_slot2.TextChanged
        'PDM-2488
        Try
            ' Follows slot 1, targeting slot 2's sensor_input_rating.
            If _finishedBuildingEntireForm Then
                setDataSetChannelItemValue(2, "sensor_input_rating", txtBoxSensorInRating_slot2.Text)
                buildCalculatedLabels()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Follows slot 1, targeting slot 3's sensor_input_rating.
    ''' </summary>
    Private Sub txtBoxSensorInRating_slot3_TextChanged(sender As Object, e As EventArgs) Handles txtBoxSensorInRating_slot3.TextChanged
        'PDM-2488
        Try
            If _finishedBuildingEntireForm Then
                setDataSetChannelItemValue(3, "sensor_input_rating", txtBoxSensorInRating_slot3.Text)
                buildCalculatedLabels()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Follows slot 1, targeting slot 4's sensor_input_rating.
    ''' </summary>
    Private Sub txtBoxSensorInRating_slot4_TextChanged(sender As Object, e As EventArgs) Handles txtBoxSensorInRating_slot4.TextChanged
        'PDM-2488
        Try
            If _finishedBuildingEntireForm Then
                setDataSetChannelItemValue(4, "sensor_input_rating", txtBoxSensorInRating_slot4.Text)
                buildCalculatedLabels()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub txtSensorRatio_slot3_TextChanged(sender As Object, e As EventArgs) Handles txtSensorRatio_slot3.TextChanged
        'PDM-2488
        Try
            ' Unlike the rating boxes, a ratio edit writes nothing to the channel items; it only
            ' triggers a label rebuild.
            If _finishedBuildingEntireForm Then
                buildCalculatedLabels()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub txtSensorRatio_slot4_TextChanged(sender As Object, e As EventArgs) Handles txtSensorRatio_slot4.TextChanged
        'PDM-2488
        Try
            If _finishedBuildingEntireForm Then
                buildCalculatedLabels()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub txtSensorRatio_slot2_TextChanged(sender As Object, e As EventArgs) Handles txtSensorRatio_slot2.TextChanged
        'PDM-2488
        Try
            If _finishedBuildingEntireForm Then
                buildCalculatedLabels()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Slot 1's ratio box follows the slots 2 to 4 handlers: rebuild only, no stored value.
    ''' </summary>
    Private Sub txtSensorRatio_slot1_TextChanged(sender As Object, e As EventArgs) Handles txtSensorRatio_slot1.TextChanged
        'PDM-2488
        Try
            If _finishedBuildingEntireForm Then
                buildCalculatedLabels()
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' A phase configuration change also only rebuilds the labels. SelectedIndexChanged fires as
    ''' well when the index is set from code, and the build flag filters those calls out until the
    ''' form is built.
    ''' </summary>
    Private Sub comboPhaseConfig_slot1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboPhaseConfig_slot1.SelectedIndexChanged
        'PDM-2488
        Try
            If _finishedBuildingEntireForm Then
                buildCalculatedLabels()

            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub comboPhaseConfig_slot2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboPhaseConfig_slot2.SelectedIndexChanged
        'PDM-2488
        Try
            If _finishedBuildingEntireForm Then
                buildCalculatedLabels()

            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub comboPhaseConfig_slot3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboPhaseConfig_slot3.SelectedIndexChanged
        'PDM-2488
        Try
            If _finishedBuildingEntireForm Then
                buildCalculatedLabels()

            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub comboPhaseConfig_slot4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboPhaseConfig_slot4.SelectedIndexChanged
        'PDM-2488
        Try
            If _finishedBuildingEntireForm Then
                buildCalculatedLabels()

            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' 2267 added text change event to make it easy for automation to get the latest updated value
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>

    Private Sub tbTriggerDuration_TextChanged(sender As Object, e As EventArgs) Handles tbTriggerDuration.TextChanged
        'build path for file location
        Dim configUpDirectory As String = System.IO.Directory.GetParent(System.Reflection.Assembly.GetExecutingAssembly().Location).ToString()
        ' The file sits beside the executing assembly, not in the UI assembly location that the
        ' diagnostic marker below uses. These path lines run before the Try, so their exceptions
        ' are not caught here.
        Dim fileLocation As String = System.IO.Path.Combine(configUpDirectory, "triggerduration.txt")
        Try

        If System.IO.File.Exists(fileLocation) Then

        Else
            ' Create returns an open stream; disposing it at once releases the handle so that
            ' WriteAllText can open the file.
            Dim fs As System.IO.FileStream = System.IO.File.Create(fileLocation)
            fs.Dispose()
        End If
        'write current value to file
        System.IO.File.WriteAllText(fileLocation, "")
        ' WriteAllText replaces the whole content, so the file holds only the latest text. For
        ' example, typing 2 then 5 leaves 25. I/O and access-denied errors are swallowed, but
        ' other exception types still propagate.
        System.IO.File.WriteAllText(fileLocation, tbTriggerDuration.Text)
        Catch ex As IOException

        Catch ex As UnauthorizedAccessException

        End Try
    End Sub


    Private Sub comboSCMConfig_slot2_KeyDown(sender As Object, e As KeyEventArgs) Handles comboSCMConfig_slot2.KeyDown
        'PDM-2488

    End Sub

    Private Sub comboSCMConfig_slot1_KeyDown(sender As Object, e As KeyEventArgs) Handles comboSCMConfig_slot1.KeyDown
        'PDM-2488

    End Sub

    Private Sub comboSCMConfig_slot2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles comboSCMConfig_slot2.KeyPress
        'PDM-2488
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> "." AndAlso e.KeyChar <> ControlChars.Back Then
            ' Digits, '.' and backspace pass the first test. Any other key, for example 'a' or
            ' '-', is rejected by marking it handled.
            e.Handled = True
            ' Ignore non-numeric chars other than backspace
        Else
            ' For an allowed key, the first channel item row for slot 2 with a non-zero
            ' application_type decides. If its application_type is 1, the key is rejected too,
            ' backspace included, so such a slot cannot be edited by typing. If no such row
            ' exists, the key goes through.
            Dim row As DataRow = (From column In _dtChannelItems.Rows Where column("slot") = "2" And column("application_type") <> 0).FirstOrDefault

            If row IsNot Nothing AndAlso row("application_type") = "1" Then
                e.Handled = True
            End If
        End If


    End Sub

    Private Sub comboSCMConfig_slot2_TextChanged(sender As Object, e As EventArgs) Handles comboSCMConfig_slot2.TextChanged
        'PDM-2488
        Dim value As String = comboSCMConfig_slot2.Text.Trim
        ' TextChanged fires on each keystroke and on code assignments. A trimmed numeric value
        ' such as " 2.5 " is stored as "2.5" and the labels are rebuilt, subject to the build
        ' flag.
        If IsNumeric(value) Then
            Try
                If _finishedBuildingEntireForm Then
                    setDataSetChannelItemValue(2, "scm_physical_configuration_value", value)
                    buildCalculatedLabels()
                End If
            Catch ex As Exception

            End Try

        Else
            ' A non-numeric value shows a message and falls back to 1. This includes an empty box
            ' after the last digit is deleted.
            MessageBox.Show(String.Format("Not a number {0}", value))

            ' Assigning Text raises TextChanged again. "1" is numeric, so the re-entered handler
            ' stores it once more through the guarded path.
            comboSCMConfig_slot2.Text = "1"
            ' This write runs outside the Try and ignores the build flag, so it also happens while
            ' the form is still being built.
            setDataSetChannelItemValue(2, "scm_physical_configuration_value", "1")

        End If
    End Sub

    Private Sub comboSCMConfig_slot1_TextChanged(sender As Object, e As EventArgs) Handles comboSCMConfig_slot1.TextChanged
        'PDM-2488
        Dim value As String = comboSCMConfig_slot1.Text.Trim
        ' Same numeric rule and fallback to 1 as slot 2, applied to slot 1's channel item.
        If IsNumeric(value) Then
            Try
                If _finishedBuildingEntireForm Then
                    setDataSetChannelItemValue(1, "scm_physical_configuration_value", value)
                    buildCalculatedLabels()
                End If

            Catch ex As Exception

            End Try

        Else
            MessageBox.Show(String.Format("Not a number {0}", value))

            comboSCMConfig_slot1.Text = "1"
            setDataSetChannelItemValue(1, "scm_physical_configuration_value", "1")

        End If

    End Sub

    Private Sub comboSCMConfig_slot1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles comboSCMConfig_slot1.KeyPress
        'PDM-2488
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> "." AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
            ' Ignore non-numeric chars other than backspace
        Else
            ' Same lookup as slot 2: a slot 1 row whose application_type is 1 blocks all typed
            ' keys.
            Dim row As DataRow = (From column In _dtChannelItems.Rows Where column("slot") = "1" And column("application_type") <> 0).FirstOrDefault

            If row IsNot Nothing AndAlso row("application_type") = "1" Then
                e.Handled = True
            End If
        End If

    End Sub

    Private Sub comboSCMConfig_slot3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles comboSCMConfig_slot3.KeyPress
        'PDM-2488
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> "." AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
            ' Ignore non-numeric chars other than backspace
        Else
            ' Slot 3 version of the application_type check; with no matching row, typing stays
            ' allowed.
            Dim row As DataRow = (From column In _dtChannelItems.Rows Where column("slot") = "3" And column("application_type") <> 0).FirstOrDefault

            If row IsNot Nothing AndAlso row("application_type") = "1" Then
                e.Handled = True
            End If
        End If

    End Sub

    Private Sub comboSCMConfig_slot3_TextChanged(sender As Object, e As EventArgs) Handles comboSCMConfig_slot3.TextChanged
        'PDM-2488
        Dim value As String = comboSCMConfig_slot3.Text.Trim
        ' Same numeric rule and fallback to 1 as slot 2, for slot 3.
        If IsNumeric(value) Then
            Try
                If _finishedBuildingEntireForm Then
                    setDataSetChannelItemValue(3, "scm_physical_configuration_value", value)
                    buildCalculatedLabels()
                End If

            Catch ex As Exception

            End Try

        Else
            MessageBox.Show(String.Format("Not a number {0}", value))

            comboSCMConfig_slot3.Text = "1"
            setDataSetChannelItemValue(3, "scm_physical_configuration_value", "1")

        End If
    End Sub

    Private Sub comboSCMConfig_slot4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles comboSCMConfig_slot4.KeyPress
        'PDM-2488
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> "." AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
            ' Ignore non-numeric chars other than backspace
        Else
            ' Slot 4 version of the application_type check.
            Dim row As DataRow = (From column In _dtChannelItems.Rows Where column("slot") = "4" And column("application_type") <> 0).FirstOrDefault

            If row IsNot Nothing AndAlso row("application_type") = "1" Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub comboSCMConfig_slot4_TextChanged(sender As Object, e As EventArgs) Handles comboSCMConfig_slot4.TextChanged
        'PDM-2488
        Dim value As String = comboSCMConfig_slot4.Text.Trim
        ' Same numeric rule and fallback to 1 as slot 2, for slot 4.
        If IsNumeric(value) Then
            Try
                If _finishedBuildingEntireForm Then
                    setDataSetChannelItemValue(4, "scm_physical_configuration_value", value)
                    buildCalculatedLabels()
                End If

            Catch ex As Exception

            End Try

        Else
            MessageBox.Show(String.Format("Not a number {0}", value))

            comboSCMConfig_slot4.Text = "1"
            setDataSetChannelItemValue(4, "scm_physical_configuration_value", "1")

        End If
    End Sub

    ''' <summary>
    ''' Builds a fresh basic configuration form from this form's shared references and identifiers,
    ''' passing Nothing as the last argument. The assembly location is set before init(True) is
    ''' called, and the new form is shown before this one closes.
    ''' </summary>
    Private Sub Button19_Click(sender As Object, e As EventArgs) Handles Button19.Click

        'go back to the basic configuration page
        Dim frm As New FormEAC_SCMConfiguration(_refs, _channelUUID, _eacUUID, _correctTestSetupData, _AssetUUID, _AssetOrgSite, _driveEnabled, Nothing)
        frm.setAssemblyLocationRef = _assemblyLocation
        frm.init(True)
        frm.Show(False)

        Me.Close()

    End Sub

    Private Sub FormEAC_SCMConfigurationAdvanced_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' The Control bit is tested by masking, so Ctrl+Shift+H also matches. The key press only
        ' shows a translated message and changes no state here.
        If (e.Modifiers And Keys.Control) = Keys.Control Then
            If e.KeyCode = Keys.H Then
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Entering Diagnostic Mode"))
            End If
        End If
    End Sub

    Private Sub lblTitle_DoubleClick(sender As Object, e As EventArgs) Handles lblTitle.DoubleClick
        'PDM-2488
        If ModifierKeys = Keys.Control Then


            ' Unlike the form's Ctrl+H check, ModifierKeys must equal Control exactly, so a
            ' Ctrl+Shift double-click does nothing. The marker file is placed in the UI assembly
            ' location taken from _refs.
            Dim configUpDirectory As String = _refs.UI.getUiAssemblyLocation

            Dim fileName As String = "Mcegold.diag"
            Dim fileLocation As String = Path.Combine(configUpDirectory, fileName)

            ' The file's presence is the toggle. An existing file is deleted and a missing one is
            ' created, so each Ctrl double-click flips the mode. There is no Try here, so file
            ' errors propagate.
            If IO.File.Exists(fileLocation) Then
                IO.File.Delete(fileLocation)
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Diagnostic Mode Disabled...."))
            Else
                Dim fs As System.IO.FileStream = System.IO.File.Create(fileLocation)

                ' The stream is closed right away because only the file's existence matters;
                ' nothing is written into it.
                fs.Close()
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Welcome to Diagnostic Mode!"), Global.belmemex.util.MultiLang.Translate("Diagnositc Enabled"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End If

    End Sub



End Class
