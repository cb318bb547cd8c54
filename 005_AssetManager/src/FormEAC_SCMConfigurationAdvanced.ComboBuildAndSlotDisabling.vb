' Fills the phase-sequence and missing-current drop-downs for each of four slots from the shared
' _dtListValues table, and switches a slot's editing controls between a disabled and an enabled
' look. The build methods filter that table by ts_nc_id and an item code. They append captions the
' slot's combo does not yet hold, select the caption whose ts_index matches index_val, and then
' set a per-slot built flag. The disable methods paint each slot panel cyan, hide the control it
' hosts and write N/A into labels. The enable methods paint the panels white, show the controls
' again and reset the description labels.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO
Imports FarPoint.Win.Spread
Imports BelteDor
Imports ZenroLinVB
Imports ZenroLin
Imports System.Data.SqlClient
Imports FarPoint.Win.Spread.CellType
Imports belmemex.util
Imports AssetManager.DefinitionProcessLayer
Partial Public Class FormEAC_SCMConfigurationAdvanced
    Inherits Global.belmemex.util.BelmemexForm

#Region "Build Combo Boxes"


    ''' <summary>
    ''' slot_number chooses one of four code paths. A value outside 1 to 4 matches no Case, so
    ''' nothing is added, selected or flagged. The four cases differ only in which combo and which
    ''' built flag they touch, so a change to one case usually has to be repeated in the other
    ''' three.
    ''' </summary>
    Private Sub BuildPhaseSequenceCombo(ByVal ts_nc_id As String, ByVal index_val As String, ByVal slot_number As Integer)
        Select Case slot_number
            Case 1
                ' Gathers, in table order, every row of _dtListValues for this ts_nc_id whose
                ' ts_itemcap is DEVICE_PHASE_ROT. New captions are appended to the combo in that
                ' same order.
                Dim rows As List(Of DataRow) = (From row As DataRow In _dtListValues.Rows Where row("ts_nc_id") = ts_nc_id And row("ts_itemcap") = "DEVICE_PHASE_ROT" Select row).ToList()
                For i As Integer = 0 To rows.Count - 1
                    ' Skips captions the combo already holds. Calling again for the same ts_nc_id
                    ' therefore appends nothing, and duplicate captions in the table collapse to
                    ' one entry. Captions left from an earlier call with another ts_nc_id are not
                    ' removed. Example: captions A, B, A in that order yield the items A, B.
                    If comboPhaseSeq_slot1.Items.Contains(rows.Item(i).Item("ts_caption")) Then
                        Continue For
                    Else
                        comboPhaseSeq_slot1.Items.Add(rows.Item(i).Item("ts_caption"))
                    End If
                Next
                ' Takes the first row of the same set whose ts_index equals index_val. If none
                ' matches, temp is Nothing and the next line throws when it reads ts_caption.
                ' Callers must therefore pass an index that exists for this ts_nc_id.
                Dim temp = CType((From row In _dtListValues.Rows Where row("ts_nc_id") = ts_nc_id And row("ts_itemcap") = "DEVICE_PHASE_ROT" And row("ts_index") = index_val).FirstOrDefault(), DataRow)
                ' FindStringExact returns the position of the first item equal to the caption,
                ' ignoring case, and that position becomes the selection. Continuing the example,
                ' an index_val on the third row gives caption A and SelectedIndex 0, because the
                ' second A was never added.
                comboPhaseSeq_slot1.SelectedIndex = comboPhaseSeq_slot1.FindStringExact(temp.Item("ts_caption"))
                ' Set only after the selection succeeds; an exception above leaves the flag as it
                ' was.
                _builtPhaseSequenceCombo_slot1 = True
            ' Slots 2 to 4 repeat the slot 1 steps against their own combo and their own built
            ' flag.
            Case 2
                Dim rows As List(Of DataRow) = (From row As DataRow In _dtListValues.Rows Where row("ts_nc_id") = ts_nc_id And row("ts_itemcap") = "DEVICE_PHASE_ROT" Select row).ToList()
                For i As Integer = 0 To rows.Count - 1
                    If comboPhaseSeq_slot2.Items.Contains(rows.Item(i).Item("ts_caption")) Then
                        Continue For
                    Else
                        comboPhaseSeq_slot2.Items.Add(rows.Item(i).Item("ts_caption"))
                    End If
                Next
                Dim temp = CType((From row In _dtListValues.Rows Where row("ts_nc_id") = ts_nc_id And row("ts_itemcap") = "DEVICE_PHASE_ROT" And row("ts_index") = index_val).FirstOrDefault(), DataRow)
                comboPhaseSeq_slot2.SelectedIndex = comboPhaseSeq_slot2.FindStringExact(temp.Item("ts_caption"))
                _builtPhaseSequenceCombo_slot2 = True
            Case 3
                Dim rows As List(Of DataRow) = (From row As DataRow In _dtListValues.Rows Where row("ts_nc_id") = ts_nc_id And row("ts_itemcap") = "DEVICE_PHASE_ROT" Select row).ToList()
                For i As Integer = 0 To rows.Count - 1
                    If comboPhaseSeq_slot3.Items.Contains(rows.Item(i).Item("ts_caption")) Then
                        Continue For
                    Else
                        comboPhaseSeq_slot3.Items.Add(rows.Item(i).Item("ts_caption"))
                    End If
                Next
                Dim temp = CType((From row In _dtListValues.Rows Where row("ts_nc_id") = ts_nc_id And row("ts_itemcap") = "DEVICE_PHASE_ROT" And row("ts_index") = index_val).FirstOrDefault(), DataRow)
                comboPhaseSeq_slot3.SelectedIndex = comboPhaseSeq_slot3.FindStringExact(temp.Item("ts_caption"))
                _builtPhaseSequenceCombo_slot3 = True
            Case 4
                Dim rows As List(Of DataRow) = (From row As DataRow In _dtListValues.Rows Where row("ts_nc_id") = ts_nc_id And row("ts_itemcap") = "DEVICE_PHASE_ROT" Select row).ToList()
                For i As Integer = 0 To rows.Count - 1
                    If comboPhaseSeq_slot4.Items.Contains(rows.Item(i).Item("ts_caption")) Then
                        Continue For
                    Else
                        comboPhaseSeq_slot4.Items.Add(rows.Item(i).Item("ts_caption"))
                    End If
                Next
                Dim temp = CType((From row In _dtListValues.Rows Where row("ts_nc_id") = ts_nc_id And row("ts_itemcap") = "DEVICE_PHASE_ROT" And row("ts_index") = index_val).FirstOrDefault(), DataRow)
                comboPhaseSeq_slot4.SelectedIndex = comboPhaseSeq_slot4.FindStringExact(temp.Item("ts_caption"))
                _builtPhaseSequenceCombo_slot4 = True

        End Select
    End Sub

    ''' <summary>
    ''' Mirrors BuildPhaseSequenceCombo for the DEVICE_MISSING_LOAD item code and fills the
    ''' comboMissingCurrent combo of the chosen slot. The same dedupe, the same lookup and the same
    ''' requirement that index_val exist all apply. A slot_number outside 1 to 4 does nothing.
    ''' </summary>
    Private Sub BuildMissingCurrentsCombo(ByVal ts_nc_id As String, ByVal index_val As String, ByVal slot_number As Integer)
        Select Case slot_number
            Case 1
                Dim rows As List(Of DataRow) = (From row As DataRow In _dtListValues.Rows Where row("ts_nc_id") = ts_nc_id And row("ts_itemcap") = "DEVICE_MISSING_LOAD" Select row).ToList()
                For i As Integer = 0 To rows.Count - 1
                    If comboMissingCurrent_slot1.Items.Contains(rows.Item(i).Item("ts_caption")) Then
                        Continue For
                    Else
                        comboMissingCurrent_slot1.Items.Add(rows.Item(i).Item("ts_caption"))
                    End If
                Next
                Dim temp = CType((From row In _dtListValues.Rows Where row("ts_nc_id") = ts_nc_id And row("ts_itemcap") = "DEVICE_MISSING_LOAD" And row("ts_index") = index_val).FirstOrDefault(), DataRow)
                ' Contains compares items exactly, but FindStringExact ignores case. If the list
                ' holds an earlier item that differs from this caption only in case, that earlier
                ' item is the one selected. Example: items a, A with caption A give SelectedIndex
                ' 0.
                comboMissingCurrent_slot1.SelectedIndex = comboMissingCurrent_slot1.FindStringExact(temp.Item("ts_caption"))
                ' Each slot keeps its own flag, so building slot 1 leaves the flags of slots 2, 3
                ' and 4 untouched.
                _builtMissingCurrentsCombo_slot1 = True
            Case 2
                Dim rows As List(Of DataRow) = (From row As DataRow In _dtListValues.Rows Where row("ts_nc_id") = ts_nc_id And row("ts_itemcap") = "DEVICE_MISSING_LOAD" Select row).ToList()
                For i As Integer = 0 To rows.Count - 1
                    If comboMissingCurrent_slot2.Items.Contains(rows.Item(i).Item("ts_caption")) Then
                        Continue For
                    Else
                        comboMissingCurrent_slot2.Items.Add(rows.Item(i).Item("ts_caption"))
                    End If
                Next
                Dim temp = CType((From row In _dtListValues.Rows Where row("ts_nc_id") = ts_nc_id And row("ts_itemcap") = "DEVICE_MISSING_LOAD" And row("ts_index") = index_val).FirstOrDefault(), DataRow)
                comboMissingCurrent_slot2.SelectedIndex = comboMissingCurrent_slot2.FindStringExact(temp.Item("ts_caption"))
                _builtMissingCurrentsCombo_slot2 = True
            Case 3
                Dim rows As List(Of DataRow) = (From row As DataRow In _dtListValues.Rows Where row("ts_nc_id") = ts_nc_id And row("ts_itemcap") = "DEVICE_MISSING_LOAD" Select row).ToList()
                For i As Integer = 0 To rows.Count - 1
                    If comboMissingCurrent_slot3.Items.Contains(rows.Item(i).Item("ts_caption")) Then
                        Continue For
                    Else
                        comboMissingCurrent_slot3.Items.Add(rows.Item(i).Item("ts_caption"))
                    End If
                Next
                Dim temp = CType((From row In _dtListValues.Rows Where row("ts_nc_id") = ts_nc_id And row("ts_itemcap") = "DEVICE_MISSING_LOAD" And row("ts_index") = index_val).FirstOrDefault(), DataRow)
                comboMissingCurrent_slot3.SelectedIndex = comboMissingCurrent_slot3.FindStringExact(temp.Item("ts_caption"))
                _builtMissingCurrentsCombo_slot3 = True
            ' Slot 4 path, identical to the slots above apart from the combo and flag names.
            Case 4
                Dim rows As List(Of DataRow) = (From row As DataRow In _dtListValues.Rows Where row("ts_nc_id") = ts_nc_id And row("ts_itemcap") = "DEVICE_MISSING_LOAD" Select row).ToList()
                For i As Integer = 0 To rows.Count - 1
                    If comboMissingCurrent_slot4.Items.Contains(rows.Item(i).Item("ts_caption")) Then
                        Continue For
                    Else
                        comboMissingCurrent_slot4.Items.Add(rows.Item(i).Item("ts_caption"))
                    End If
                Next
                Dim temp = CType((From row In _dtListValues.Rows Where row("ts_nc_id") = ts_nc_id And row("ts_itemcap") = "DEVICE_MISSING_LOAD" And row("ts_index") = index_val).FirstOrDefault(), DataRow)
                comboMissingCurrent_slot4.SelectedIndex = comboMissingCurrent_slot4.FindStringExact(temp.Item("ts_caption"))
                _builtMissingCurrentsCombo_slot4 = True
        End Select


    End Sub

#End Region

#Region "Disable and Enable Logic"

    ''' <summary>
    ''' Greys out slot 1. Every editing control is hidden and the panel behind it turns cyan, so the
    ''' panel colour alone shows the field as unavailable. The method changes only visibility,
    ''' colours, enabled state and label text. Combo items and selections, other than the test
    ''' section list, stay as they were, so enableSlot1 can show them again unchanged.
    ''' </summary>
    Private Sub disableSlot1(Optional ByVal bypass_description As Boolean = False)

        pnlComboSCMConfig_slot1.BackColor = Color.Cyan
        comboSCMConfig_slot1.Visible = False

        pnlTxtBoxSensorOutRating_slot1.BackColor = Color.Cyan
        txtBoxSensorOutRating_slot1.Visible = False

        pnlTxtBoxSensorInRating_slot1.BackColor = Color.Cyan
        txtBoxSensorInRating_slot1.Visible = False

        ' Passing True keeps the current description and type text on screen while the rest of the
        ' slot is blanked; the default False resets them to Blank and N/A.
        If bypass_description = False Then
            lblSCMDesc_Slot1.Text = "Blank"
            lblSCMType_slot1.Text = "N/A"
        End If

        ' The pre-text label stays visible and reads N/A, while the post-text label is hidden.
        ' enableSlot1 makes both visible and empties them.
        lblSCMConfigurationPreText_slot1.Text = "N/A"
        lblSCMConfigurationPostText_slot1.Visible = False


        pnlComboSCMConfig_slot1.BackColor = Color.Cyan
        comboSCMConfig_slot1.Visible = False

        pnlComboChannelsCaptured_slot1.BackColor = Color.Cyan
        comboChannelsCaptured_slot1.Visible = False

        pnlTxtBoxSensorOutRating_slot1.BackColor = Color.Cyan
        txtBoxSensorOutRating_slot1.Visible = False

        pnlTxtBoxSensorInRating_slot1.BackColor = Color.Cyan
        txtBoxSensorInRating_slot1.Visible = False
        ' enableSlot1 also sets this label to N/A, so enabling the slot does not bring back any
        ' earlier text.
        lblSensorIn_slot1.Text = "N/A"

        pnlTxtSensorRatio_slot1.BackColor = Color.Cyan
        txtSensorRatio_slot1.Visible = False

        pnlComboPhaseConfig_slot1.BackColor = Color.Cyan
        comboPhaseConfig_slot1.Visible = False

        pnlComboPhaseAngle_slot1.BackColor = Color.Cyan
        comboPhaseAngle_slot1.Visible = False

        pnlComboPhaseSeq_slot1.BackColor = Color.Cyan
        comboPhaseSeq_slot1.Visible = False

        pnlComboMissingCurrent_slot1.BackColor = Color.Cyan
        comboMissingCurrent_slot1.Visible = False

        pnlComboMissingVoltage_slot1.BackColor = Color.Cyan
        comboMissingVoltage_slot1.Visible = False

        pnlComboInvertChannel_slot1.BackColor = Color.Cyan
        comboInvertChannel_slot1.Visible = False

        pnlComboSwapChannel_slot1.BackColor = Color.Cyan
        comboSwapChannel_slot1.Visible = False

        pnlComboRevPS_slot1.BackColor = Color.Cyan
        comboRevPS_slot1.Visible = False

        ' Application type is shown as N/A and disabled. enableSlot1 re-enables it but does not
        ' change this text.
        lblApplicationType_slot1.Text = "N/A"
        lblApplicationType_slot1.Enabled = False

        ' The entry is appended on every call with no Contains check, so disabling the same slot
        ' twice leaves two N/A entries. Adding it before selecting is needed because SelectedItem
        ' only selects a value that is in the list; with duplicates the first equal entry is
        ' chosen.
        lblTestSection_slot1.Items.Add("N/A")
        lblTestSection_slot1.SelectedItem = "N/A"
        lblTestSection_slot1.Enabled = False


    End Sub

    ''' <summary>
    ''' Slot 2 counterpart of disableSlot1. It applies the same colours, visibility and texts to the
    ''' _slot2 controls and follows the same bypass_description rule.
    ''' </summary>
    Private Sub disableSlot2(Optional ByVal bypass_description As Boolean = False)

        pnlComboSCMConfig_slot2.BackColor = Color.Cyan
        comboSCMConfig_slot2.Visible = False

        pnlTxtBoxSensorOutRating_slot2.BackColor = Color.Cyan
        txtBoxSensorOutRating_slot2.Visible = False

        pnlTxtBoxSensorInRating_slot2.BackColor = Color.Cyan
        txtBoxSensorInRating_slot2.Visible = False

        If bypass_description = False Then
            lblSCMDesc_slot2.Text = "Blank"
            lblSCMType_slot2.Text = "N/A"
        End If

        lblSCMConfigurationPreText_slot2.Text = "N/A"
        lblSCMConfigurationPostText_slot2.Visible = False

        pnlComboSCMConfig_slot2.BackColor = Color.Cyan
        comboSCMConfig_slot2.Visible = False

        pnlComboChannelsCaptured_slot2.BackColor = Color.Cyan
        comboChannelsCaptured_slot2.Visible = False

        pnlTxtBoxSensorOutRating_slot2.BackColor = Color.Cyan
        txtBoxSensorOutRating_slot2.Visible = False

        pnlTxtBoxSensorInRating_slot2.BackColor = Color.Cyan
        txtBoxSensorInRating_slot2.Visible = False
        lblSensorIn_slot2.Text = "N/A"

        pnlTxtSensorRatio_slot2.BackColor = Color.Cyan
        txtSensorRatio_slot2.Visible = False

        pnlComboPhaseConfig_slot2.BackColor = Color.Cyan
        comboPhaseConfig_slot2.Visible = False

        pnlComboPhaseAngle_slot2.BackColor = Color.Cyan
        comboPhaseAngle_slot2.Visible = False

        pnlComboPhaseSeq_slot2.BackColor = Color.Cyan
        comboPhaseSeq_slot2.Visible = False

        pnlComboMissingCurrent_slot2.BackColor = Color.Cyan
        comboMissingCurrent_slot2.Visible = False

        pnlComboMissingVoltage_slot2.BackColor = Color.Cyan
        comboMissingVoltage_slot2.Visible = False

        pnlComboInvertChannel_slot2.BackColor = Color.Cyan
        comboInvertChannel_slot2.Visible = False

        pnlComboSwapChannel_slot2.BackColor = Color.Cyan
        comboSwapChannel_slot2.Visible = False

        pnlComboRevPS_slot2.BackColor = Color.Cyan
        comboRevPS_slot2.Visible = False

        lblApplicationType_slot2.Text = "N/A"
        lblApplicationType_slot2.Enabled = False

        ' As in slot 1, N/A is appended before it is selected, so repeated calls add further
        ' entries.
        lblTestSection_slot2.Items.Add("N/A")
        lblTestSection_slot2.SelectedItem = "N/A"
        lblTestSection_slot2.Enabled = False


    End Sub

    ''' <summary>
    ''' Slot 3 counterpart of disableSlot1, with the same cyan panels, hidden controls, N/A labels
    ''' and bypass_description rule.
    ''' </summary>
    Private Sub disableSlot3(Optional ByVal bypass_description As Boolean = False)

        pnlComboSCMConfig_slot3.BackColor = Color.Cyan
        comboSCMConfig_slot3.Visible = False

        pnlTxtBoxSensorOutRating_slot3.BackColor = Color.Cyan
        txtBoxSensorOutRating_slot3.Visible = False

        pnlTxtBoxSensorInRating_slot3.BackColor = Color.Cyan
        txtBoxSensorInRating_slot3.Visible = False

        If bypass_description = False Then
            lblSCMDesc_slot3.Text = "Blank"
            lblSCMType_slot3.Text = "N/A"
        End If


        lblSCMConfigurationPreText_slot3.Text = "N/A"
        lblSCMConfigurationPostText_slot3.Visible = False

        pnlComboSCMConfig_slot3.BackColor = Color.Cyan
        comboSCMConfig_slot3.Visible = False

        pnlComboChannelsCaptured_slot3.BackColor = Color.Cyan
        comboChannelsCaptured_slot3.Visible = False

        pnlTxtBoxSensorOutRating_slot3.BackColor = Color.Cyan
        txtBoxSensorOutRating_slot3.Visible = False

        pnlTxtBoxSensorInRating_slot3.BackColor = Color.Cyan
        txtBoxSensorInRating_slot3.Visible = False
        lblSensorIn_slot3.Text = "N/A"

        pnlTxtSensorRatio_slot3.BackColor = Color.Cyan
        txtSensorRatio_slot3.Visible = False

        pnlComboPhaseConfig_slot3.BackColor = Color.Cyan
        comboPhaseConfig_slot3.Visible = False

        pnlComboPhaseAngle_slot3.BackColor = Color.Cyan
        comboPhaseAngle_slot3.Visible = False

        pnlComboPhaseSeq_slot3.BackColor = Color.Cyan
        comboPhaseSeq_slot3.Visible = False

        pnlComboMissingCurrent_slot3.BackColor = Color.Cyan
        comboMissingCurrent_slot3.Visible = False

        pnlComboMissingVoltage_slot3.BackColor = Color.Cyan
        comboMissingVoltage_slot3.Visible = False

        pnlComboInvertChannel_slot3.BackColor = Color.Cyan
        comboInvertChannel_slot3.Visible = False

        pnlComboSwapChannel_slot3.BackColor = Color.Cyan
        comboSwapChannel_slot3.Visible = False

        pnlComboRevPS_slot3.BackColor = Color.Cyan
        comboRevPS_slot3.Visible = False

        lblApplicationType_slot3.Text = "N/A"
        lblApplicationType_slot3.Enabled = False

        ' The test section list of slot 3 gains another N/A entry on each call, like the other
        ' slots.
        lblTestSection_slot3.Items.Add("N/A")
        lblTestSection_slot3.SelectedItem = "N/A"
        lblTestSection_slot3.Enabled = False

    End Sub

    ''' <summary>
    ''' Slot 4 counterpart of disableSlot1, applied to the _slot4 controls.
    ''' </summary>
    Private Sub disableSlot4(Optional ByVal bypass_description As Boolean = False)

        pnlComboSCMConfig_slot4.BackColor = Color.Cyan
        comboSCMConfig_slot4.Visible = False

        pnlTxtBoxSensorOutRating_slot4.BackColor = Color.Cyan
        txtBoxSensorOutRating_slot4.Visible = False

        pnlTxtBoxSensorInRating_slot4.BackColor = Color.Cyan
        txtBoxSensorInRating_slot4.Visible = False

        ' True keeps the slot 4 description and type text, as in the other slots.
        If bypass_description = False Then
            lblSCMDesc_slot4.Text = "Blank"
            lblSCMType_slot4.Text = "N/A"
        End If


        lblSCMConfigurationPreText_slot4.Text = "N/A"
        lblSCMConfigurationPostText_slot4.Visible = False

        pnlComboSCMConfig_slot4.BackColor = Color.Cyan
        comboSCMConfig_slot4.Visible = False

        pnlComboChannelsCaptured_slot4.BackColor = Color.Cyan
        comboChannelsCaptured_slot4.Visible = False

        pnlTxtBoxSensorOutRating_slot4.BackColor = Color.Cyan
        txtBoxSensorOutRating_slot4.Visible = False

        pnlTxtBoxSensorInRating_slot4.BackColor = Color.Cyan
        txtBoxSensorInRating_slot4.Visible = False
        lblSensorIn_slot4.Text = "N/A"

        pnlTxtSensorRatio_slot4.BackColor = Color.Cyan
        txtSensorRatio_slot4.Visible = False

        pnlComboPhaseConfig_slot4.BackColor = Color.Cyan
        comboPhaseConfig_slot4.Visible = False

        pnlComboPhaseAngle_slot4.BackColor = Color.Cyan
        comboPhaseAngle_slot4.Visible = False

        pnlComboPhaseSeq_slot4.BackColor = Color.Cyan
        comboPhaseSeq_slot4.Visible = False

        pnlComboMissingCurrent_slot4.BackColor = Color.Cyan
        comboMissingCurrent_slot4.Visible = False

        pnlComboMissingVoltage_slot4.BackColor = Color.Cyan
        comboMissingVoltage_slot4.Visible = False

        pnlComboInvertChannel_slot4.BackColor = Color.Cyan
        comboInvertChannel_slot4.Visible = False

        pnlComboSwapChannel_slot4.BackColor = Color.Cyan
        comboSwapChannel_slot4.Visible = False

        pnlComboRevPS_slot4.BackColor = Color.Cyan
        comboRevPS_slot4.Visible = False

        lblApplicationType_slot4.Text = "N/A"
        lblApplicationType_slot4.Enabled = False

        ' Same append-then-select order as the other slots, so SelectedItem finds the N/A value.
        lblTestSection_slot4.Items.Add("N/A")
        lblTestSection_slot4.SelectedItem = "N/A"
        lblTestSection_slot4.Enabled = False

    End Sub

    ''' <summary>
    ''' Returns slot 1 to its editable look. Each panel goes white, and its control is shown again
    ''' with whatever items and selection it still holds, since disableSlot1 only hid them. There is
    ''' no option to keep the description, so enabling always resets the description label to Blank
    ''' and the type label to N/A.
    ''' </summary>
    Private Sub enableSlot1()

        pnlComboSCMConfig_slot1.BackColor = Color.White
        comboSCMConfig_slot1.Visible = True

        pnlTxtBoxSensorOutRating_slot1.BackColor = Color.White
        txtBoxSensorOutRating_slot1.Visible = True

        pnlTxtBoxSensorInRating_slot1.BackColor = Color.White
        txtBoxSensorInRating_slot1.Visible = True

        lblSCMDesc_Slot1.Text = "Blank"
        lblSCMType_slot1.Text = "N/A"

        ' Both configuration text labels become visible and empty, undoing the N/A text and the
        ' hidden post-text left by disableSlot1.
        lblSCMConfigurationPreText_slot1.Visible = True
        lblSCMConfigurationPostText_slot1.Visible = True
        lblSCMConfigurationPreText_slot1.Text = ""
        lblSCMConfigurationPostText_slot1.Text = ""

        pnlComboSCMConfig_slot1.BackColor = Color.White
        comboSCMConfig_slot1.Visible = True

        pnlComboChannelsCaptured_slot1.BackColor = Color.White
        comboChannelsCaptured_slot1.Visible = True

        pnlTxtBoxSensorOutRating_slot1.BackColor = Color.White
        txtBoxSensorOutRating_slot1.Visible = True

        pnlTxtBoxSensorInRating_slot1.BackColor = Color.White
        txtBoxSensorInRating_slot1.Visible = True
        lblSensorIn_slot1.Text = "N/A"

        pnlTxtSensorRatio_slot1.BackColor = Color.White
        txtSensorRatio_slot1.Visible = True

        pnlComboPhaseConfig_slot1.BackColor = Color.White
        comboPhaseConfig_slot1.Visible = True

        pnlComboPhaseAngle_slot1.BackColor = Color.White
        comboPhaseAngle_slot1.Visible = True

        pnlComboPhaseSeq_slot1.BackColor = Color.White
        comboPhaseSeq_slot1.Visible = True

        pnlComboMissingCurrent_slot1.BackColor = Color.White
        comboMissingCurrent_slot1.Visible = True

        pnlComboMissingVoltage_slot1.BackColor = Color.White
        comboMissingVoltage_slot1.Visible = True

        pnlComboInvertChannel_slot1.BackColor = Color.White
        comboInvertChannel_slot1.Visible = True

        pnlComboSwapChannel_slot1.BackColor = Color.White
        comboSwapChannel_slot1.Visible = True

        pnlComboRevPS_slot1.BackColor = Color.White
        comboRevPS_slot1.Visible = True

        ' Only Enabled is restored here; the N/A text written while the slot was disabled stays
        ' after this call.
        lblApplicationType_slot1.Enabled = True

        ' The test section list is re-enabled with the N/A entries from disableSlot1 still in it.
        ' This method neither removes them nor changes the selection.
        lblTestSection_slot1.Enabled = True

    End Sub

    ''' <summary>
    ''' Slot 2 counterpart of enableSlot1, applying the same white panels, shown controls and label
    ''' resets to the _slot2 controls.
    ''' </summary>
    Private Sub enableSlot2()

        pnlComboSCMConfig_slot2.BackColor = Color.White
        comboSCMConfig_slot2.Visible = True

        pnlTxtBoxSensorOutRating_slot2.BackColor = Color.White
        txtBoxSensorOutRating_slot2.Visible = True

        pnlTxtBoxSensorInRating_slot2.BackColor = Color.White
        txtBoxSensorInRating_slot2.Visible = True

        ' The description reset is unconditional here too, so text kept through disableSlot2 with
        ' bypass_description True is replaced on enabling.
        lblSCMDesc_slot2.Text = "Blank"
        lblSCMType_slot2.Text = "N/A"

        lblSCMConfigurationPreText_slot2.Visible = True
        lblSCMConfigurationPostText_slot2.Visible = True
        lblSCMConfigurationPreText_slot2.Text = ""
        lblSCMConfigurationPostText_slot2.Text = ""

        pnlComboSCMConfig_slot2.BackColor = Color.White
        comboSCMConfig_slot2.Visible = True

        pnlComboChannelsCaptured_slot2.BackColor = Color.White
        comboChannelsCaptured_slot2.Visible = True

        pnlTxtBoxSensorOutRating_slot2.BackColor = Color.White
        txtBoxSensorOutRating_slot2.Visible = True

        pnlTxtBoxSensorInRating_slot2.BackColor = Color.White
        txtBoxSensorInRating_slot2.Visible = True
        lblSensorIn_slot2.Text = "N/A"

        pnlTxtSensorRatio_slot2.BackColor = Color.White
        txtSensorRatio_slot2.Visible = True

        pnlComboPhaseConfig_slot2.BackColor = Color.White
        comboPhaseConfig_slot2.Visible = True

        pnlComboPhaseAngle_slot2.BackColor = Color.White
        comboPhaseAngle_slot2.Visible = True

        pnlComboPhaseSeq_slot2.BackColor = Color.White
        comboPhaseSeq_slot2.Visible = True

        pnlComboMissingCurrent_slot2.BackColor = Color.White
        comboMissingCurrent_slot2.Visible = True

        pnlComboMissingVoltage_slot2.BackColor = Color.White
        comboMissingVoltage_slot2.Visible = True

        pnlComboInvertChannel_slot2.BackColor = Color.White
        comboInvertChannel_slot2.Visible = True

        pnlComboSwapChannel_slot2.BackColor = Color.White
        comboSwapChannel_slot2.Visible = True

        pnlComboRevPS_slot2.BackColor = Color.White
        comboRevPS_slot2.Visible = True

        ' As for slot 1, the application type text and the test section entries left by
        ' disableSlot2 remain after enabling.
        lblApplicationType_slot2.Enabled = True

        lblTestSection_slot2.Enabled = True

    End Sub
#End Region

End Class
