' Adjusts a loaded asset-template DataSet in place, using values stored in its own rows.
' GetAssetClassId maps an asset type code to its class id through a type list that is fetched once
' and kept for later calls. SetAssetAlertAlarm reads the value stored as hp and rewrites limits in
' a global alert/alarm DataSet. SetAssetTestSetup reads the left electrical frequency and writes
' carrier, IQ sample period and overlap values into the template's test-setup rows. Both subs
' expect their named tables to be filled already, and they reach the data objects through
' late-bound calls.
Option Explicit On
Imports System.Globalization
Public Class AssetClassCheck
    ''' <summary>
    ''' Looks up the first type row whose as_type_code matches; the integer code is placed in the
    ''' filter as quoted text.
    ''' </summary>
    Public Shared Function GetAssetClassId(ByRef pdo_ref As Object, as_type_code As Int32) As Int32
        ' Because this is Static, the list loads on the first call and every later call in the
        ' process reuses it, whatever pdo_ref is passed then.
        Static as_types As DataSet = Nothing
        Dim dr() As DataRow
        Dim asset_class As Int32 = 0

        If as_types Is Nothing Then
            as_types = pdo_ref.getBelmeMexAssetTypesList()
        End If

        'find asset class
        [dr] = as_types.Tables(0).Select("as_type_code='" & as_type_code & "'")

        ' A code with no matching row returns 0 rather than raising an error.
        If [dr].Length > 0 Then
            asset_class = CInt([dr](0)("belmemex_as_class_id"))
        End If
        Return asset_class
    End Function
End Class
''' <summary>
''' manage asset template change to add remove alert alarm based on asset type
''' </summary>
''' <remarks></remarks>
Public Class AssetProperties
    ''' <summary>
    ''' Both DataSets are changed in place. Only rows of q_belmemex_aa_mlocs_by_belmemex_global are
    ''' edited, in the order vibration, oil, then the type-specific pass.
    ''' </summary>
    Public Shared Sub SetAssetAlertAlarm(ByRef asset_template_dataset As DataSet,
                                         ByRef aa_global_dataset As DataSet)

        Dim _dr() As DataRow
        ' Takes hp from the template row for eu_type_code 243. At least one such row must exist,
        ' because _dr(0) is read without a length check.
        _dr = asset_template_dataset.Tables("asset_num_tmp").Select("(eu_db_site = '0000000000000000') AND (eu_db_id = 0) AND (eu_type_code = 243)")
        Dim hp As Int32 = CInt(_dr(0)("data_value"))


        '========================= vibration alert alarm
        _dr = aa_global_dataset.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = 87")
        Dim pr As DataRow
        For Each pr In _dr

            ' Limits scale from hp. For hp = 100, calc_type 1 becomes 105, 2 becomes 95, 5 becomes
            ' 110 and 6 becomes 90. Rows of any other calc_type keep their value.
            Select Case CByte(pr("calc_type"))
                Case 1
                    pr("value") = hp * 1.05
                Case 2
                    pr("value") = hp * 0.95
                Case 5
                    pr("value") = hp * 1.1
                Case 6
                    pr("value") = hp * 0.9

            End Select

        Next
        '==========================Oil=======================
        _dr = aa_global_dataset.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = 16")
        For Each pr In _dr

            ' DBNull clears the limit for calc_type 8 only; oil rows of other calc types stay as
            ' they were.
            If pr("calc_type") = 8 Then

                pr("value") = Convert.DBNull
            End If
        Next

        ' Asset type is taken from the first q_belmemex_groups row. Only type 4 changes the base
        ' type 119 rows.
        Dim as_type_id As Int32 = CInt(asset_template_dataset.Tables("q_belmemex_groups").Rows(0)("belmemex_as_type_id"))
        Select Case as_type_id
            Case 4 'AC Motor
                _dr = aa_global_dataset.Tables("q_belmemex_aa_mlocs_by_belmemex_global").Select("belmemex_mloc_base_type_id = 119")
                For Each pr In _dr

                    ' Within base type 119, section 4 has calc_type 2 cleared and calc_type 3 set
                    ' to 5. Section 5 has calc_type 1 and 2 cleared and calc_type 3 set to 5. Rows
                    ' in other sections are left alone.
                    If pr("calc_type") = 2 And pr("belmemex_as_sect_id") = 4 Then
                        pr("value") = Convert.DBNull
                    End If
                    If pr("calc_type") = 1 And pr("belmemex_as_sect_id") = 5 And hp > 600 Then
                        pr("value") = Convert.DBNull
                    End If


                    If pr("calc_type") = 3 And pr("belmemex_as_sect_id") = 4 Then
                        pr("value") = 5
                    End If

                    If pr("calc_type") = 2 And pr("belmemex_as_sect_id") = 5 Then
                        pr("value") = Convert.DBNull
                    End If

                    If pr("calc_type") = 1 And pr("belmemex_as_sect_id") = 5 Then
                        pr("value") = Convert.DBNull
                    End If

                    If pr("calc_type") = 3 And pr("belmemex_as_sect_id") = 5 Then
                        pr("value") = 5
                    End If
                Next
        End Select

    End Sub


    'SetAssetTestSetup is used to set all active and sensors carrier freq based on left electrical frequency of asset number template
    Public Shared Sub SetAssetTestSetup(ByRef asset_template_dataset As DataSet,
                                        ByRef ui_obj As Object,
                                        ByRef pdo_obj As Object)
        Dim left_ef_value As Single
        Dim carrier As Int32
        Dim iqsp As Int32
        Dim rs_ovl_oup As Int32


        '==========================test setup from asset number template
        Dim _dr() As DataRow
        ' Runs only when the template holds the row for an_type_code 98 at the zero site and id 1;
        ' without that row the template is left untouched.
        _dr = asset_template_dataset.Tables("asset_num_tmp").Select("an_db_site = '0000000000000000' and an_db_id = '1' and an_type_code = '98'")
        If _dr.Length > 0 Then
            Dim as_db_site As String = CStr(asset_template_dataset.Tables("asset").Rows(0)("as_db_site"))
            Dim as_db_id As String = CStr(asset_template_dataset.Tables("asset").Rows(0)("as_db_id"))
            Dim as_type_code As String = CStr(asset_template_dataset.Tables("asset").Rows(0)("as_type_code"))
            Dim ts_setup_ds As New DataSet

            Dim ts_num_dr() As DataRow
            Dim ts_setup_dr As DataRow
            Dim asset_dr As DataRow

            ' The invariant culture makes the stored text parse with a period as the decimal
            ' separator on any machine locale.
            left_ef_value = Single.Parse(CStr(_dr(0)("data_value")), CultureInfo.InvariantCulture)
            ' For a value of 1200, carrier is 2 and iqsp is 100; for 1000 or less, both are 1.
            ' rs_ovl_oup is 0 on every path.
            If left_ef_value > 1000 Then
                carrier = 2
                iqsp = 100
                rs_ovl_oup = 0
            Else
                carrier = 1 'fix false carrier at 1 from request
                iqsp = 1
                rs_ovl_oup = 0
            End If
            ' Template types 509 and 483 at the zero site with id 0 force the low settings
            ' whatever the frequency.
            If (as_db_site = "0000000000000000" And as_db_id = "0" And as_type_code = "509") Or
                (as_db_site = "0000000000000000" And as_db_id = "0" And as_type_code = "483") Then
                carrier = 1
                iqsp = 1
                rs_ovl_oup = 0
            End If

            ' The setup rows for this asset type give the ts_id that belongs to each setting,
            ' keyed by ts_nc_id.
            ts_setup_ds = pdo_obj.getBelmeMexTsSetupByAsType(as_db_site, as_db_id, as_type_code)

            '--For Carrier Freq
            _dr = ts_setup_ds.Tables("q_belmemex_ts_setup_by_as_type").Select("ts_nc_id = '8'")
            ' Every template numeric row that shares a ts_id with a setup row of ts_nc_id 8
            ' receives the carrier value. The next two loops do the same for ts_nc_id 21 with iqsp
            ' and for 12 with rs_ovl_oup.
            For Each ts_setup_dr In _dr
                ts_num_dr = asset_template_dataset.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_id = '" & ts_setup_dr("ts_id") & "'")
                For Each asset_dr In ts_num_dr
                    asset_dr("data_value") = carrier
                Next
            Next

            '--For IQ Sample Period
            _dr = ts_setup_ds.Tables("q_belmemex_ts_setup_by_as_type").Select("ts_nc_id = '21'")
            For Each ts_setup_dr In _dr
                ts_num_dr = asset_template_dataset.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_id = '" & ts_setup_dr("ts_id") & "'")
                For Each asset_dr In ts_num_dr
                    asset_dr("data_value") = iqsp
                Next
            Next

            '--RS Overlap %
            _dr = ts_setup_ds.Tables("q_belmemex_ts_setup_by_as_type").Select("ts_nc_id = '12'")
            For Each ts_setup_dr In _dr
                ts_num_dr = asset_template_dataset.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_id = '" & ts_setup_dr("ts_id") & "'")
                For Each asset_dr In ts_num_dr
                    asset_dr("data_value") = rs_ovl_oup
                Next
            Next

        End If
    End Sub

End Class
