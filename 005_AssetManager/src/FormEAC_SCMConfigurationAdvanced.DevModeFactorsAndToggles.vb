' Works out and shows four conversion figures for each of four slots: a fixed conversion factor, a
' calculated conversion factor, rated counts and a percentage. It also hides per-slot phase combo
' boxes that have no items. buildDevModePanelALL picks the fixed factor from _dtCalc and passes
' it, with that slot's four labels, to calculateAndSetFactors. The lookup uses either a template
' row when the slot's physical configuration is zero, or a row matched through the slot's SCM and
' phase combo selections. calculateAndSetFactors reads ratings from _scmConfigDS and writes the
' labels. The toggle methods hide empty dependent combos, or all of them when the slot's SCM
' configuration combo is empty.
Imports System.Linq.Expressions
Imports AssetManager.UserControlEacScmOpenC1ChartFFT
Imports belmemex.util

Partial Public Class FormEAC_SCMConfigurationAdvanced
    Inherits BelmemexForm

#Region "Dev Mode Functions"
    ''' <summary>
    ''' Expects slot_number as "1" to "4"; other values still run the lookups, but no labels are
    ''' written. The tables _dtSCMNumDataConfig, _dtChannelItems, _dtCalc, _dtDroplist and
    ''' _dtListValues must already be filled. Any exception here, including a lookup that returns
    ''' Nothing, is caught by the empty Catch. The method then ends without changing the labels.
    ''' </summary>
    Private Sub buildDevModePanelALL(slot_number As String)
        Dim slot_number_local As String = slot_number
        Try
            Dim channel_items As System.Data.DataRow

            ' FirstOrDefault yields Nothing when no row has this slot, and the Item call on the
            ' next line then throws into the Catch.
            channel_items = (From column In _dtSCMNumDataConfig.Rows
                             Where CStr(column("slot")) = slot_number_local).FirstOrDefault

            ' The trimmed type is later compared as text against _dtCalc's scm_physical_type, so
            ' the spelling must match exactly.
            Dim scm_physical_type = channel_items.Item("scm_physical_type").ToString.Trim
            Dim scm_physical_config As String

            Dim scm_physical_config_row As System.Data.DataRow = (From column In _dtChannelItems.Rows
                                                                  Where CStr(column("slot")) = slot_number_local).FirstOrDefault

            ' The cell is converted to a String here and parsed as a number just below, so a
            ' non-numeric entry throws and skips the whole slot.
            scm_physical_config = scm_physical_config_row("scm_physical_configuration")

            ' A configuration equal to 0 takes the template branch; "0" and "0.0" both land here,
            ' while "5" goes to the combo-driven lookup.
            If CDbl(scm_physical_config) = 0 Then

                ' Searches only rows with slot "0" whose configuration is the literal "*" and
                ' whose type matches this slot's type.
                Dim calc_row As System.Data.DataRow = (From column In _dtCalc.Rows
                                                       Where column("slot").ToString = "0" AndAlso column("scm_physical_configuration").ToString = "*" And column("scm_physical_type").ToString = scm_physical_type).FirstOrDefault

                Dim fixed_conversion_factor As String = calc_row("fixed_conversion_factor")

                ' The cases differ only in which slot's labels are passed; this branch uses
                ' ceiling on rated counts and 2 percentage decimals.
                Select Case slot_number_local
                    Case "1"
                        calculateAndSetFactors(CInt(slot_number_local), _scmConfigDS, fixed_conversion_factor, lblFixedConversionFactor_slot1, lblCalculatedConversionFactor_slot1, lblRatedCounts_slot1, lblPercentage_slot1, 2, True)
                    Case "2"
                        calculateAndSetFactors(CInt(slot_number_local), _scmConfigDS, fixed_conversion_factor, lblFixedConversionFactor_slot2, lblCalculatedConversionFactor_slot2, lblRatedCounts_slot2, lblPercentage_slot2, 2, True)
                    Case "3"
                        calculateAndSetFactors(CInt(slot_number_local), _scmConfigDS, fixed_conversion_factor, lblFixedConversionFactor_slot3, lblCalculatedConversionFactor_slot3, lblRatedCounts_slot3, lblPercentage_slot3, 2, True)
                    Case "4"
                        calculateAndSetFactors(CInt(slot_number_local), _scmConfigDS, fixed_conversion_factor, lblFixedConversionFactor_slot4, lblCalculatedConversionFactor_slot4, lblRatedCounts_slot4, lblPercentage_slot4, 2, True)
                End Select
            Else
                ' These stay Nothing when slot_number_local is outside "1" to "4", so the
                ' IsNothing test below skips the calculation.
                Dim droplist_row_by_scm_config As System.Data.DataRow
                Dim droplist_row_by_phase_config As System.Data.DataRow
                Dim listvalues_row_by_phase_config As System.Data.DataRow

                Select Case slot_number_local
                    Case "1"
                        ' Picks the droplist row whose configuration value equals the text
                        ' currently shown in the slot's SCM config combo.
                        droplist_row_by_scm_config = (From column In _dtDroplist.Rows
                                                      Where column("slot") = "1" And column("scm_physical_configuration_value") = comboSCMConfig_slot1.Text).FirstOrDefault

                        ' If the combo text matches nothing, for example while the combo is empty,
                        ' the first droplist row for the slot is used instead.
                        If IsNothing(droplist_row_by_scm_config) Then
                            droplist_row_by_scm_config = (From column In _dtDroplist.Rows
                                                          Where column("slot") = "1").FirstOrDefault
                        End If

                        ' The phase row is found by its displayed caption; its ts_value is what
                        ' gets compared with phase_config in _dtCalc. It may stay Nothing, which
                        ' is handled below.
                        listvalues_row_by_phase_config = (From column In _dtListValues.Rows
                                                          Where column("ts_caption") = comboPhaseConfig_slot1.Text).FirstOrDefault
                    Case "2"
                        droplist_row_by_scm_config = (From column In _dtDroplist.Rows
                                                      Where column("slot") = "2" And column("scm_physical_configuration_value") = comboSCMConfig_slot2.Text).FirstOrDefault

                        If IsNothing(droplist_row_by_scm_config) Then
                            droplist_row_by_scm_config = (From column In _dtDroplist.Rows
                                                          Where column("slot") = "2").FirstOrDefault
                        End If

                        listvalues_row_by_phase_config = (From column In _dtListValues.Rows
                                                          Where column("ts_caption") = comboPhaseConfig_slot2.Text).FirstOrDefault
                    Case "3"
                        droplist_row_by_scm_config = (From column In _dtDroplist.Rows
                                                      Where column("slot") = "3" And column("scm_physical_configuration_value") = comboSCMConfig_slot3.Text).FirstOrDefault


                        If IsNothing(droplist_row_by_scm_config) Then
                            droplist_row_by_scm_config = (From column In _dtDroplist.Rows
                                                          Where column("slot") = "3").FirstOrDefault
                        End If

                        listvalues_row_by_phase_config = (From column In _dtListValues.Rows
                                                          Where column("ts_caption") = comboPhaseConfig_slot3.Text).FirstOrDefault
                    Case "4"
                        droplist_row_by_scm_config = (From column In _dtDroplist.Rows
                                                      Where column("slot") = "4" And column("scm_physical_configuration_value") = comboSCMConfig_slot4.Text).FirstOrDefault

                        If IsNothing(droplist_row_by_scm_config) Then
                            droplist_row_by_scm_config = (From column In _dtDroplist.Rows
                                                          Where column("slot") = "4").FirstOrDefault
                        End If

                        listvalues_row_by_phase_config = (From column In _dtListValues.Rows
                                                          Where column("ts_caption") = comboPhaseConfig_slot4.Text).FirstOrDefault
                End Select

                ' When the slot has no droplist rows at all, nothing is calculated and the labels
                ' keep their earlier text.
                If Not IsNothing(droplist_row_by_scm_config) Then
                    If Not IsNothing(listvalues_row_by_phase_config) Then
                        ' With a phase match, the calc row must agree on type, the chosen
                        ' configuration value and the phase's ts_value.
                        droplist_row_by_phase_config = (From column In _dtCalc.Rows
                                                        Where column("slot").ToString = "0" AndAlso column("scm_physical_type").ToString = scm_physical_type AndAlso column("scm_physical_configuration").ToString = CStr(droplist_row_by_scm_config("scm_physical_configuration_value")) AndAlso column("phase_config").ToString = listvalues_row_by_phase_config("ts_value")).FirstOrDefault
                    Else
                        ' Without a phase match, the first calc row for this type and
                        ' configuration is taken, whatever its phase_config.
                        droplist_row_by_phase_config = (From column In _dtCalc.Rows
                                                        Where column("slot").ToString = "0" AndAlso column("scm_physical_type").ToString = scm_physical_type AndAlso column("scm_physical_configuration").ToString = CStr(droplist_row_by_scm_config("scm_physical_configuration_value"))).FirstOrDefault
                    End If

                    ' If no calc row matched, this throws and the slot's labels are left
                    ' unchanged.
                    Dim fixed_conversion_factor As String = droplist_row_by_phase_config("fixed_conversion_factor")

                    ' This branch rounds rated counts to the nearest integer and shows the
                    ' percentage with 4 decimals.
                    Select Case slot_number_local
                        Case "1"
                            calculateAndSetFactors(CInt(slot_number_local), _scmConfigDS, fixed_conversion_factor, lblFixedConversionFactor_slot1, lblCalculatedConversionFactor_slot1, lblRatedCounts_slot1, lblPercentage_slot1, 4, False)
                        Case "2"
                            calculateAndSetFactors(CInt(slot_number_local), _scmConfigDS, fixed_conversion_factor, lblFixedConversionFactor_slot2, lblCalculatedConversionFactor_slot2, lblRatedCounts_slot2, lblPercentage_slot2, 4, False)
                        Case "3"
                            calculateAndSetFactors(CInt(slot_number_local), _scmConfigDS, fixed_conversion_factor, lblFixedConversionFactor_slot3, lblCalculatedConversionFactor_slot3, lblRatedCounts_slot3, lblPercentage_slot3, 4, False)
                        Case "4"
                            calculateAndSetFactors(CInt(slot_number_local), _scmConfigDS, fixed_conversion_factor, lblFixedConversionFactor_slot4, lblCalculatedConversionFactor_slot4, lblRatedCounts_slot4, lblPercentage_slot4, 4, False)
                    End Select
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The fixed label is written first and the other three are reset to "N/A". They keep "N/A"
    ''' when the slot has no channel row or a conversion fails before they are reached. A failure
    ''' part way through can leave the calculated factor set while rated counts and percentage still
    ''' read "N/A". The total works out to configuration × crest factor × fixed factor, because
    ''' s2cratio and the rating ratio cancel between the two products.
    ''' </summary>
    Private Sub calculateAndSetFactors(slot_number As Integer, scm_config_dataset As DataSet, fixed_conversion_factor As String, ByRef fixed_conv_factor_label As Label, ByRef calc_conv_factor_label As Label, ByRef rated_counts_label As Label,
                                       ByRef percentage_label As Label, percentage_label_decimal_points As Integer, do_rated_counts_ceiling As Boolean)
        Dim distinct_dt As DataTable
        Dim distinct_ts_nc_id_value As Object
        Dim num_data_row_by_ts_nc_id As DataRow()

        Dim channel_rows As DataRow()

        ' The filter is numeric (slot=3, unquoted), and only the first matching row is used below.
        channel_rows = scm_config_dataset.Tables("q_belmemex_channel_items").Select("slot=" & slot_number & "")

        fixed_conv_factor_label.Text = fixed_conversion_factor
        calc_conv_factor_label.Text = "N/A"
        rated_counts_label.Text = "N/A"
        percentage_label.Text = "N/A"

        If channel_rows.Length > 0 Then
            Try
                Dim calccomputed As Double
                Dim scm_physical_type As String = ""
                Dim magnelabrating As String = channel_rows(0).Item("sensor_input_rating").ToString()
                Dim scmrating As String = channel_rows(0).Item("sensor_output_rating").ToString()
                Dim magnelabratingOutput As String = channel_rows(0).Item("magnelab_output_rating").ToString()
                ' The crest factor and s2cratio start at 1, so they drop out of the products
                ' unless the special cases below apply.
                Dim crestFactor As Double = 1
                Dim scm_physical_configuration As String = channel_rows(0).Item("scm_physical_configuration_value").ToString()
                Dim s2cratio As Double = 1
                ' Ratio of input rating to output rating, kept as a string and parsed again later;
                ' input 100 and output 5 give "20". A zero output rating yields Infinity rather
                ' than an exception, since this is Double division.
                Dim i2callrate As String = (Convert.ToDouble(magnelabrating.Trim()) / Convert.ToDouble(scmrating.Trim())).ToString()
                'Phase current special code
                Try
                    ' This filter quotes the slot, unlike the one above. With no correction row,
                    ' indexing (0) throws, and the inner Catch falls back to an empty type, which
                    ' skips both type "20" paths.
                    scm_physical_type = scm_config_dataset.Tables("q_belmemex_scm_correction_info").Select("slot='" & slot_number & "'")(0).Item("scm_physical_type").ToString()
                Catch ex As Exception
                    scm_physical_type = ""
                End Try
                If scm_physical_type = "20" Then
                    ' For type "20" only, s2cratio = configuration / magnelab output rating;
                    ' configuration 5 with output 0.333 gives about 15.02.
                    s2cratio = Convert.ToDouble(scm_physical_configuration.Trim()) / Convert.ToDouble(Convert.ToDouble(magnelabratingOutput.Trim()))
                End If
                ' The calculated factor = fixed / (s2cratio × i2callrate); with fixed 1000,
                ' s2cratio 1 and i2callrate 20 it is 50.
                calccomputed = CDbl((Convert.ToDouble(fixed_conversion_factor) / (s2cratio * Convert.ToDouble(i2callrate.Trim()))).ToString())
                calc_conv_factor_label.Text = calccomputed.ToString() 'Calculated conversion factor

                ' Reads the form's _scmConfigDS, not the scm_config_dataset parameter; the callers
                ' in this class pass that same dataset.
                distinct_dt = _scmConfigDS.Tables("q_belmemex_channel_num_data")
                ' Looks up the slot's numeric setting with ts_nc_id 8; its data_value decides the
                ' crest factor below. Without that row the crest factor stays 1.
                num_data_row_by_ts_nc_id = distinct_dt.Select("slot=" & slot_number & " and ts_nc_id='8'")
                If num_data_row_by_ts_nc_id.Length > 0 Then
                    distinct_ts_nc_id_value = num_data_row_by_ts_nc_id(0).Item("data_value")
                    'Ensure PhaseCurrentOption Only
                    If _physicalTypesList.Contains(scm_physical_type) AndAlso distinct_ts_nc_id_value = "1" Then
                        ' The crest factor becomes 1/√3 (about 0.577) only when the type is in
                        ' _physicalTypesList and that setting's value is "1".
                        crestFactor = 1 / Math.Sqrt(3)
                    End If
                End If

                Dim scm_physical_configuration_value As Double = Convert.ToDouble(scm_physical_configuration.Trim())
                If scm_physical_type = "20" Then
                    ' Type "20" replaces the configuration with 0.333 in the rated-count product,
                    ' while s2cratio above still used the original configuration.
                    scm_physical_configuration_value = 0.333
                End If
                ' Worked case: configuration 5, crest 1, s2cratio 1 and i2callrate 20 give 100,
                ' and with the calculated factor 50 the total below is 5000.
                Dim rated_counts_computed As Double = scm_physical_configuration_value * crestFactor * s2cratio * Convert.ToDouble(i2callrate.Trim())

                Dim total_computed As Double = rated_counts_computed * calccomputed 'Total rated counts calculation

                ' Ceiling and rounding differ on fractions: 4999.2 shows 5000 with ceiling and
                ' 4999 with rounding. Math.Round rounds halves to even, so 4998.5 shows 4998.
                If do_rated_counts_ceiling Then
                    rated_counts_label.Text = Math.Ceiling(total_computed).ToString() 'Rated counts value
                Else
                    rated_counts_label.Text = Math.Round(total_computed, 0).ToString()
                End If

                ' Total as a share of 8388607; the example total 5000 gives about 0.0596, shown as
                ' "0.06%" with 2 decimals or "0.0596%" with 4.
                percentage_label.Text = Math.Round((total_computed / 8388607 * 100), percentage_label_decimal_points).ToString() + "%" 'Percentage
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Applies the hide rules slot by slot; each call touches only its own slot's combos and
    ''' panels.
    ''' </summary>
    Private Sub toggleComboBoxes()
        toggleComboBoxesSlot1()
        toggleComboBoxesSlot2()
        toggleComboBoxesSlot3()
        toggleComboBoxesSlot4()
    End Sub
    ''' <summary>
    ''' Only ever hides: a combo that is already hidden is left alone, and nothing here makes one
    ''' visible again. Each combo hidden here also gets its panel tinted cyan.
    ''' </summary>
    Private Sub toggleComboBoxesSlot1()

        ' With no SCM configurations, all four dependent combos for the slot are hidden, whatever
        ' their own item counts.
        If comboSCMConfig_slot1.Items.Count = 0 Then
            comboPhaseConfig_slot1.Visible = False
            pnlComboPhaseConfig_slot1.BackColor = Color.Cyan
            comboPhaseAngle_slot1.Visible = False
            pnlComboPhaseAngle_slot1.BackColor = Color.Cyan
            comboPhaseSeq_slot1.Visible = False
            pnlComboPhaseSeq_slot1.BackColor = Color.Cyan
            comboMissingCurrent_slot1.Visible = False
            pnlComboMissingCurrent_slot1.BackColor = Color.Cyan
        Else
            ' The empty Then branch skips combos that are already hidden, so only visible combos
            ' with no items are hidden.
            If Not comboPhaseConfig_slot1.Visible = True Then
            Else
                If comboPhaseConfig_slot1.Items.Count = 0 Then
                    comboPhaseConfig_slot1.Visible = False
                    pnlComboPhaseConfig_slot1.BackColor = Color.Cyan
                End If
            End If
            If Not comboPhaseAngle_slot1.Visible = True Then
            Else
                If comboPhaseAngle_slot1.Items.Count = 0 Then
                    comboPhaseAngle_slot1.Visible = False
                    pnlComboPhaseAngle_slot1.BackColor = Color.Cyan
                End If
            End If
            If Not comboPhaseSeq_slot1.Visible = True Then
            Else
                If comboPhaseSeq_slot1.Items.Count = 0 Then
                    comboPhaseSeq_slot1.Visible = False
                    pnlComboPhaseSeq_slot1.BackColor = Color.Cyan
                End If
            End If
            If Not comboMissingCurrent_slot1.Visible = True Then
            Else
                If comboMissingCurrent_slot1.Items.Count = 0 Then
                    comboMissingCurrent_slot1.Visible = False
                    pnlComboMissingCurrent_slot1.BackColor = Color.Cyan
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rules as slot 1, applied to slot 2's combos and panels.
    ''' </summary>
    Private Sub toggleComboBoxesSlot2()

        If comboSCMConfig_slot2.Items.Count = 0 Then
            comboPhaseConfig_slot2.Visible = False
            pnlComboPhaseConfig_slot2.BackColor = Color.Cyan
            comboPhaseAngle_slot2.Visible = False
            pnlComboPhaseAngle_slot2.BackColor = Color.Cyan
            comboPhaseSeq_slot2.Visible = False
            pnlComboPhaseSeq_slot2.BackColor = Color.Cyan
            comboMissingCurrent_slot2.Visible = False
            pnlComboMissingCurrent_slot2.BackColor = Color.Cyan
        Else
            If Not comboPhaseConfig_slot2.Visible = True Then
            Else
                If comboPhaseConfig_slot2.Items.Count = 0 Then
                    comboPhaseConfig_slot2.Visible = False
                    pnlComboPhaseConfig_slot2.BackColor = Color.Cyan
                End If
            End If
            If Not comboPhaseAngle_slot2.Visible = True Then
            Else
                If comboPhaseAngle_slot2.Items.Count = 0 Then
                    comboPhaseAngle_slot2.Visible = False
                    pnlComboPhaseAngle_slot2.BackColor = Color.Cyan
                End If
            End If
            If Not comboPhaseSeq_slot2.Visible = True Then
            Else
                If comboPhaseSeq_slot2.Items.Count = 0 Then
                    comboPhaseSeq_slot2.Visible = False
                    pnlComboPhaseSeq_slot2.BackColor = Color.Cyan
                End If
            End If
            If Not comboMissingCurrent_slot2.Visible = True Then
            Else
                If comboMissingCurrent_slot2.Items.Count = 0 Then
                    comboMissingCurrent_slot2.Visible = False
                    pnlComboMissingCurrent_slot2.BackColor = Color.Cyan
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rules as slot 1, applied to slot 3's combos and panels.
    ''' </summary>
    Private Sub toggleComboBoxesSlot3()

        If comboSCMConfig_slot3.Items.Count = 0 Then
            comboPhaseConfig_slot3.Visible = False
            pnlComboPhaseConfig_slot3.BackColor = Color.Cyan
            comboPhaseAngle_slot3.Visible = False
            pnlComboPhaseAngle_slot3.BackColor = Color.Cyan
            comboPhaseSeq_slot3.Visible = False
            pnlComboPhaseSeq_slot3.BackColor = Color.Cyan
            comboMissingCurrent_slot3.Visible = False
            pnlComboMissingCurrent_slot3.BackColor = Color.Cyan
        Else
            If Not comboPhaseConfig_slot3.Visible = True Then
            Else
                If comboPhaseConfig_slot3.Items.Count = 0 Then
                    comboPhaseConfig_slot3.Visible = False
                    pnlComboPhaseConfig_slot3.BackColor = Color.Cyan
                End If
            End If
            If Not comboPhaseAngle_slot3.Visible = True Then
            Else
                If comboPhaseAngle_slot3.Items.Count = 0 Then
                    comboPhaseAngle_slot3.Visible = False
                    pnlComboPhaseAngle_slot3.BackColor = Color.Cyan
                End If
            End If
            If Not comboPhaseSeq_slot3.Visible = True Then
            Else
                If comboPhaseSeq_slot3.Items.Count = 0 Then
                    comboPhaseSeq_slot3.Visible = False
                    pnlComboPhaseSeq_slot3.BackColor = Color.Cyan
                End If
            End If
            If Not comboMissingCurrent_slot3.Visible = True Then
            Else
                If comboMissingCurrent_slot3.Items.Count = 0 Then
                    comboMissingCurrent_slot3.Visible = False
                    pnlComboMissingCurrent_slot3.BackColor = Color.Cyan
                End If
            End If
        End If
    End Sub

End Class
