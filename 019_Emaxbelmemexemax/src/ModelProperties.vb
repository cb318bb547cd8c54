Imports System.Globalization

''' <summary>
''' Writes test-setup and alert/alarm values into a model template dataset in memory; nothing is
''' saved here.
''' </summary>
Public Class ModelProperties

    ''' <summary>
    ''' Returns without changing anything when the template has no frequency response row.
    ''' </summary>
    Public Shared Sub SetModelTestSetup(ByRef model_template_dataset As DataSet,
                                        ByRef ui_ref As Object,
                                        ByRef pdo_ref As Object)
        '
        ' set test setup data in definition table to reflect the original F3 test software
        ' So as to be backward compatible with calculations based on test setup 
        ' parameters
        '
        Dim ts_data_tbl() As DataRow
        Dim ts_data_filtered() As DataRow
        Dim n_freq_resp_points As Integer
        Dim n_passes As Integer
        Dim t_num_ave As Integer
        Dim freq_range_raw As Single
        Dim db_site As String
        Dim db_id As String
        Dim as_code As String
        Dim ds_test_setup As DataSet
        Dim dr_test_setup As DataRow
        Dim ud_dr As DataRow


        ts_data_filtered = model_template_dataset.Tables("model_num_tmp").Select("an_db_site = '0000000000000000' and an_db_id = '1' and an_type_code = '98'")          'look for a frequency response in template
        '
        ' get freq_range from template that came with this software release
        ' and set junk filter to appropiate value
        ' We have it this way to handle the cases where a customer has derated a 
        ' machine.  This enables the junk filter to be expanded.
        If ts_data_filtered.Length > 0 Then
            ' InvariantCulture makes a "." decimal parse the same on every machine locale; a null
            ' or non-numeric value throws.
            freq_range_raw = Single.Parse(CStr(ts_data_filtered(0).Item("data_value")), CultureInfo.InvariantCulture)
            ' Above 1000, 2 points and 100 averages are used; 1000 or less gives 1 and 1. Passes
            ' are always 0.
            If freq_range_raw > 1000 Then
                n_freq_resp_points = 2
                t_num_ave = 100
                n_passes = 0
            Else
                n_freq_resp_points = 1
                t_num_ave = 1
                n_passes = 0
            End If
        Else
            Exit Sub
        End If


        ' Only the first model row is read; an empty model table throws.
        db_site = CStr(model_template_dataset.Tables("model").Rows(0).Item("as_db_site"))
        db_id = CStr(model_template_dataset.Tables("model").Rows(0).Item("as_db_id"))
        as_code = CStr(model_template_dataset.Tables("model").Rows(0).Item("as_type_code"))
        '
        ' over ride default parameter set for model_templates with these as types.
        ' At some point, the defaults for these as types need to be brought into 
        ' alignment with the defaults for the others.
        '
        If db_site = "0000000000000000" And db_id = "0" And as_code = "509" Then
            n_freq_resp_points = 1
            t_num_ave = 1
            n_passes = 0
        End If

        If db_site = "0000000000000000" And db_id = "0" And as_code = "483" Then
            n_freq_resp_points = 1
            t_num_ave = 1
            n_passes = 0
        End If
        '
        ' get test setup definition from the database
        ' 
        ds_test_setup = New DataSet
        ds_test_setup = pdo_ref.getBelmeMexTsSetupByAsType(db_site, db_id, as_code)
        '
        ' set robust filter
        '
        ts_data_filtered = ds_test_setup.Tables("q_belmemex_ts_setup_by_as_type").Select("ts_nc_id = '8'")               ' robust filter
        For Each dr_test_setup In ts_data_filtered
            ts_data_tbl = model_template_dataset.Tables("q_belmemex_ts_user_global_num_data_tmp").Select("ts_id = '" & dr_test_setup.Item("ts_id") & "'")
            For Each ud_dr In ts_data_tbl
                ud_dr.Item("data_value") = n_freq_resp_points
            Next
        Next
        '
        ' set total number freq response points stored
        '
        ts_data_filtered = ds_test_setup.Tables("q_belmemex_ts_setup_by_as_type").Select("ts_nc_id = '21'")               ' number freq response pts
        For Each dr_test_setup In ts_data_filtered
            ts_data_tbl = model_template_dataset.Tables("q_belmemex_ts_user_global_num_data_tmp").Select("ts_id = '" & dr_test_setup.Item("ts_id") & "'")
            For Each ud_dr In ts_data_tbl
                ud_dr.Item("data_value") = t_num_ave
            Next
        Next
        '
        ' set total number averages and num running averages    for real time
        '
        ts_data_filtered = ds_test_setup.Tables("q_belmemex_ts_setup_by_as_type").Select("ts_nc_id = '12'")               ' number averages for real time
        For Each dr_test_setup In ts_data_filtered
            ts_data_tbl = model_template_dataset.Tables("q_belmemex_ts_user_global_num_data_tmp").Select("ts_id = '" & dr_test_setup.Item("ts_id") & "'")
            For Each ud_dr In ts_data_tbl
                ud_dr.Item("data_value") = n_passes
            Next
        Next

    End Sub


    ''' <summary>
    ''' Sets the frequency sweep limits for every asset type; the load thresholds below apply only
    ''' to asset type 4.
    ''' </summary>
    Public Shared Sub SetModelAlertAlarm(ByRef model_template_dataset As DataSet,
                                         ByRef aa_global_dataset As DataSet)
        '
        ' set well known alert and alarm parameters for the frequency sweep test sequence
        '
        Dim dr As DataRow
        Dim alert_alarm_dr As DataRow
        Dim data_rows() As DataRow
        Dim cx_freq As Integer
        Dim as_type As Integer

        data_rows = model_template_dataset.Tables("model_num_tmp").Select("(eu_db_site = '0000000000000000') AND (eu_db_id = 0) AND (eu_type_code = 243)")
        ' Only the first matching row is used; if there is none this throws.
        cx_freq = CInt(data_rows(0).Item("data_value"))
        '
        ' tuned response alert alarm
        '
        data_rows = aa_global_dataset.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = 87")
        ' Limits scale with cx_freq, for example 3600 gives upper alert 3780, lower alert 3420,
        ' high alarm 3960 and low alarm 3240. Other calc_type rows keep their values.
        For Each alert_alarm_dr In data_rows
            Select Case CByte(alert_alarm_dr.Item("calc_type"))
                Case 1                            'upper alert ignore limit
                    alert_alarm_dr.Item("value") = cx_freq * 1.05
                Case 2                              'lower alert ignore limit
                    alert_alarm_dr.Item("value") = cx_freq * 0.95
                Case 5                              'high alarm
                    alert_alarm_dr.Item("value") = cx_freq * 1.1
                Case 6                              'low alarm
                    alert_alarm_dr.Item("value") = cx_freq * 0.9
            End Select
        Next
        '
        ' overall velocity as
        '
        data_rows = aa_global_dataset.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = 16")          'set High Alarm to null
        For Each alert_alarm_dr In data_rows
            If alert_alarm_dr.Item("calc_type") = 8 Then alert_alarm_dr.Item("value") = Convert.DBNull
        Next
        '
        ' get asset type
        '
        data_rows = model_template_dataset.Tables("q_belmemex_groups").Select()
        ' Only the first group row decides the asset type.
        as_type = CInt(data_rows(0).Item("belmemex_as_type_id"))
        '
        ' =========================load begin
        '
        If as_type <> 4 Then
            Return
        End If
        '
        ' load sync speed
        '
        data_rows = aa_global_dataset.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = 119")          'set High Alarm to null
        ' Net result for sections 4 and 5: calc_type 2 is cleared and calc_type 3 is set to 5. In
        ' section 5, calc_type 1 is also cleared. Rows of other sections are left unchanged.
        For Each dr In data_rows
            If (dr.Item("calc_type") = 2 And dr.Item("belmemex_as_sect_id") = 4) Then dr.Item("value") = Convert.DBNull           ' too difficult to determine threhold at runtime so lets remove it
            If (dr.Item("calc_type") = 1 And dr.Item("belmemex_as_sect_id") = 5 And cx_freq > 600) Then dr.Item("value") = Convert.DBNull           ' too difficult to determine threhold at runtime so lets remove it
            If (dr.Item("calc_type") = 3 And dr.Item("belmemex_as_sect_id") = 4) Then dr.Item("value") = 5      ' set high alarm threshold, this is a big issue 
            If (dr.Item("calc_type") = 2 And dr.Item("belmemex_as_sect_id") = 5) Then dr.Item("value") = Convert.DBNull           ' too difficult to determine threhold at runtime so lets remove it
            If (dr.Item("calc_type") = 1 And dr.Item("belmemex_as_sect_id") = 5) Then dr.Item("value") = Convert.DBNull           ' too difficult to determine threhold at runtime so lets remove it
            If (dr.Item("calc_type") = 3 And dr.Item("belmemex_as_sect_id") = 5) Then dr.Item("value") = 5      ' set high alarm threshold, this is a big issue 
        Next
    End Sub

End Class
