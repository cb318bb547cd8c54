' Keeps a demodulation test's band alarms consistent across four tables: actualTable and
' BandAlarms in atd.demod.dsBandAlarms, and the reg and peak tables of a test dataset. Initialize
' builds the display schema, loads the stored alarm and peak definitions through the PDO object,
' drops ordering numbers recorded as deleted, and then GetBandAlarmsAndPeaks either rebuilds
' actualTable from the stored rows or generates default bands. Ordering_Seq is the fixed key that
' links one band across all four tables. LCOrderSeq, mirrored as lc_display_ordering_seq, is the
' visible position, which AddNewBandAlarm, Edit and deleteRowFromATDDemodTest shift so the
' positions stay contiguous. Peaks come from BandAlarmCalculations.FindPeak over the linear and dB
' spectra, and for asset types with default bands the first two ordering numbers also feed the
' speed values held on atd.demod.Spec.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports ZenroLin.belmemex.emax
Imports System.Math
Imports System.Windows.Forms
Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' Builds and maintains the band alarm tables of a demodulation test. actualTable holds every band.
''' BandAlarms holds only the bands whose center lies inside the current range, numbered 1..n for
''' display. Every change is mirrored into the q_belmemex_spa_alarm_reg and q_belmemex_spa_peak tables
''' of the dataset chosen by GetCorrectDataDataset.
''' </summary>
Public Class BandAlarms
    ''' <summary>
    ''' Shared test state that every method reads and writes: atd.demod holds the band alarm
    ''' dataset, the spectra, Range and the default band count, and atd.com holds the mode, the
    ''' saved flags and the template and test data datasets.
    ''' </summary>
    Private atd As ZenroLin.belmemex.emax.ActiveTestData

    Private _bandAlarmCalc As BandAlarmCalculations
    ''' <summary>
    ''' Created once in the constructor and used only by LoadIntoChart, which hands the chart and
    ''' grid straight to it.
    ''' </summary>
    Private _bandAlarmLoader As BandAlarmLoader

    ''' <summary>
    ''' The loader needs a charting object, so when the caller passes none, one is fetched by name
    ''' from the UI reference held by the active test data.
    ''' </summary>
    Public Sub New(ByRef active_test_data As ZenroLin.belmemex.emax.ActiveTestData, Optional ByVal charting_obj As Object = Nothing)
        atd = active_test_data

        If IsNothing(charting_obj) Then
            _bandAlarmLoader = New BandAlarmLoader(atd, atd.GetUIRef.getcomponentref("Charting"))
        Else
            _bandAlarmLoader = New BandAlarmLoader(atd, charting_obj)
        End If
    End Sub

    ''' <summary>
    ''' Adds one live row to the reg table and returns the next free Ordering_Seq, which is one more
    ''' than the largest Ordering_Seq in actualTable. For example, if actualTable holds 1, 2 and 5,
    ''' the result is 6. The caller must stamp that number on its band row before calling
    ''' CreatePeakAlarm. The site, id and type columns come from the first reg row, and the band's
    ''' name, edges and amplitudes come from the incoming row. It returns -1 only when the outer
    ''' handler catches an error.
    ''' </summary>
    Private Function CreateSPAalarmRegEntry(ByVal incoming_band_alarm_row As System.Data.DataRow) As Integer
        Try
            Dim ds_correct As DataSet = GetCorrectDataDataset()
            'Declare variable
            Dim new_row As DataRow
            Dim existing_row As DataRow
            Dim new_seq_num As Integer
            Dim highest_ordering_seq As Integer = 0

            Dim found_rows() As DataRow
            Dim selection_string As String

            new_seq_num = incoming_band_alarm_row("LCOrderSeq")

            Try
                ' The scan runs before the caller adds its new row to actualTable, so the new band
                ' never counts itself. An empty table leaves the maximum at 0, which gives 1. If
                ' reading a row fails, the error is reported and the maximum found up to that
                ' point is kept.
                For Each incoming_row As DataRow In atd.demod.dsBandAlarms.Tables("actualTable").Rows
                    If incoming_row("Ordering_Seq") > highest_ordering_seq Then
                        highest_ordering_seq = incoming_row("Ordering_Seq")
                    End If
                Next

            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try

            'Create new row
            If ds_correct.Tables("q_belmemex_spa_alarm_reg").Rows.Count = 0 Then
                Return (highest_ordering_seq + 1)
            End If
            ' The first reg row, in whatever state it has, acts as the template for all the key
            ' and type columns below.
            existing_row = ds_correct.Tables("q_belmemex_spa_alarm_reg").Rows(0)
            ' Site, id and unit columns are copied from the first existing reg row. With an empty
            ' reg table no reg row is added, and only the new number is returned.
            new_row = ds_correct.Tables("q_belmemex_spa_alarm_reg").NewRow

            new_row.Item("alarm_db_site") = existing_row.Item("alarm_db_site")
            new_row.Item("alarm_db_id") = existing_row.Item("alarm_db_id")
            new_row.Item("meas_loc_site") = existing_row.Item("meas_loc_site")
            new_row.Item("meas_loc_UUID") = existing_row.Item("meas_loc_UUID").ToString
            new_row.Item("ml_db_site") = existing_row.Item("ml_db_site")
            new_row.Item("ml_db_id") = existing_row.Item("ml_db_id")
            new_row.Item("ml_type_code") = existing_row.Item("ml_type_code")
            new_row.Item("mc_db_site") = existing_row.Item("mc_db_site")
            new_row.Item("mc_db_id") = existing_row.Item("mc_db_id")
            new_row.Item("mc_type_code") = existing_row.Item("mc_type_code")
            new_row.Item("al_db_site") = existing_row.Item("al_db_site")
            new_row.Item("al_db_id") = existing_row.Item("al_db_id")
            new_row.Item("al_type_code") = existing_row.Item("al_type_code")
            new_row.Item("eu_db_site") = existing_row.Item("eu_db_site")
            new_row.Item("eu_db_id") = existing_row.Item("eu_db_id")
            new_row.Item("eu_type_code") = existing_row.Item("eu_type_code")
            new_row.Item("lc_alert_db_site") = existing_row.Item("lc_alert_db_site")
            new_row.Item("lc_alert_db_id") = existing_row.Item("lc_alert_db_id")
            new_row.Item("lc_alert_db_type_code") = existing_row.Item("lc_alert_db_type_code")
            new_row.Item("min_amplitude") = existing_row.Item("min_amplitude")
            new_row.Item("pst_sc_db_site") = existing_row.Item("pst_sc_db_site")
            new_row.Item("pst_sc_db_id") = existing_row.Item("pst_sc_db_id")
            new_row.Item("pst_sc_type_code") = existing_row.Item("pst_sc_type_code")
            ' Rows are written with rstat_type_code 1. Every live-row filter in this class
            ' excludes '0', so a row written with 1 is treated as live by those filters.
            new_row.Item("rstat_type_code") = 1
            new_row.Item("ordering_seq") = highest_ordering_seq + 1
            new_row.Item("freq_or_order") = "F"
            ' The alarm start time is the test's GMT date time, so each new registration carries
            ' the time of the test it was added to.
            new_row.Item("gmt_alarm_start") = atd.com.m_GMTTestDateTime

            new_row.Item("name") = incoming_band_alarm_row("BandName")
            new_row.Item("min_in_hz_or_ord") = incoming_band_alarm_row("minFreq")
            new_row.Item("max_in_hz_or_ord") = incoming_band_alarm_row("maxFreq")
            new_row.Item("max_amplitude") = incoming_band_alarm_row("max_amplitude")
            new_row.Item("lc_alert_max_amplitude") = incoming_band_alarm_row("alert_max_amplitude")
            ' The display position is set to the new ordering number, not to the caller's
            ' LCOrderSeq. Callers that need a different position rewrite it later through
            ' updateATDDemodTestWithDataRow or the renumbering in delete.
            new_row.Item("lc_display_ordering_seq") = highest_ordering_seq + 1

            'Check if row already exists in the spa_alarm_dataset
            'If Not exists, add
            selection_string = String.Format("rstat_type_code='{0}' AND ordering_seq='{1}' AND name='{2}'", new_row.Item("rstat_type_code"), new_row.Item("ordering_seq"), new_row.Item("name").ToString().Replace("'", "''"))
            ' A row is added only when no live row already has the same ordering_seq and name.
            ' Single quotes in the name are doubled for the filter syntax, so a name such as
            ' O'Neil becomes 'O''Neil'.
            found_rows = ds_correct.Tables("q_belmemex_spa_alarm_reg").Select(selection_string)
            If found_rows.Length = 0 Then
                ds_correct.Tables("q_belmemex_spa_alarm_reg").Rows.Add(new_row)
            End If

            'Update lc_display_ordering_seq for rows after the inserted one
            Try
                Dim new_spa_reg_nodeletes As DataTable
                ' The rows are copied into a clone so the next step can change a column's type; a
                ' DataTable only allows DataType changes while the table holds no data.
                new_spa_reg_nodeletes = ds_correct.Tables("q_belmemex_spa_alarm_reg").Clone
                ' Making the display position an Integer makes the >= filter below compare
                ' numbers. As text, '10' >= '9' would be false.
                new_spa_reg_nodeletes.Columns("lc_display_ordering_seq").DataType = GetType(Integer)
                For Each spa_reg_row As DataRow In ds_correct.Tables("q_belmemex_spa_alarm_reg").Rows
                    new_spa_reg_nodeletes.ImportRow(spa_reg_row)
                Next
                ' Selects every other live row whose display position is at or after the new row's
                ' position; these rows are pushed back by one.
                Dim select_string As String = String.Format("ordering_seq <> '{0}' AND rstat_type_code <> '0' AND lc_display_ordering_seq >= {1}", new_row.Item("ordering_seq"), new_row.Item("lc_display_ordering_seq"))
                Dim selected_rows() As DataRow = new_spa_reg_nodeletes.Select(select_string)

                If selected_rows.Length > 0 Then
                    For i = 0 To selected_rows.Length - 1
                        ' Each match in the copy is traced back to its live row in the real table
                        ' by ordering_seq. The new value is the copy's value plus one, so every
                        ' shift is based on the positions before this pass. For example, rows at 6
                        ' and 7 with a new row at 6 become 7 and 8. If no live row matches, the
                        ' exception ends the remaining shifts and is reported.
                        Dim updated_rows() As DataRow = ds_correct.Tables("q_belmemex_spa_alarm_reg").Select("ordering_seq = '" & selected_rows(i).Item("ordering_seq") & "' AND rstat_type_code <> '0'")
                        updated_rows(0).Item("lc_display_ordering_seq") = selected_rows(i).Item("lc_display_ordering_seq") + 1
                    Next
                End If

            Catch ex As Exception
                Debug.DisplayError(ex, "Empty Exception Handler")
            End Try


            ' The caller stores this value as the band's Ordering_Seq. It is returned whether or
            ' not the duplicate check skipped the insert.
            Return (highest_ordering_seq + 1)
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Before the test is saved, alarm edits go to the template dataset; after saving, they go to
    ''' the test data dataset. Most mirror writes here use this choice, but AddNewBandAlarm's
    ''' reorder and GetBandAlarmsAndPeaks choose their own dataset.
    ''' </summary>
    Private Function GetCorrectDataDataset() As DataSet
        If Not atd.com.m_IsTestSaved Then
            Return atd.com.m_TestDataTemplate
        Else
            Return atd.com.m_TestDataDataSet
        End If
    End Function

    ''' <summary>
    ''' Adds a live peak row keyed by the incoming band's Ordering_Seq, so that value must already
    ''' be set. The site, id and unit columns come from the first peak row. With an empty peak table
    ''' nothing is added and False is returned. True means a row was added or an identical one
    ''' already existed.
    ''' </summary>
    Private Function CreatePeakAlarm(ByVal incoming_new_band_alarm As System.Data.DataRow) As Boolean

        Try

            Dim new_row As DataRow

            'Get the correct table to use
            Dim ds_correct As DataSet = GetCorrectDataDataset()

            'If the DS is empty then there's nothing to do
            If ds_correct.Tables("q_belmemex_spa_peak").Rows.Count > 0 Then
                Dim target_row As DataRow

                ' The first existing peak row serves as the template for the key columns copied
                ' below.
                new_row = ds_correct.Tables("q_belmemex_spa_peak").NewRow
                target_row = ds_correct.Tables("q_belmemex_spa_peak").Rows(0)

                new_row("alarm_db_site") = target_row.Item("alarm_db_site")
                new_row("alarm_db_id") = target_row.Item("alarm_db_id")
                new_row("meas_loc_site") = target_row.Item("meas_loc_site")
                new_row("meas_loc_UUID") = target_row.Item("meas_loc_UUID").ToString
                new_row("eu_db_site") = target_row.Item("eu_db_site")
                new_row("eu_db_id") = target_row.Item("eu_db_id")
                new_row("eu_type_code") = target_row.Item("eu_type_code")
                new_row("rstat_type_code") = 1
                ' Both sequence numbers come from the incoming band. This row is therefore linked
                ' to the reg row by ordering_seq and shown at the band's current display position.
                new_row("ordering_seq") = incoming_new_band_alarm("Ordering_Seq")
                new_row("lc_display_ordering_seq") = incoming_new_band_alarm("LCOrderSeq")
                new_row("gmt_event") = atd.com.m_GMTTestDateTime

                ' Column lookups by name fall back to a case-insensitive match, so peakfreq and
                ' peaklevel read the band row's PeakFreq and PeakLevel columns.
                new_row("peak_freq") = incoming_new_band_alarm("peakfreq")
                new_row("peak_level") = incoming_new_band_alarm("peaklevel")

                'If the new row doesn't exist in the old DS then add it
                'Check to see if another copy of incoming row already exists within our dataset
                'If Not, add
                Dim selection_string As String = String.Format("rstat_type_code='{0}' AND ordering_seq='{1}' AND gmt_event='{2}'", new_row.Item("rstat_type_code"), new_row.Item("ordering_seq"), new_row.Item("gmt_event"))
                ' The duplicate check includes gmt_event, so a band can hold one live peak row per
                ' event time, and a repeat call for the same test time adds nothing.
                Dim found_rows() As DataRow = ds_correct.Tables("q_belmemex_spa_peak").Select(selection_string)
                If found_rows.Length = 0 Then
                    ds_correct.Tables("q_belmemex_spa_peak").Rows.Add(new_row)
                End If

                ' Only a saved test has its change flag cleared. On an unsaved test the template
                ' is being edited and nothing is flagged.
                If atd.com.m_IsTestSaved Then
                    atd.com.m_IsChangeSaved = False
                End If
            Else
                Return False
            End If
            Return True

        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes one band by its Ordering_Seq. It removes the first live reg and peak rows, marks the
    ''' actualTable row deleted, and renumbers the display positions of all remaining live reg rows
    ''' from 1 in their current order, copying each new number to the matching peak and actualTable
    ''' rows. It then rebuilds BandAlarms and records the ordering number so later loads drop it. It
    ''' returns False only if the outer handler catches an error.
    ''' </summary>
    Public Function deleteRowFromATDDemodTest(ByRef deleted_row As System.Data.DataRow) As Boolean
        Dim new_lcOrderSeq As Integer = 1
        Try
            Dim bandAlarm_ordering_seq As String
            Dim inner_selection_string As String
            Dim found_rows() As DataRow
            Dim ds_correct As DataSet

            ' The ordering number is kept as text because it is used to build the filter strings
            ' and is converted back to an integer when it is recorded at the end.
            bandAlarm_ordering_seq = CStr(deleted_row("Ordering_Seq"))
            inner_selection_string = String.Format("ordering_seq='{0}' AND rstat_type_code<>'0'", bandAlarm_ordering_seq)

            ds_correct = GetCorrectDataDataset()
            'Drop values from q_belmemex_spa_alarm_reg and q_belmemex_spa_peak
            found_rows = ds_correct.Tables("q_belmemex_spa_alarm_reg").Select(inner_selection_string)
            If found_rows.Length > 0 Then
                ' Rows.Remove drops the row from the table entirely. The actualTable row below
                ' uses Delete instead, which keeps it as a Deleted row unless it was still in the
                ' Added state.
                ds_correct.Tables("q_belmemex_spa_alarm_reg").Rows.Remove(found_rows(0))
            End If

            found_rows = ds_correct.Tables("q_belmemex_spa_peak").Select(inner_selection_string)
            If found_rows.Length > 0 Then
                ds_correct.Tables("q_belmemex_spa_peak").Rows.Remove(found_rows(0))
            End If

            found_rows = atd.demod.dsBandAlarms.Tables("actualTable").Select("Ordering_Seq ='" & bandAlarm_ordering_seq & "'")
            If found_rows.Length > 0 Then
                ' Once marked deleted, the row is excluded from the default-state Select calls
                ' that follow, so the renumbering and rebuild below do not see it.
                found_rows(0).Delete()
            End If

            Dim spa_alarm_reg_rows As System.Data.DataRow()
            ' Renumbering follows the ascending display position of the live reg rows. For
            ' example, remaining positions 1, 3 and 4 become 1, 2 and 3, and the same number is
            ' copied to each band's peak and actualTable rows.
            spa_alarm_reg_rows = ds_correct.Tables("q_belmemex_spa_alarm_reg").Select("rstat_type_code<>'0'", "lc_display_ordering_seq ASC")

            For i = 0 To spa_alarm_reg_rows.Length - 1
                Try
                    spa_alarm_reg_rows(i).Item("lc_display_ordering_seq") = new_lcOrderSeq
                    Dim match_spa_peak_each As DataRow() = ds_correct.Tables("q_belmemex_spa_peak").Select("ordering_seq='" & spa_alarm_reg_rows(i).Item("ordering_seq") & "' AND rstat_type_code<>'0'")

                    If match_spa_peak_each.Length > 0 Then
                        match_spa_peak_each(0).Item("lc_display_ordering_seq") = new_lcOrderSeq
                    End If
                    ' A band with a reg row but no actualTable row is only logged; the loop still
                    ' advances the counter, so the numbering still counts that band.
                    Dim match_actual_table_each As DataRow() = atd.demod.dsBandAlarms.Tables("actualTable").Select("Ordering_Seq ='" & spa_alarm_reg_rows(i).Item("Ordering_Seq") & "'")
                    If match_actual_table_each.Length > 0 Then
                        match_actual_table_each(0).Item("LCOrderSeq") = new_lcOrderSeq
                    Else
                        Debug.WriteLine("Found no results for updateActualTable")
                    End If
                Catch ex As Exception
                    Debug.DisplayError(ex, "")
                End Try
                new_lcOrderSeq = new_lcOrderSeq + 1
            Next

            Dim results As DataRow()
            ' The display table is rebuilt from actualTable rows whose centre is at or below
            ' Range, in display order, and then renumbered from 1. BandAlarms was cleared just
            ' before, so Rows(i) is the row imported in the same pass. For example, bands at 1 to
            ' 4 with band 3 above Range appear as 1, 2 and 3.
            results = atd.demod.dsBandAlarms.Tables("actualTable").Select("centerFreq<=" & atd.demod.Range, "LCOrderSeq ASC")
            atd.demod.dsBandAlarms.Tables("BandAlarms").Clear()
            For i = 0 To results.Length - 1
                atd.demod.dsBandAlarms.Tables("BandAlarms").ImportRow(results(i))
                atd.demod.dsBandAlarms.Tables("BandAlarms").Rows(i).Item("LCOrderSeq") = i + 1
            Next

            ' The recorded id is later read by CleanDeletedAlarms and by
            ' CleanDeletedAlarmsFromDbData during Initialize, so reloaded data and display rows
            ' drop this band as well.
            atd.demod.DeletedBandAlarmIds.Add(CInt(bandAlarm_ordering_seq))

            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds a band from an editor row that gives its name, centre, half-width, requested display
    ''' position and levels. It finds the band's peaks in the current range's spectrum, builds the
    ''' actualTable row, creates the reg and peak mirror rows, shifts later bands down by one, and
    ''' rebuilds BandAlarms. The assigned Ordering_Seq is written back into incoming_new_row.
    ''' </summary>
    Public Function AddNewBandAlarm(ByRef incoming_new_row As System.Data.DataRow) As Boolean
        Try
            Dim parent_ds As DataSet
            Dim center_freq As Single
            Dim freq_range As Single
            Dim max_freq As Single
            Dim min_freq As Single
            Dim peaklevel As Double
            Dim peakfreq As Double
            Dim dbpeaklevel As Double
            Dim dbpeakfreq As Double

            parent_ds = atd.demod.dsBandAlarms

            'get the frequency and amplitude data
            Dim sample_data() As Single = Nothing
            Dim db_sample_data() As Single = Nothing
            Dim data_size As Integer = 0
            ' Fills the linear and dB sample arrays and their size for the spectrum range selected
            ' by RangeRefID; the peak searches below read only these arrays.
            BandAlarmCalculations.getDataForRange(sample_data, db_sample_data, data_size, atd.demod.RangeRefID, atd.demod.dsDemodSpectrumData)

            ' Finding peak level
            center_freq = incoming_new_row("centerFreq")
            freq_range = incoming_new_row("freqRange")

            ' freqRange is a half-width, so the band spans centre ± range. For example, centre 10
            ' and range 0.5 give edges 9.5 and 10.5.
            max_freq = center_freq + freq_range
            min_freq = center_freq - freq_range

            ' The peak between the band edges is found separately in the linear and dB data. The
            ' frequency and level of each result are what is stored on the new row.
            BandAlarmCalculations.FindPeak(sample_data, data_size, min_freq, max_freq, peakfreq, peaklevel, atd.demod.SampFreq, atd.demod.SampFreqFactor)
            BandAlarmCalculations.FindPeak(db_sample_data, data_size, min_freq, max_freq, dbpeakfreq, dbpeaklevel, atd.demod.SampFreq, atd.demod.SampFreqFactor)

            'Creating new row for inserting
            Dim new_row As System.Data.DataRow
            ' The new row starts from actualTable's schema, so LCOrderSeq and Ordering_Seq are
            ' integer columns here.
            new_row = parent_ds.Tables("actualTable").NewRow

            new_row("LCOrderSeq") = incoming_new_row("LCOrderSeq")
            new_row("BandName") = incoming_new_row("BandName")
            new_row("centerFreq") = center_freq
            new_row("freqRange") = freq_range
            new_row("minFreq") = min_freq
            new_row("maxFreq") = max_freq

            Dim level_in_V As Single, level_in_VdB As Single, alertlevel_in_V As Single, alertlevel_in_VdB As Single
            ' In dB plot mode the entered levels are taken as dB and converted to linear;
            ' otherwise they are taken as linear and converted to dB. Both forms are stored either
            ' way, using the factor 20 and the mode as passed.
            If atd.demod.Spec.PlotMode = atd.demod.Spec.dBPlot Then
                level_in_V = VoltageCurrentConversion.ConvertToLinearVC(incoming_new_row("alarmLevel"), 20, atd.com.m_Mode)
                level_in_VdB = incoming_new_row("alarmLevel")
                alertlevel_in_V = VoltageCurrentConversion.ConvertToLinearVC(incoming_new_row("alertLevel"), 20, atd.com.m_Mode)
                alertlevel_in_VdB = incoming_new_row("alertLevel")
            Else
                level_in_V = incoming_new_row("alarmLevel")
                level_in_VdB = VoltageCurrentConversion.ConvertToDecibelVC(incoming_new_row("alarmLevel"), 20)
                alertlevel_in_V = incoming_new_row("alertLevel")
                alertlevel_in_VdB = VoltageCurrentConversion.ConvertToDecibelVC(incoming_new_row("alertLevel"), 20)
            End If
            new_row("alarmLevel") = level_in_V
            new_row("dBalarmLevel") = level_in_VdB
            new_row("alertLevel") = alertlevel_in_V
            new_row("dBalertLevel") = alertlevel_in_VdB
            new_row("PeakLevel") = peaklevel
            new_row("dBPeakLevel") = dbpeaklevel
            new_row("PeakFreq") = peakfreq
            new_row("dBPeakFreq") = dbpeakfreq

            'Setting the line levels
            new_row("alarmLineLevel") = level_in_V
            new_row("dBalarmLineLevel") = level_in_VdB
            new_row("alertLineLevel") = alertlevel_in_V
            new_row("dBalertLineLevel") = alertlevel_in_VdB

            ' The linear levels are stored as the amplitudes that CreateSPAalarmRegEntry copies
            ' into the reg row's max_amplitude and lc_alert_max_amplitude.
            new_row("max_amplitude") = level_in_V
            new_row("alert_max_amplitude") = alertlevel_in_V

            ' New bands always get these fixed colour strings; they are not taken from the editor
            ' row.
            new_row("alarm_color") = "255,0,0"
            new_row("alert_color") = "255,255,0"

            ' The order matters. The reg entry supplies the Ordering_Seq, the peak row needs that
            ' number, and the row joins actualTable only after the reg scan, so it does not count
            ' itself in the maximum.
            new_row("Ordering_Seq") = CreateSPAalarmRegEntry(new_row)
            CreatePeakAlarm(new_row)
            parent_ds.Tables("actualTable").Rows.Add(new_row)
            'Update the Ordering_Seq after creating the reg entry
            incoming_new_row("Ordering_Seq") = new_row("Ordering_Seq")

            'Get rows below added row and reorder
            Try
                Dim found_rows() As DataRow
                Dim select_string As String

                ' Finds every band at or after the requested position other than the new one; each
                ' is pushed back one place. For example, adding at position 3 moves bands at 3 and
                ' 4 to 4 and 5.
                select_string = "LCOrderSeq >= " & incoming_new_row("LCOrderSeq") & " AND Ordering_Seq <> " & incoming_new_row("Ordering_Seq") & ""
                found_rows = parent_ds.Tables("actualTable").Select(select_string)

                Dim found_spa_rows() As DataRow
                Dim createNewPeak As Boolean = True
                Try

                    ' The peak rows to renumber come from the test data dataset when it has a peak
                    ' table, and otherwise from the template. This choice does not depend on
                    ' whether the test has been saved.
                    If Not atd.com.m_TestDataDataSet.Tables.Contains("q_belmemex_spa_peak") Then
                        createNewPeak = False
                    End If
                Catch ex As Exception
                    createNewPeak = False
                End Try
                If found_rows.Length > 0 Then
                    For x As Integer = 0 To found_rows.Length - 1
                        If createNewPeak Then
                            'find the rows in atd.com.m_TestDataDataSet

                            found_spa_rows = atd.com.m_TestDataDataSet.Tables("q_belmemex_spa_peak").Select("ordering_seq = '" & found_rows(x).Item("Ordering_Seq") & "'")

                        Else
                            found_spa_rows = atd.com.m_TestDataTemplate.Tables("q_belmemex_spa_peak").Select("ordering_seq = '" & found_rows(x).Item("Ordering_Seq") & "'")

                        End If
                        ' The peak row takes the band's shifted position. If a band has no peak
                        ' row, the indexing fails and the method returns False, even though the
                        ' band has already been added to actualTable and the mirror tables.
                        found_rows(x).Item("LCOrderSeq") = found_rows(x).Item("LCOrderSeq") + 1
                        found_spa_rows(0).Item("lc_display_ordering_seq") = found_rows(x).Item("LCOrderSeq")
                    Next
                End If

                Dim results As DataRow()
                ' Same rebuild as in delete: bands with a centre at or below Range, in display
                ' order, renumbered from 1.
                results = parent_ds.Tables("actualTable").Select("centerFreq<=" & atd.demod.Range, "LCOrderSeq ASC")
                atd.demod.dsBandAlarms.Tables("BandAlarms").Clear()
                For i = 0 To results.Length - 1
                    atd.demod.dsBandAlarms.Tables("BandAlarms").ImportRow(results(i))
                    atd.demod.dsBandAlarms.Tables("BandAlarms").Rows(i).Item("LCOrderSeq") = i + 1
                Next
            Catch ex As Exception
                Return False
            End Try

            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Applies an edited band row: it moves the band to its new display position, shifts the bands
    ''' in between, rewrites the band's edges, levels and name in actualTable, pushes everything to
    ''' the mirror tables, and rebuilds BandAlarms. The levels in edit_row are treated as linear and
    ''' converted to dB. It returns False if the band has no actualTable row or on any other caught
    ''' error.
    ''' </summary>
    Public Function Edit(ByRef edit_row As System.Data.DataRow) As Boolean
        Try
            Dim parent_ds As DataSet = atd.demod.dsBandAlarms
            Dim data() As Single = atd.demod.dbDemodData
            Dim center_freq As Single
            Dim freq_range As Single
            Dim max_freq As Single
            Dim min_freq As Single
            Dim peaklevel As Double
            Dim peakfreq As Double
            Dim dbpeaklevel As Double
            Dim dbpeakfreq As Double

            Dim alarm_Level As Single
            Dim alert_Level As Single
            Dim alarm_line_Level As Single
            Dim dBalarm_line_Level As Single
            Dim alert_line_Level As Single
            Dim dBalert_line_Level As Single
            Dim rawData() As Single
            Dim rawdBData() As Single
            Dim sizingParam As Integer = 0
            Dim recalcPeaks As Boolean
            ' Current-range spectrum data is loaded before any branch, but it is only used when
            ' peaks are recomputed below.
            BandAlarmCalculations.getDataForRange(rawData, rawdBData, sizingParam, atd.demod.RangeRefID, atd.demod.dsDemodSpectrumData)
            Dim order As String = edit_row.Item("Ordering_Seq")

            Dim row As DataRow() = parent_ds.Tables(0).Select("Ordering_Seq='" & order & "'")
            Dim actualRow As DataRow() = parent_ds.Tables("actualTable").Select("Ordering_Seq='" & order & "'")
            center_freq = edit_row.Item("centerFreq")
            freq_range = edit_row.Item("freqRange")
            max_freq = center_freq + freq_range
            min_freq = center_freq - freq_range

            Dim LCOrderSeq As Integer = edit_row.Item("LCOrderSeq")
            ' actualTable still holds the old position, so comparing it with the edited position
            ' tells which way the band moved.
            Dim actualLOrderSeq As Integer = actualRow(0).Item("LCOrderSeq")

            Try
                ' Moving up shifts the bands in [new, old) down by one; for example, moving from 5
                ' to 2 makes 2, 3 and 4 into 3, 4 and 5. Moving down shifts the bands in (old,
                ' new] up by one; for example, moving from 2 to 5 makes 3, 4 and 5 into 2, 3 and
                ' 4. An unchanged position selects nothing.
                If actualLOrderSeq > LCOrderSeq Then
                    ' the selected row has moved towards the beginning...
                    Dim affectedDataRows() As DataRow = parent_ds.Tables("actualTable").Select("LCOrderSeq >=" & edit_row.Item("LCOrderSeq") & " AND " & "LCOrderSeq <" & actualLOrderSeq & "")
                    If affectedDataRows.Length > 0 Then

                        For i = 0 To affectedDataRows.Length - 1
                            ' The edited band itself is excluded by its Ordering_Seq, so only its
                            ' neighbours are renumbered here.
                            If affectedDataRows(i).Item("Ordering_Seq") <> order Then

                                affectedDataRows(i).Item("LCOrderSeq") = affectedDataRows(i).Item("LCOrderSeq") + 1
                                ' Each shifted neighbour's new position is mirrored to its reg and
                                ' peak rows, passing False so its stored edges and peaks are left
                                ' alone.
                                updateATDDemodTestWithDataRow(affectedDataRows(i), False)
                            End If

                        Next
                    End If
                Else
                    ' the selected row has moved towards the end...
                    Dim selection_string As String = String.Format("LCOrderSeq<= {0} AND LCOrderSeq > {1} ", edit_row.Item("LCOrderSeq"), actualLOrderSeq)
                    ' The upper bound is inclusive and the lower bound exclusive, so the band's
                    ' old slot is not shifted again.
                    Dim affectedDataRows() As DataRow = parent_ds.Tables("actualTable").Select(selection_string)
                    If affectedDataRows.Length > 0 Then

                        For i = 0 To affectedDataRows.Length - 1
                            If affectedDataRows(i).Item("Ordering_Seq") <> order Then

                                affectedDataRows(i).Item("LCOrderSeq") = affectedDataRows(i).Item("LCOrderSeq") - 1
                                updateATDDemodTestWithDataRow(affectedDataRows(i), False)
                            End If

                        Next
                    End If
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "Empty Exception Handler")
            End Try

            ' The row is selected again after the shifts, and then receives the edited position
            ' and frequencies.
            actualRow = parent_ds.Tables("actualTable").Select("Ordering_Seq='" & order & "'")
            actualRow(0).Item("LCOrderSeq") = edit_row.Item("LCOrderSeq")
            actualRow(0).Item("centerFreq") = center_freq
            actualRow(0).Item("freqRange") = freq_range

            actualRow(0).Item("minFreq") = min_freq
            actualRow(0).Item("maxFreq") = max_freq

            ' Only bands past the default count get new peaks here; with a default count of 2,
            ' bands 1 and 2 keep their peaks and band 3 is searched again. recalcPeaks also
            ' decides whether the mirror rows get the new edges and peak values.
            If CDbl(order) > atd.demod.defaultBandAlarmCount Then

                recalcPeaks = True
                BandAlarmCalculations.FindPeak(rawData, sizingParam, min_freq, max_freq, peakfreq, peaklevel, atd.demod.SampFreq, atd.demod.SampFreqFactor)
                BandAlarmCalculations.FindPeak(rawdBData, sizingParam, min_freq, max_freq, dbpeakfreq, dbpeaklevel, atd.demod.SampFreq, atd.demod.SampFreqFactor)
                actualRow(0).Item("PeakLevel") = peaklevel
                actualRow(0).Item("dBPeakLevel") = dbpeaklevel
                actualRow(0).Item("PeakFreq") = peakfreq
                actualRow(0).Item("dBPeakFreq") = dbpeakfreq

            End If


            actualRow(0).Item("BandName") = edit_row.Item("BandName")
            ' Edit always treats the incoming levels as linear and derives dB from them, whatever
            ' the plot mode.
            alarm_Level = edit_row.Item("alarmLevel")
            actualRow(0).Item("alarmLevel") = alarm_Level
            actualRow(0).Item("dBalarmLevel") = VoltageCurrentConversion.ConvertToDecibelVC(alarm_Level, 20)
            alert_Level = edit_row.Item("alertLevel")
            actualRow(0).Item("alertLevel") = alert_Level
            actualRow(0).Item("dBalertLevel") = VoltageCurrentConversion.ConvertToDecibelVC(alert_Level, 20)

            ' A zero level leaves its line level variables at their initial 0 instead of
            ' converting zero.
            If alarm_Level <> 0 Then
                alarm_line_Level = edit_row.Item("alarmLevel")
                dBalarm_line_Level = VoltageCurrentConversion.ConvertToDecibelVC(alarm_Level, 20)
            End If

            If alert_Level <> 0 Then
                alert_line_Level = alert_Level
                dBalert_line_Level = VoltageCurrentConversion.ConvertToDecibelVC(alert_Level, 20)
            End If

            actualRow(0).Item("alarmLineLevel") = alarm_line_Level
            actualRow(0).Item("dBalarmLineLevel") = dBalarm_line_Level
            actualRow(0).Item("alertLineLevel") = alert_line_Level
            actualRow(0).Item("dBalertLineLevel") = dBalert_line_Level

            ' The amplitudes are what updateATDDemodTestWithDataRow copies into the reg row's
            ' max_amplitude and lc_alert_max_amplitude.
            actualRow(0).Item("max_amplitude") = alarm_Level
            actualRow(0).Item("alert_max_amplitude") = alert_Level

            ' This sends the band's name, amplitudes and display position to the mirror tables,
            ' plus its edges and peaks when they were recomputed above.
            updateATDDemodTestWithDataRow(actualRow(0), recalcPeaks)

            Dim results As DataRow()
            ' Same rebuild as in delete and add, so the display table reflects the new position
            ' and centre.
            results = atd.demod.dsBandAlarms.Tables("actualTable").Select("centerFreq<=" & atd.demod.Range, "LCOrderSeq ASC")
            atd.demod.dsBandAlarms.Tables("BandAlarms").Clear()
            For i = 0 To results.Length - 1
                atd.demod.dsBandAlarms.Tables("BandAlarms").ImportRow(results(i))
                atd.demod.dsBandAlarms.Tables("BandAlarms").Rows(i).Item("LCOrderSeq") = i + 1
            Next

            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds the display table schema under the name BandAlarms. Ordering_Seq and LCOrderSeq are
    ''' text here, while actualTable, cloned from this schema, changes both to Integer. An existing
    ''' BandAlarms table is removed first, so each rebuild starts empty.
    ''' </summary>
    Private Function BuildBandAlarmsDataset() As Boolean

        Const BA_ACTUAL_TABLE As String = "BandAlarms"

        'Dataset to pass to Band Alarms form
        Dim band_alarms_dt As DataTable
        Dim band_alarm_column As DataColumn

        'Setup Data Table
        band_alarms_dt = New DataTable(BA_ACTUAL_TABLE)

        ' The column order matters. CopyDataRowIntoTable and the ItemArray copies in
        ' InitDatatables move values by position between this table and its clone, actualTable.
        band_alarm_column = New DataColumn("Ordering_Seq", Type.GetType("System.String")) 'seq number
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("LCOrderSeq", Type.GetType("System.String"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("BandName", Type.GetType("System.String"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("centerFreq", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("freqRange", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("alarmLevel", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("alertLevel", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("PeakLevel", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("PeakFreq", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("dBalarmLevel", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("dBalertLevel", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("dBPeakLevel", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("dBPeakFreq", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("minFreq", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("maxFreq", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("alarmLineLevel", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("alertLineLevel", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("dBalarmLineLevel", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("dBalertLineLevel", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("max_amplitude", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("alert_max_amplitude", Type.GetType("System.Single"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("alarm_color", Type.GetType("System.String"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("alert_color", Type.GetType("System.String"))
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("BandSelected", Type.GetType("System.Boolean")) 'new
        band_alarms_dt.Columns.Add(band_alarm_column)

        band_alarm_column = New DataColumn("BandChanged", Type.GetType("System.Boolean")) 'new
        band_alarms_dt.Columns.Add(band_alarm_column)



        ' The table is attached to the shared band alarm dataset, whose first table is used by
        ' other methods as the schema source for new rows.
        With atd.demod.dsBandAlarms
            .DataSetName = "DemodBandAlarms"
            ' Removing the old table before adding the new one prevents a duplicate-name error
            ' when Initialize runs again.
            If .Tables.Contains(band_alarms_dt.TableName) Then
                .Tables.Remove(band_alarms_dt.TableName)
            End If

            .Tables.Add(band_alarms_dt)
        End With

        Return True
    End Function

    ''' <summary>
    ''' Copies one band's actualTable values into its live reg and peak rows, matched by
    ''' ordering_seq. The name, amplitudes and display position are always written, and
    ''' min_amplitude is reset to 0. When edit_peak_data is True, the edges and peak values are also
    ''' written. A band with no live reg row fails the indexing and returns False.
    ''' </summary>
    Private Function updateATDDemodTestWithDataRow(ByVal incoming_demod_alarm_datarow As DataRow, ByVal edit_peak_data As Boolean) As Boolean


        Try
            ' The lowercase name still resolves to the Ordering_Seq column, because column lookup
            ' falls back to a case-insensitive match.
            Dim ordering_seq As String = incoming_demod_alarm_datarow("ordering_seq")

            Dim ds_correct As DataSet = GetCorrectDataDataset()
            Dim target_alarm_reg_rows() As DataRow = Nothing
            Dim target_peak_rows() As DataRow = Nothing

            Try
                ' If either select fails, the error is reported and the arrays stay Nothing, so
                ' the indexing below fails and the outer handler returns False.
                target_alarm_reg_rows = ds_correct.Tables("q_belmemex_spa_alarm_reg").Select("Ordering_Seq='" & ordering_seq & "' AND rstat_type_code<>'0'")
                target_peak_rows = ds_correct.Tables("q_belmemex_spa_peak").Select("Ordering_Seq='" & ordering_seq & "' AND rstat_type_code<>'0'")

            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try

            ' The edges are written to the reg row and the peaks to the peak row, if one exists; a
            ' band without a peak row still has its reg row updated.
            If edit_peak_data Then
                target_alarm_reg_rows(0).Item("min_in_hz_or_ord") = incoming_demod_alarm_datarow("minFreq")
                target_alarm_reg_rows(0).Item("max_in_hz_or_ord") = incoming_demod_alarm_datarow("maxFreq")


                If target_peak_rows.Length > 0 Then
                    target_peak_rows(0).Item("peak_freq") = incoming_demod_alarm_datarow("peakfreq")
                    target_peak_rows(0).Item("peak_level") = incoming_demod_alarm_datarow("peaklevel")
                End If
            End If

            ' The name and amplitudes are sent on every call, including the neighbour shifts in
            ' Edit.
            target_alarm_reg_rows(0).Item("name") = incoming_demod_alarm_datarow("BandName")

            ' The stored minimum amplitude is reset to 0 on every update, whatever the reg row
            ' held before.
            target_alarm_reg_rows(0).Item("min_amplitude") = 0
            target_alarm_reg_rows(0).Item("max_amplitude") = incoming_demod_alarm_datarow("max_amplitude")
            target_alarm_reg_rows(0).Item("lc_alert_max_amplitude") = incoming_demod_alarm_datarow("alert_max_amplitude")
            target_alarm_reg_rows(0).Item("lc_display_ordering_seq") = incoming_demod_alarm_datarow("LCOrderSeq")
            If target_peak_rows.Length > 0 Then
                target_peak_rows(0).Item("lc_display_ordering_seq") = incoming_demod_alarm_datarow("LCOrderSeq")
            End If


            Return True

        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
            Return False
        End Try

    End Function

    'Used to Init a demod test that has no band alarms
    Public Function Initialize(Optional ByVal _pdo As Object = Nothing) As Boolean
        ' The order is fixed: set the default band count, build the display schema, load the
        ' stored definitions, drop deleted ordering numbers, and then fill the tables. Any failure
        ' returns False.
        Try
            Dim pdo As Object

            'set the default bandalarmcount
            'if default bandalarms are set to the speed and pole pass then use 2 otherwise 0
            'Current assets that use the new band alarm settings.
            Select Case atd.com.m_AssetTypeID
                ' Asset type ids not listed here leave defaultBandAlarmCount at whatever value it
                ' already held.
                Case "1", "2", "3" 'Motor Current, ai_turbine, ai_generator
                    atd.demod.defaultBandAlarmCount = 2
                Case "5", "6", "7" 'dc_motor_current_15a, dc_armature_voltage, dc_field_excitor
                    atd.demod.defaultBandAlarmCount = 0
            End Select

            ' The schema must exist before GetBandAlarmsAndPeaks, which clones the dataset's first
            ' table to create actualTable.
            BuildBandAlarmsDataset()

            ' A PDO object passed in by the caller replaces the one held by the active test data.
            If _pdo Is Nothing Then
                pdo = atd.GetPDORef
            Else
                pdo = _pdo
            End If


            ' Load Band Alarms Definitions
            atd.demod.Spec.SpaAlarm = pdo.getSpaAlarmReg(atd.com.m_AssetOrgSite, atd.com.m_AssetUUID, atd.com.m_TestTypeId, atd.com.m_BelmemexAssetSectionId, False, , atd.demod.Spec.SpaAlarmDef)
            ' The peak rows are loaded with the test's GMT date time passed as both time
            ' arguments.
            atd.demod.Spec.SpaPeak = pdo.getBelmeMexSpaPeak(atd.com.m_AssetOrgSite, atd.com.m_AssetUUID, atd.com.m_TestTypeId, atd.com.m_BelmemexAssetSectionId, atd.com.m_GMTTestDateTime, atd.com.m_GMTTestDateTime, False, , atd.demod.Spec.SpaPeakDef)

            ' This must run after the load and before the fill: it marks recorded deletions in the
            ' loaded tables, and GetBandAlarmsAndPeaks skips Deleted rows.
            CleanDeletedAlarmsFromDbData()

            ' The default band centres come from the demod and pole-pass frequencies already held
            ' on Spec; RecalcDefaultBandAlarmCenters and RecalcAndEditDefaultBandAlarms refresh
            ' them.
            If Not GetBandAlarmsAndPeaks(atd.demod.Spec.SpaAlarm, atd.demod.Spec.SpaPeak, atd.demod.Spec.CalcDemodfreq, atd.demod.Spec.calcPolePassFreq) Then
                Return False
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
            Return False
        End Try
        ' True is returned only when the fill succeeded and nothing threw.
        Return True
    End Function

    ''' <summary>
    ''' Forwards to the loader created in the constructor; the alarm grid is optional.
    ''' </summary>
    Public Sub LoadIntoChart(ByRef c1_chart As C1.Win.C1Chart.C1Chart, Optional ByVal fp_grid_alarms As FarPoint.Win.Spread.FpSpread = Nothing)
        _bandAlarmLoader.LoadIntoChart(c1_chart, fp_grid_alarms)
    End Sub

    ''' <summary>
    ''' Recomputes the peaks of the default bands from the current demod spectra, updates the speed
    ''' values on Spec and the mirror rows, then recomputes the sync speed, modified speed, demod
    ''' frequency and pole-pass frequency. After a caught exception the function ends without a
    ''' Return and so yields False.
    ''' </summary>
    Public Function RecalcAndEditDefaultBandAlarms(Optional ByVal verify_first As Boolean = False) As Boolean
        Try
            ' When asked to verify first, a failed current check stops the method before anything
            ' is changed.
            If verify_first Then
                If Not BandAlarmCalculations.verifyGoodCalculatePctFLA(atd) Then
                    Return False
                End If
            End If
            Dim demoddata() As Single = atd.demod.DemodData
            Dim dbdemoddata() As Single = atd.demod.dbDemodData
            Dim band_alarm_count As Int16 = 0
            Dim peakfreq As Double
            Dim peaklevel As Double
            Dim dbpeakfreq As Double
            Dim dbpeaklevel As Double

            Dim range As String = atd.demod.Range
            Dim parent_ds As DataSet = atd.demod.dsBandAlarms

            Dim rows() As DataRow
            ' actualTable's Ordering_Seq is an integer column, so this is a numeric filter;
            ' sorting by it puts the Speed band first and the Pole Pass band second.
            rows = parent_ds.Tables("actualTable").Select("Ordering_Seq<=" & atd.demod.defaultBandAlarmCount & "", "Ordering_Seq Asc")
            For Each ba_each_actual As DataRow In rows
                band_alarm_count = band_alarm_count + 1
                Dim center_freq As Single = ba_each_actual.Item("centerFreq")
                Dim freq_range As Single = ba_each_actual.Item("freqRange")

                Dim max_freq As Single = center_freq + freq_range
                Dim min_freq As Single = center_freq - freq_range

                ' Range is converted to an integer and passed as the data size, so the search
                ' covers the current demod arrays up to Range.
                BandAlarmCalculations.FindPeak(demoddata, CInt(range), min_freq, max_freq, peakfreq, peaklevel, atd.demod.SampFreq, atd.demod.SampFreqFactor)
                BandAlarmCalculations.FindPeak(dbdemoddata, CInt(range), min_freq, max_freq, dbpeakfreq, dbpeaklevel, atd.demod.SampFreq, atd.demod.SampFreqFactor)

                ba_each_actual.Item("PeakLevel") = peaklevel
                ba_each_actual.Item("dBPeakLevel") = dbpeaklevel
                ba_each_actual.Item("PeakFreq") = peakfreq
                ba_each_actual.Item("dBPeakFreq") = dbpeakfreq

                ' The position in the sorted list decides which Spec fields get the peak: the
                ' first band sets the Speed values and the second sets the FP values.
                Select Case band_alarm_count
                    Case 1 ' Speed
                        ' Preload spSpeed with the new values.
                        ' This is in Linear Mode with 1g gain.
                        atd.demod.Spec.spSpeedFq = peakfreq
                        atd.demod.Spec.spSpeedPk = CSng(VoltageCurrentConversion.ConvertToDecibelVC(peaklevel, 20))
                    Case 2 ' FP Speed
                        ' Preload fpSpeed with the new values.
                        ' This is in Linear Mode with 20g gain.
                        atd.demod.Spec.fpSpeedFq = peakfreq
                        atd.demod.Spec.fpSpeedPk = CSng(VoltageCurrentConversion.ConvertToDecibelVC(peaklevel, 20))
                End Select

                updateATDDemodTestWithDataRow(ba_each_actual, True)
            Next

            ' Each value depends on the one before it: SyncSpeed feeds ModifiedSpeed, which feeds
            ' CalcDemodfreq, which feeds calcPolePassFreq.
            atd.demod.Spec.SyncSpeed = EmaxCalculations.SyncSpeed(atd.demod.CarrierFreq, atd.com.m_NPPoles, atd.com.m_Mode)
            atd.demod.Spec.ModifiedSpeed = EmaxCalculations.ModifiedSpeed(atd.demod.Spec.SyncSpeed, atd.demod.CarrierFreq, atd.com.m_NPSpeed, atd.demod.PctFLA, atd.com.m_Mode)
            atd.demod.Spec.CalcDemodfreq = DemodCalculations.CalcFreq(atd.demod.Spec.ModifiedSpeed, atd.com.m_Mode)
            atd.demod.Spec.calcPolePassFreq = EmaxCalculations.PolePassFreq(atd.demod.CarrierFreq, atd.demod.Spec.CalcDemodfreq, atd.com.m_NPPoles, atd.com.m_Mode)

            Select Case atd.com.m_AssetTypeID
                Case "1", "2", "3" 'ai_turbine, ai_generator, Motor Current
                    ' Speed is taken from the first physical row of actualTable, times 60; for
                    ' example, a PeakFreq of 29.5 gives 1770.
                    atd.demod.Speed = atd.demod.dsBandAlarms.Tables("actualTable").Rows(0).Item("PeakFreq") * 60
                Case Else

            End Select

            ' For example, a SyncSpeed of 1800, an fpSpeedFq of 2 and 4 poles give 1800 − 60 × (2
            ' / 4) = 1770.
            atd.demod.Spec.fpSpeed = atd.demod.Spec.SyncSpeed - (60 * (atd.demod.Spec.fpSpeedFq / atd.com.m_NPPoles))
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try
    End Function

    ''' <summary>
    ''' Creates the two default bands, Speed and Pole Pass, when no stored registrations exist;
    ''' other asset types get no rows. A band whose upper edge is within Range is searched in the
    ''' current demod data, and one beyond it in the highest-range arrays passed in with their size.
    ''' </summary>
    Private Sub InitDatatables(ByVal calc_demod_freq As Single, ByVal calc_pole_pass_freq As Single, ByVal t_demod_data() As Single, ByVal t_db_demod_data() As Single, ByVal t_range As Integer)
        'Populate only if the dataset doesn't exist.
        Dim bandalarm_name As String
        Dim bandalarm_order As Integer
        Dim Center_freq As Single
        Dim Freq_range As Single
        Dim max_freq As Single
        Dim min_freq As Single

        Dim peakfreq As Double
        Dim peaklevel As Double
        Dim dbpeakfreq As Double
        Dim dbpeaklevel As Double

        Select Case atd.com.m_AssetTypeID
            Case "1", "2", "3" 'ai_turbine, ai_generator, Motor Current
                bandalarm_name = ""

                max_freq = 0.0
                min_freq = 0.0
                Center_freq = 0.0
                Freq_range = 0.0

                peakfreq = 0.0
                dbpeakfreq = 0.0
                peaklevel = 0.0
                dbpeaklevel = 0.0

                ' Speed takes ordering and display number 1, and Pole Pass takes 2.
                For y = 1 To 2
                    Dim row As DataRow = atd.demod.dsBandAlarms.Tables(0).NewRow
                    bandalarm_order = y
                    Select Case y
                        Case 1
                            bandalarm_name = "Speed"
                            ' The Speed band is ±0.12 around the computed demod frequency; for
                            ' example, 29.5 gives edges 29.38 and 29.62.
                            Freq_range = 0.12
                            Center_freq = calc_demod_freq
                            min_freq = calc_demod_freq - Freq_range
                            max_freq = calc_demod_freq + Freq_range
                        Case 2
                            bandalarm_name = "Pole Pass"
                            Freq_range = 0.3
                            Center_freq = calc_pole_pass_freq
                            min_freq = calc_pole_pass_freq - Freq_range
                            ' The Pole Pass edges are kept above zero. For example, a centre of
                            ' 0.15 gives a lower edge of 0.1 instead of −0.15. A centre of −0.25
                            ' gives an upper edge of 0.05, which is raised to 0.2.
                            If min_freq <= 0.1 Then
                                min_freq = 0.1
                            End If
                            max_freq = calc_pole_pass_freq + Freq_range
                            If max_freq <= 0.1 Then
                                max_freq = 0.2
                            End If
                    End Select

                    ' Bands within the current Range use the live demod arrays; wider bands use
                    ' the highest-range data.
                    If max_freq <= atd.demod.Range Then
                        BandAlarmCalculations.FindPeak(atd.demod.DemodData, atd.demod.Range, min_freq, max_freq, peakfreq, peaklevel, atd.demod.SampFreq, atd.demod.SampFreqFactor)
                        BandAlarmCalculations.FindPeak(atd.demod.dbDemodData, atd.demod.Range, min_freq, max_freq, dbpeakfreq, dbpeaklevel, atd.demod.SampFreq, atd.demod.SampFreqFactor)
                    Else
                        BandAlarmCalculations.FindPeak(t_demod_data, t_range, min_freq, max_freq, peakfreq, peaklevel, atd.demod.SampFreq, atd.demod.SampFreqFactor)
                        BandAlarmCalculations.FindPeak(t_db_demod_data, t_range, min_freq, max_freq, dbpeakfreq, dbpeaklevel, atd.demod.SampFreq, atd.demod.SampFreqFactor)
                    End If

                    Select Case y
                        Case 1
                            ' Preload spSpeed with the new values.
                            ' This is in Linear Mode with 1g gain.
                            atd.demod.Spec.spSpeedFq = CSng(peakfreq)
                            atd.demod.Spec.spSpeedPk = CSng(VoltageCurrentConversion.ConvertToDecibelVC(peaklevel, 20))
                        Case 2
                            ' Preload fpSpeed with the new values.
                            ' This is in Linear Mode with 20g gain.
                            atd.demod.Spec.fpSpeedFq = CSng(peakfreq)
                            atd.demod.Spec.fpSpeedPk = CSng(VoltageCurrentConversion.ConvertToDecibelVC(peaklevel, 20))
                    End Select


                    ' The Spec speed values above were already set from the real peaks. Only the
                    ' stored band is zeroed when this flag is set.
                    If atd.demod.Spec.bPercentFLAAbove150 Then
                        Freq_range = 0.0
                        peaklevel = 0.0
                        peakfreq = 0.0

                        dbpeaklevel = 0.0
                        dbpeakfreq = 0.0

                        Center_freq = 0.0
                        min_freq = 0.0
                        max_freq = 0.0

                    End If

                    row("LCOrderSeq") = bandalarm_order
                    row("BandName") = bandalarm_name
                    row("freqRange") = Freq_range
                    ' The text "0" is converted to the Single column type on assignment, so these
                    ' levels start at zero.
                    row("alarmLevel") = "0"
                    row("alertLevel") = "0"
                    row("dBalarmLevel") = "0"
                    row("dBalertLevel") = "0"
                    row("PeakLevel") = peaklevel
                    row("PeakFreq") = peakfreq

                    row("dBPeakLevel") = dbpeaklevel
                    row("dBPeakFreq") = dbpeakfreq


                    row("centerFreq") = Center_freq
                    row("minFreq") = min_freq
                    row("maxFreq") = max_freq
                    row("alarmLineLevel") = "0"
                    row("dBalarmLineLevel") = "0"
                    row("alertLineLevel") = "0"
                    row("dBalertLineLevel") = "0"

                    row("max_amplitude") = 0
                    row("alert_max_amplitude") = 0

                    row("alarm_color") = "255,0,0"
                    row("alert_color") = "255,255,0"

                    ' When actualTable starts empty, each default row is added to it before the
                    ' next pass, so the returned Ordering_Seq values are 1 and then 2.
                    row("Ordering_Seq") = CreateSPAalarmRegEntry(row)
                    CreatePeakAlarm(row)

                    Try
                        ' The working row is never added itself. Separate copies of its values go
                        ' into BandAlarms, if that table exists, and into actualTable.
                        If atd.demod.dsBandAlarms.Tables.Contains("BandAlarms") Then
                            Dim test As DataRow = atd.demod.dsBandAlarms.Tables("BandAlarms").NewRow()
                            test.ItemArray = row.ItemArray.Clone
                            atd.demod.dsBandAlarms.Tables("BandAlarms").Rows.Add(test)
                        End If

                        ' actualTable was cloned from the same schema, so copying the values by
                        ' position lines up.
                        Dim test2 As DataRow = atd.demod.dsBandAlarms.Tables("actualTable").NewRow()
                        test2.ItemArray = row.ItemArray.Clone()
                        atd.demod.dsBandAlarms.Tables("actualTable").Rows.Add(test2)
                    Catch ex As Exception
                        Debug.DisplayError(ex, "")
                    End Try
                Next

            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Recomputes the centre and half-width of each default band from the current motor values and
    ''' applies them through Edit. When the percent-FLA-above-150 flag is set, every default band
    ''' gets a zero centre and zero width.
    ''' </summary>
    Public Function RecalcDefaultBandAlarmCenters() As Boolean
        Try
            Dim parent_ds As DataSet = atd.demod.dsBandAlarms

            ' alert_max_amps carries the band centres and alarm_max_amps the half-widths, as the
            ' assignments below show; entry 0 is Speed and entry 1 is Pole Pass.
            Dim alarm_max_amps() As String = {"0", "0"}
            Dim alert_max_amps() As String = {"0", "0"}

            ' Zeroing the computed frequencies also leaves both arrays at "0", so the default
            ' bands collapse to zero.
            If atd.demod.Spec.bPercentFLAAbove150 Then
                atd.demod.Spec.CalcDemodfreq = 0
                atd.demod.Spec.calcPolePassFreq = 0
            Else

                atd.demod.Spec.SyncSpeed = EmaxCalculations.SyncSpeed(atd.demod.CarrierFreq, atd.com.m_NPPoles, atd.com.m_Mode)
                atd.demod.Spec.ModifiedSpeed = EmaxCalculations.ModifiedSpeed(atd.demod.Spec.SyncSpeed, atd.demod.CarrierFreq, atd.com.m_NPSpeed, atd.demod.PctFLA, atd.com.m_Mode)
                atd.demod.Spec.CalcDemodfreq = DemodCalculations.CalcFreq(atd.demod.Spec.ModifiedSpeed, atd.com.m_Mode)
                atd.demod.Spec.calcPolePassFreq = EmaxCalculations.PolePassFreq(atd.demod.CarrierFreq, atd.demod.Spec.CalcDemodfreq, atd.com.m_NPPoles, atd.com.m_Mode)
                alarm_max_amps(0) = "0.12"
                alert_max_amps(0) = atd.demod.Spec.CalcDemodfreq
                alarm_max_amps(1) = "0.3"
                alert_max_amps(1) = atd.demod.Spec.calcPolePassFreq
            End If

            ' defaultBandAlarmCount must not exceed 2, the length of both arrays; a larger count
            ' fails the indexing and returns False.
            For i As Int16 = 1 To atd.demod.defaultBandAlarmCount
                Dim rows() As DataRow = parent_ds.Tables("actualTable").Select("Ordering_Seq='" & i & "'")

                If rows.Length > 0 Then
                    ' The text values are converted to Single when they are assigned to
                    ' actualTable's columns.
                    rows(0).Item("centerFreq") = alert_max_amps(i - 1)
                    rows(0).Item("freqRange") = alarm_max_amps(i - 1)

                    ' Edit receives the actualTable row itself, so its position is unchanged and
                    ' no neighbour shifts. Its Ordering_Seq is within the default count, so Edit
                    ' also keeps its peaks and only updates the edges, levels and mirror rows.
                    Edit(rows(0))
                End If
            Next

            Return True

        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills actualTable and BandAlarms from the loaded reg and peak datasets, or generates the
    ''' default bands when no registrations exist. For each live registration it works out the
    ''' edges, levels and peaks, updates the Spec speed values for default bands, makes sure a peak
    ''' row exists when allowed, and copies the result into both tables.
    ''' </summary>
    Private Function GetBandAlarmsAndPeaks(ByRef spa_alarm_dataset As DataSet, ByRef spa_peak_dataset As DataSet, ByVal calc_demod_freq As Single, ByVal calc_pole_pass_freq As Single) As Boolean
        Try
            Dim parent_ds As DataSet = atd.demod.dsBandAlarms

            Dim freq_range As Single
            Dim alarm_line_Level As Single
            Dim dBalarm_line_Level As Single
            Dim alert_line_Level As Single
            Dim dBalert_line_Level As Single

            Dim center_freq As Single
            Dim dataSetAlarms() As Single = Nothing
            Dim dataSetdbAlarms() As Single = Nothing
            Dim dataSizing As Integer = 0

            'Init the parent Dataset and its table
            If Not atd.demod.dsBandAlarms.Tables.Contains("actualTable") Then
                ' actualTable is cloned from the display schema, with integer sequence columns so
                ' the numeric filters and sorts used elsewhere work. On later calls the existing
                ' table is only emptied.
                Dim tmpTable As New DataTable("actualTable")
                tmpTable = atd.demod.dsBandAlarms.Tables(0).Clone ' Copy the same Schema
                tmpTable.Columns("LCOrderSeq").DataType = GetType(Integer)
                tmpTable.Columns("Ordering_Seq").DataType = GetType(Integer)

                tmpTable.TableName = "actualTable"
                atd.demod.dsBandAlarms.Tables.Add(tmpTable)
            Else
                ' Clearing instead of rebuilding keeps actualTable's integer column types between
                ' loads.
                parent_ds.Tables("actualTable").Clear()
            End If

            ' The highest-range spectrum is loaded once, as the fallback data for bands whose
            ' upper edge lies beyond the current Range.
            BandAlarmCalculations.getDataWithHighestRange(dataSetAlarms, dataSetdbAlarms, dataSizing, atd.demod.dsDemodSpectrumData)

            ' An empty loaded registration table sends the work to InitDatatables, which creates
            ' the two default bands.
            If spa_alarm_dataset.Tables("q_belmemex_spa_alarm_reg").Rows.Count = 0 Then
                InitDatatables(calc_demod_freq, calc_pole_pass_freq, dataSetAlarms, dataSetdbAlarms, dataSizing)
            Else
                ' temp code for fixing bandalarm in insight mode not displaying the same as when using normal emax
                Dim ds_correct As DataSet
                ' The rows updated here come from the template in Insight mode or in an automatic
                ' Prism test, and from test data otherwise; this choice does not depend on whether
                ' the test has been saved.
                If atd.com.m_Mode = Mode.Insight Then
                    ds_correct = atd.com.m_TestDataTemplate
                Else
                    ds_correct = atd.com.m_TestDataDataSet
                End If

                If atd.com.isAutoTest AndAlso atd.com.m_Mode = Mode.Prism Then
                    ds_correct = atd.com.m_TestDataTemplate
                End If

                Dim spa_alarms_sorted() As DataRow = spa_alarm_dataset.Tables("q_belmemex_spa_alarm_reg").Select("", "lc_display_ordering_seq asc")

                Dim bandalarmname As String = ""
                Dim LCOrderingSeq As Integer
                Dim OrderingSeq As Integer
                Dim new_max_freq As Single
                Dim new_min_freq As Single
                Dim new_freq_range As Single
                Dim new_Alarm_Max_Amp As Single
                Dim new_db_Alarm_Max_Amp As Single
                Dim new_Alert_Max_Amp As Single
                Dim new_db_Alert_Max_Amp As Single
                Dim new_center_freq As Single
                Dim new_peak_freq As Double
                Dim new_peak_level As Double
                Dim new_db_peak_freq As Double
                Dim new_db_peak_level As Double
                ' Rows are visited in their stored order, not by display position. Rows marked
                ' deleted by CleanDeletedAlarmsFromDbData are skipped, because reading them would
                ' throw.
                For Each spa_alarm_loop_each As DataRow In spa_alarm_dataset.Tables("q_belmemex_spa_alarm_reg").Rows
                    If spa_alarm_loop_each.RowState = DataRowState.Deleted Then Continue For

                    Dim b_percentFLAAbove150 As Boolean = False
                    Dim newrow As DataRow = parent_ds.Tables(0).NewRow

                    bandalarmname = spa_alarm_loop_each.Item("name")
                    LCOrderingSeq = spa_alarm_loop_each.Item("lc_display_ordering_seq")
                    OrderingSeq = spa_alarm_loop_each.Item("ordering_seq")

                    'Find alarm range for this band/order
                    Dim spa_alarm_reg_rows() As DataRow = ds_correct.Tables("q_belmemex_spa_alarm_reg").Select("ordering_seq='" & OrderingSeq & "'")
                    ' Whether a peak row exists for this band decides below whether the stored
                    ' linear peak is reused or searched again.
                    Dim spa_peak_rows() As DataRow = ds_correct.Tables("q_belmemex_spa_peak").Select("ordering_seq='" & OrderingSeq & "'")
                    Dim peakDataRow() As DataRow

                    Select Case atd.com.m_AssetTypeID
                        Case "1", "2", "3" 'ai_turbine, ai_generator, Motor Current
                            'Setting the max and min frequencies.
                            'Changing mins and maxes based on the band alarm they are.
                            Select Case OrderingSeq
                                ' For these asset types the Speed and Pole Pass edges are always
                                ' recomputed from the computed frequencies and written back to the
                                ' matching reg row, replacing the stored edges.
                                Case 1 'Speed
                                    freq_range = 0.12
                                    center_freq = calc_demod_freq
                                    new_min_freq = calc_demod_freq - freq_range
                                    new_max_freq = calc_demod_freq + freq_range
                                    If spa_alarm_reg_rows.Length > 0 Then
                                        spa_alarm_reg_rows(0).Item("min_in_hz_or_ord") = new_min_freq
                                        spa_alarm_reg_rows(0).Item("max_in_hz_or_ord") = new_max_freq
                                    End If
                                Case 2 'Pole Pass
                                    freq_range = 0.3
                                    center_freq = calc_pole_pass_freq
                                    new_min_freq = calc_pole_pass_freq - freq_range
                                    If new_min_freq <= 0.1 Then
                                        new_min_freq = 0.1
                                    End If
                                    new_max_freq = calc_pole_pass_freq + freq_range
                                    If new_max_freq <= 0.1 Then
                                        new_max_freq = 0.2
                                    End If
                                    If spa_alarm_reg_rows.Length > 0 Then
                                        spa_alarm_reg_rows(0).Item("min_in_hz_or_ord") = new_min_freq
                                        spa_alarm_reg_rows(0).Item("max_in_hz_or_ord") = new_max_freq
                                    End If
                                Case Else
                                    new_min_freq = spa_alarm_loop_each.Item("min_in_hz_or_ord")
                                    new_max_freq = spa_alarm_loop_each.Item("max_in_hz_or_ord")
                                    ' Other bands take their centre and half-width from the stored
                                    ' edges; for example, edges of 9.5 and 10.5 give a centre of
                                    ' 10 and a half-width of 0.5.
                                    freq_range = (new_max_freq - new_min_freq) / 2
                                    center_freq = (new_min_freq + new_max_freq) / 2
                            End Select
                        Case Else
                            new_min_freq = spa_alarm_loop_each.Item("min_in_hz_or_ord")
                            new_max_freq = spa_alarm_loop_each.Item("max_in_hz_or_ord")
                            freq_range = (new_max_freq - new_min_freq) / 2
                            center_freq = (new_min_freq + new_max_freq) / 2
                    End Select

                    ' A zero amplitude sets the dB and line level variables to 0.
                    new_Alarm_Max_Amp = spa_alarm_loop_each.Item("max_amplitude")
                    'Skip if Alarm_Max_Amp is 0. This happens when there are no values and don't want to set the line level.
                    If new_Alarm_Max_Amp = 0 Then
                        new_db_Alarm_Max_Amp = 0
                        alarm_line_Level = 0
                        dBalarm_line_Level = 0
                    Else
                        ' A non-zero stored amplitude is linear; its dB form is derived here and
                        ' also used as the line level.
                        new_db_Alarm_Max_Amp = VoltageCurrentConversion.ConvertToDecibelVC(new_Alarm_Max_Amp, 20)
                        alarm_line_Level = new_Alarm_Max_Amp
                        dBalarm_line_Level = VoltageCurrentConversion.ConvertToDecibelVC(new_Alarm_Max_Amp, 20)
                    End If

                    new_Alert_Max_Amp = spa_alarm_loop_each.Item("lc_alert_max_amplitude")
                    If new_Alert_Max_Amp = 0 Then
                        new_db_Alert_Max_Amp = 0
                        alert_line_Level = 0
                        dBalert_line_Level = 0
                    Else
                        new_db_Alert_Max_Amp = VoltageCurrentConversion.ConvertToDecibelVC(new_Alert_Max_Amp, 20)
                        alert_line_Level = new_Alert_Max_Amp
                        dBalert_line_Level = VoltageCurrentConversion.ConvertToDecibelVC(new_Alert_Max_Amp, 20)
                    End If

                    Select Case atd.com.m_AssetTypeID
                        Case "1", "2", "3" 'ai_turbine, ai_generator, Motor Current
                            ' The linear peak is searched again for non-default bands, when Spec
                            ' asks for recalculation, when there is no stored peak row, or in
                            ' Insight mode. Otherwise the stored linear peak is reused, but the dB
                            ' peak is always searched again.
                            If (atd.demod.defaultBandAlarmCount < OrderingSeq) Or atd.demod.Spec.bReCalcPeaks Or (spa_peak_rows.Length = 0) Or atd.com.m_Mode = Mode.Insight Then 'if the available rows are below or equal to bandalarmcount then
                                If new_max_freq <= atd.demod.Range Then
                                    BandAlarmCalculations.FindPeak(atd.demod.DemodData, atd.demod.Range, new_min_freq, new_max_freq, new_peak_freq, new_peak_level, atd.demod.SampFreq, atd.demod.SampFreqFactor)
                                    BandAlarmCalculations.FindPeak(atd.demod.dbDemodData, atd.demod.Range, new_min_freq, new_max_freq, new_db_peak_freq, new_db_peak_level, atd.demod.SampFreq, atd.demod.SampFreqFactor)
                                Else
                                    BandAlarmCalculations.FindPeak(dataSetAlarms, dataSizing, new_min_freq, new_max_freq, new_peak_freq, new_peak_level, atd.demod.SampFreq, atd.demod.SampFreqFactor)
                                    BandAlarmCalculations.FindPeak(dataSetdbAlarms, dataSizing, new_min_freq, new_max_freq, new_db_peak_freq, new_db_peak_level, atd.demod.SampFreq, atd.demod.SampFreqFactor)
                                End If
                            Else
                                'load the values from the spa_peak_dataset
                                new_peak_freq = spa_peak_rows(0).Item("peak_freq")
                                new_peak_level = spa_peak_rows(0).Item("peak_level")
                                ' The dB search uses the live data within Range and the
                                ' highest-range data beyond it, as in the branch above.
                                If new_max_freq <= atd.demod.Range Then
                                    BandAlarmCalculations.FindPeak(atd.demod.dbDemodData, atd.demod.Range, new_min_freq, new_max_freq, new_db_peak_freq, new_db_peak_level, atd.demod.SampFreq, atd.demod.SampFreqFactor)
                                Else
                                    BandAlarmCalculations.FindPeak(dataSetdbAlarms, dataSizing, new_min_freq, new_max_freq, new_db_peak_freq, new_db_peak_level, atd.demod.SampFreq, atd.demod.SampFreqFactor)
                                End If
                            End If

                            Select Case OrderingSeq
                                Case 1 ' Speed
                                    ' Preload spSpeed with the new values.
                                    ' This is in Linear Mode with 1g gain.
                                    atd.demod.Spec.spSpeedFq = CSng(new_peak_freq)
                                    atd.demod.Spec.spSpeedPk = CSng(VoltageCurrentConversion.ConvertToDecibelVC(new_peak_level, 20))
                                    ' The raw linear peak is kept next to the dB value converted
                                    ' from it.
                                    atd.demod.Spec.spSpeedPkRaw = new_peak_level
                                Case 2 ' FP Speed
                                    ' Preload fpSpeed with the new values.
                                    ' This is in Linear Mode with 20g gain.
                                    atd.demod.Spec.fpSpeedFq = CSng(new_peak_freq)
                                    atd.demod.Spec.fpSpeedPk = CSng(VoltageCurrentConversion.ConvertToDecibelVC(new_peak_level, 20))
                                    atd.demod.Spec.fpSpeedPkRaw = new_peak_level
                            End Select
                            ' The flag is applied only to these asset types; the row built below
                            ' is then fully zeroed.
                            If atd.demod.Spec.bPercentFLAAbove150 Then b_percentFLAAbove150 = True
                        Case Else
                            If new_max_freq <= atd.demod.Range Then
                                BandAlarmCalculations.FindPeak(atd.demod.DemodData, atd.demod.Range, new_min_freq, new_max_freq, new_peak_freq, new_peak_level, atd.demod.SampFreq, atd.demod.SampFreqFactor)
                                BandAlarmCalculations.FindPeak(atd.demod.dbDemodData, atd.demod.Range, new_min_freq, new_max_freq, new_db_peak_freq, new_db_peak_level, atd.demod.SampFreq, atd.demod.SampFreqFactor)
                            Else
                                BandAlarmCalculations.FindPeak(dataSetAlarms, dataSizing, new_min_freq, new_max_freq, new_peak_freq, new_peak_level, atd.demod.SampFreq, atd.demod.SampFreqFactor)
                                BandAlarmCalculations.FindPeak(dataSetdbAlarms, dataSizing, new_min_freq, new_max_freq, new_db_peak_freq, new_db_peak_level, atd.demod.SampFreq, atd.demod.SampFreqFactor)
                            End If
                    End Select


                    newrow.Item("Ordering_Seq") = spa_alarm_loop_each.Item("Ordering_Seq")
                    newrow.Item("LCOrderSeq") = LCOrderingSeq
                    newrow.Item("BandName") = bandalarmname
                    ' Every stored field is zeroed, including the colours, which become "0" in
                    ' their text columns.
                    If b_percentFLAAbove150 Then
                        newrow.Item("freqRange") = 0
                        newrow.Item("alarmLevel") = 0
                        newrow.Item("alertLevel") = 0
                        newrow.Item("dBalarmLevel") = 0
                        newrow.Item("dBalertLevel") = 0
                        newrow.Item("PeakLevel") = 0
                        newrow.Item("PeakFreq") = 0
                        newrow.Item("dBPeakLevel") = 0
                        newrow.Item("dBPeakFreq") = 0
                        newrow.Item("centerFreq") = 0
                        newrow.Item("minFreq") = 0
                        newrow.Item("maxFreq") = 0
                        newrow.Item("alarmLineLevel") = 0
                        newrow.Item("dBalarmLineLevel") = 0
                        newrow.Item("alertLineLevel") = 0
                        newrow.Item("dBalertLineLevel") = 0
                        newrow.Item("max_amplitude") = 0
                        newrow.Item("alert_max_amplitude") = 0
                        newrow.Item("alarm_color") = 0
                        newrow.Item("alert_color") = 0
                    Else
                        newrow.Item("freqRange") = freq_range
                        newrow.Item("alarmLevel") = new_Alarm_Max_Amp
                        newrow.Item("alertLevel") = new_Alert_Max_Amp
                        newrow.Item("dBalarmLevel") = new_db_Alarm_Max_Amp
                        newrow.Item("dBalertLevel") = new_db_Alert_Max_Amp
                        newrow.Item("PeakLevel") = new_peak_level
                        newrow.Item("PeakFreq") = new_peak_freq
                        newrow.Item("dBPeakLevel") = new_db_peak_level
                        newrow.Item("dBPeakFreq") = new_db_peak_freq
                        newrow.Item("centerFreq") = center_freq
                        newrow.Item("minFreq") = new_min_freq
                        newrow.Item("maxFreq") = new_max_freq
                        newrow.Item("alarmLineLevel") = alarm_line_Level
                        newrow.Item("dBalarmLineLevel") = dBalarm_line_Level
                        newrow.Item("alertLineLevel") = alert_line_Level
                        newrow.Item("dBalertLineLevel") = dBalert_line_Level
                        newrow.Item("max_amplitude") = spa_alarm_loop_each.Item("max_amplitude")
                        newrow.Item("alert_max_amplitude") = spa_alarm_loop_each.Item("lc_alert_max_amplitude")
                        newrow.Item("alarm_color") = spa_alarm_loop_each.Item("alarm_color")
                        newrow.Item("alert_color") = spa_alarm_loop_each.Item("alert_color")
                    End If
                    ' A band's peak row is looked up in the band alarm dataset's own peak table
                    ' when Insight mode has loaded it before and that table exists, and in the
                    ' loaded peak data otherwise.
                    If atd.com.m_Mode = Mode.Insight And atd.demod.Spec.LoadedOnceBefore Then
                        If atd.demod.dsBandAlarms.Tables.Contains("q_belmemex_spa_peak") Then
                            peakDataRow = atd.demod.dsBandAlarms.Tables("q_belmemex_spa_peak").Select("Ordering_Seq='" & OrderingSeq & "'")
                        Else
                            peakDataRow = spa_peak_dataset.Tables("q_belmemex_spa_peak").Select("Ordering_Seq='" & OrderingSeq & "'")
                        End If
                    Else
                        peakDataRow = spa_peak_dataset.Tables("q_belmemex_spa_peak").Select("Ordering_Seq='" & OrderingSeq & "'")
                    End If


                    ' A band with no peak row gets its display position re-read from the matching
                    ' registration before a peak row is created for it.
                    If peakDataRow.Length = 0 Then
                        'just in case someone changes the order in the spa reg...
                        Dim selection_string As String = String.Format("name='{0}' AND ordering_seq='{1}'", newrow.Item("BandName").ToString().Replace("'", "''"), newrow.Item("ordering_seq"))

                        Dim llcRows() As DataRow = spa_alarm_dataset.Tables("q_belmemex_spa_alarm_reg").Select(selection_string)

                        ' The position is taken from that registration only when exactly one
                        ' matches both name and ordering number; otherwise the current row's value
                        ' stays.
                        If llcRows.Length = 1 Then
                            newrow.Item("LCOrderSeq") = llcRows(0).Item("lc_display_ordering_seq")
                        Else
                            newrow.Item("LCOrderSeq") = spa_alarm_loop_each.Item("lc_display_ordering_seq")
                        End If

                        ' The peak row is created only on a first load or when changes are
                        ' unsaved.
                        InsertPeak(spa_alarm_loop_each, newrow)
                    End If

                    ' For a band whose peak row was just inserted, this second call matches the
                    ' same ordering_seq, test time and state, so CreatePeakAlarm's duplicate check
                    ' adds nothing.
                    If Not atd.demod.Spec.LoadedOnceBefore Or Not atd.com.m_IsChangeSaved Then
                        CreatePeakAlarm(newrow)
                    End If

                    ' The same values go into both tables; their columns line up because
                    ' actualTable is a clone of the display schema.
                    CopyDataRowIntoTable(parent_ds.Tables("BandAlarms"), newrow)
                    CopyDataRowIntoTable(parent_ds.Tables("actualTable"), newrow)
                Next
            End If

            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates the band's peak row only on a first load or when changes are still unsaved.
    ''' </summary>
    Private Sub InsertPeak(ByRef found_row As DataRow, ByRef new_row As DataRow)
        If Not atd.demod.Spec.LoadedOnceBefore Or Not atd.com.m_IsChangeSaved Then
            CreatePeakAlarm(new_row)
        End If
    End Sub

    ''' <summary>
    ''' Copies values by column position, so both tables must share column order and compatible
    ''' types. A conversion or constraint error is reported and False is returned.
    ''' </summary>
    Private Function CopyDataRowIntoTable(ByRef destination_table As DataTable, ByVal row_to_copy As DataRow) As Boolean
        Try
            Dim new_row As DataRow = destination_table.NewRow
            ' Assigning ItemArray sets every column from the source array in order.
            new_row.ItemArray = row_to_copy.ItemArray
            destination_table.Rows.Add(new_row)

            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Marks the display and actualTable rows of every recorded deleted ordering number as deleted,
    ''' so the default-state Select calls ignore them.
    ''' </summary>
    Public Sub CleanDeletedAlarms()
        Try
            Dim selection_str As String = Nothing

            ' Several rows with the same ordering number are all deleted; ids with no rows are
            ' passed over.
            For Each deleted_order As Integer In atd.demod.DeletedBandAlarmIds
                selection_str = String.Format("Ordering_Seq='{0}'", deleted_order)
                Dim actualTableRows() As DataRow = atd.demod.dsBandAlarms.Tables("actualTable").Select(selection_str)
                For Each row As DataRow In actualTableRows
                    row.Delete()
                Next

                Dim bandAlarmsTableRows() As DataRow = atd.demod.dsBandAlarms.Tables("BandAlarms").Select(selection_str)
                For Each row As DataRow In bandAlarmsTableRows
                    row.Delete()
                Next
            Next

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Marks the loaded peak and registration rows of every recorded deleted ordering number as
    ''' deleted. GetBandAlarmsAndPeaks then skips them, so a deleted band is not rebuilt from stored
    ''' data.
    ''' </summary>
    Private Sub CleanDeletedAlarmsFromDbData()
        Try
            Dim selection_str As String = Nothing
            ' Actually delete band alarms from the dataset being passed from Database.

            For Each deleted_order As Integer In atd.demod.DeletedBandAlarmIds
                selection_str = String.Format("Ordering_Seq='{0}'", deleted_order)

                ' Both loaded tables must already be present on Spec; Initialize calls this only
                ' after loading them.
                Dim peakRows() As DataRow = atd.demod.Spec.SpaPeak.Tables("q_belmemex_spa_peak").Select(selection_str)
                For Each row As DataRow In peakRows
                    row.Delete()
                Next

                Dim alarmRows() As DataRow = atd.demod.Spec.SpaAlarm.Tables("q_belmemex_spa_alarm_reg").Select(selection_str)
                For Each row As DataRow In alarmRows
                    row.Delete()
                Next
            Next

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

End Class
