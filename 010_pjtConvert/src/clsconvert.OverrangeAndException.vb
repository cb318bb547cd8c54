' Builds overrange and exception records for measurement conversion. InsertOverrange chooses a
' reference-table query from the location code in column 0 of the measurement row and maps
' sentinel readings in column 1 to an overrange value. It reads the matching overrange id over the
' OleDb connection, then appends a measurement event row and a data row carrying that id.
' InsertException appends the same pair of rows carrying an exception code, optionally moved to
' the section's Average Inductance location. Both functions rely on the first table of each
' destination dataset having these columns, return True only when every step succeeds, and
' otherwise log to an open file number.
Option Strict Off
Option Explicit On

Imports pjtConvert.clsUtil
Imports System.Data.OleDb


Partial Public Class clsconvert
    ' Insert an Overrange event - exception for high or low signature that is outside the range of the parameter setting
    ' table for each traceroute path
    ' Input Parms:    MeasEventDataRow - parent measurement event - needed for a link     
    ' Return value:   InsertOverrange - boolean 

    Public Function InsertOverrange(ByRef MeasEventDataRow As DataRow, ByRef dsOverrange As DataSet, ByRef MeasLocsRow As DataRow, ByRef dsInsMeasEvent As DataSet, ByRef dsInsMeasEventData As DataSet, ByRef iTechType As Short, ByRef iTechClass As Short, ByRef AccessOleConnection As OleDbConnection, ByRef strMeasEventTime As String, ByRef strTime As String, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef sTest As String, ByRef MachineNumber As String, ifilenum As Short) As Boolean
        ' Holds the query text chosen by the Select Case below and handed to the adapter at the
        ' end.
        Dim strSelect As String = ""
        ' Overrange value the query matches on; it starts at 0, so a reading that no Case lists is
        ' matched against 0.
        Dim iRef As Integer
        ' dsRdngs is accessed by the caller - thus it is not defined here.

        Try
            ' For "RIC" none of the location-specific query text below is built.
            If sTest = "RIC" Then
            Else
                ' get belmemex_mloc_ovr_id from ref_belmemex_tech_mloc_range
                Select Case MeasEventDataRow(0)
                    ' The location code in column 0 selects the query. For A and B the range row
                    ' is matched on the row's Voltage as ref_value, and the tech type is the one
                    ' the caller passed in.
                    Case "A", "B"
                        ' Stator line-to-neutral
                        strSelect = "SELECT ref_belmemex_tech_mloc_range.belmemex_mloc_ovr_id FROM (ref_BelmeMex_meas_loc INNER JOIN ref_belmemex_meas_loc_type ON ref_BelmeMex_meas_loc.belmemex_mloc_type_id = ref_belmemex_meas_loc_type.belmemex_mloc_type_id) INNER JOIN ref_belmemex_tech_mloc_range ON ref_belmemex_meas_loc_type.belmemex_mloc_base_type_id = ref_belmemex_tech_mloc_range.belmemex_mloc_type_id WHERE (((ref_BelmeMex_meas_loc.belmemex_as_sect_id)=" & MeasEventDataRow("belmemex_as_sect_id") & ") AND " &
                                     "((ref_BelmeMex_meas_loc.belmemex_mloc_id)= " & MeasEventDataRow("belmemex_mloc_id") & ") AND " &
                                     "((ref_belmemex_tech_mloc_range.belmemex_tech_class_id)=1) AND " &
                                     "((ref_belmemex_tech_mloc_range.belmemex_tech_type_id)" & " = " & iTechType &
                                     ") AND ((ref_belmemex_tech_mloc_range.ref_value)= " & MeasEventDataRow("Voltage") & "))"
                    ' For D the sentinel in column 1 picks the ovr_value: -1000 maps to 1000 and
                    ' 9999999 maps to 1000000.
                    Case "D"
                        ' Shaft Voltage.  Voltage is the value, we must specify which location
                        ' we have in WANO_Excep_Cause, not Voltage
                        ' OVR values are Positive 1000 or 1 million
                        Select Case MeasEventDataRow(1)
                            Case -1000
                                iRef = 1000
                            Case 9999999
                                iRef = 1000000
                        End Select
                        ' iTechType is ByRef, so forcing it to 1 here also changes the caller's
                        ' variable. The data row below records this value too.
                        iTechType = 1
                        strSelect = "SELECT ref_belmemex_tech_mloc_range.belmemex_mloc_ovr_id FROM (ref_BelmeMex_meas_loc INNER JOIN ref_belmemex_meas_loc_type ON ref_BelmeMex_meas_loc.belmemex_mloc_type_id = ref_belmemex_meas_loc_type.belmemex_mloc_type_id) INNER JOIN ref_belmemex_tech_mloc_range ON ref_belmemex_meas_loc_type.belmemex_mloc_base_type_id = ref_belmemex_tech_mloc_range.belmemex_mloc_type_id WHERE (((ref_BelmeMex_meas_loc.belmemex_as_sect_id)=" & MeasEventDataRow("belmemex_as_sect_id") & ") AND " &
                                             "((ref_BelmeMex_meas_loc.belmemex_mloc_id)= " & MeasEventDataRow("belmemex_mloc_id") & ") AND " &
                                             "((ref_belmemex_tech_mloc_range.belmemex_tech_class_id)=1) AND " &
                                             "((ref_belmemex_tech_mloc_range.belmemex_tech_type_id)" & " = " & iTechType &
                                             ") AND ((ref_belmemex_tech_mloc_range.ovr_value)= " & iRef & "))"

                    Case "G", "H", "I"
                        ' Stator Line
                        iTechType = 1
                        strSelect = "SELECT ref_belmemex_tech_mloc_range.belmemex_mloc_ovr_id FROM (ref_BelmeMex_meas_loc INNER JOIN ref_belmemex_meas_loc_type ON ref_BelmeMex_meas_loc.belmemex_mloc_type_id = ref_belmemex_meas_loc_type.belmemex_mloc_type_id) INNER JOIN ref_belmemex_tech_mloc_range ON ref_belmemex_meas_loc_type.belmemex_mloc_base_type_id = ref_belmemex_tech_mloc_range.belmemex_mloc_type_id WHERE ((ref_BelmeMex_meas_loc.belmemex_as_sect_id)=" & MeasEventDataRow("belmemex_as_sect_id") & ") AND " &
                                     "((ref_BelmeMex_meas_loc.belmemex_mloc_id)= " & MeasEventDataRow("belmemex_mloc_id") & ") AND " &
                                     "((ref_belmemex_tech_mloc_range.belmemex_tech_class_id)=1) AND ((ref_belmemex_tech_mloc_range.belmemex_tech_type_id)" & " = " & iTechType & ")"
                    ' Line-to-ground ranges are matched on both the row's Freq as ref_value and
                    ' the ovr_value derived from the sentinel.
                    Case "J", "K", "L"
                        ' Stator Line-to-Ground
                        iTechType = 1

                        Select Case MeasEventDataRow(1)
                            Case -100
                                ' Example: a reading of -100 with Freq 1200 gives iRef 250, so the
                                ' query asks for ref_value = 1200 and ovr_value = 250. At any
                                ' other frequency, -100 gives 100.
                                If MeasEventDataRow("Freq") = 1200 Then
                                    ' special case for 16-bit 1200 Hz systems
                                    iRef = 250
                                Else : iRef = 100
                                End If
                            Case -250
                                iRef = 250
                            Case -5000
                                iRef = 5000
                        End Select

                        strSelect = "SELECT ref_belmemex_tech_mloc_range.belmemex_mloc_ovr_id FROM (ref_BelmeMex_meas_loc INNER JOIN ref_belmemex_meas_loc_type ON ref_BelmeMex_meas_loc.belmemex_mloc_type_id = ref_belmemex_meas_loc_type.belmemex_mloc_type_id) INNER JOIN ref_belmemex_tech_mloc_range ON ref_belmemex_meas_loc_type.belmemex_mloc_base_type_id = ref_belmemex_tech_mloc_range.belmemex_mloc_type_id WHERE (((ref_BelmeMex_meas_loc.belmemex_as_sect_id)=" & MeasEventDataRow("belmemex_as_sect_id") & ") AND " &
                                     "((ref_BelmeMex_meas_loc.belmemex_mloc_id)= " & MeasEventDataRow("belmemex_mloc_id") & ") AND " &
                                     "((ref_belmemex_tech_mloc_range.belmemex_tech_class_id)=1) AND ((ref_belmemex_tech_mloc_range.belmemex_tech_type_id)" & " = " & iTechType &
                                     ") AND ((ref_belmemex_tech_mloc_range.ref_value)= " & MeasEventDataRow("Freq") & ")" &
                                     " AND ((ref_belmemex_tech_mloc_range.ovr_value)=" & iRef & "))"
                    Case "RI"
                        ' Rotor ac Impedance
                        iTechType = 1
                        ' The rotor queries join in the opposite direction from the stator ones.
                        ' The range table's type id matches the location type's own id, while the
                        ' measurement location's type id matches the base type id.
                        strSelect = "SELECT ref_belmemex_tech_mloc_range.belmemex_mloc_ovr_id FROM ref_BelmeMex_meas_loc INNER JOIN (ref_belmemex_tech_mloc_range INNER JOIN ref_belmemex_meas_loc_type ON ref_belmemex_tech_mloc_range.belmemex_mloc_type_id = ref_belmemex_meas_loc_type.belmemex_mloc_type_id) ON ref_BelmeMex_meas_loc.belmemex_mloc_type_id = ref_belmemex_meas_loc_type.belmemex_mloc_base_type_id WHERE (((ref_BelmeMex_meas_loc.belmemex_as_sect_id)=" & MeasEventDataRow("belmemex_as_sect_id") & ") AND " &
                                     "((ref_BelmeMex_meas_loc.belmemex_mloc_id)= " & MeasEventDataRow("belmemex_mloc_id") & ") AND " &
                                     "((ref_belmemex_tech_mloc_range.belmemex_tech_class_id)=1) AND ((ref_belmemex_tech_mloc_range.belmemex_tech_type_id)" &
                                     " = " & iTechType & "))"
                    Case "II"
                        ' Rotor ac Inductance
                        iTechType = 1
                        ' Same join and filters as RI; only the location code in column 0 differs.
                        strSelect = "SELECT ref_belmemex_tech_mloc_range.belmemex_mloc_ovr_id FROM ref_BelmeMex_meas_loc INNER JOIN (ref_belmemex_tech_mloc_range INNER JOIN ref_belmemex_meas_loc_type ON ref_belmemex_tech_mloc_range.belmemex_mloc_type_id = ref_belmemex_meas_loc_type.belmemex_mloc_type_id) ON ref_BelmeMex_meas_loc.belmemex_mloc_type_id = ref_belmemex_meas_loc_type.belmemex_mloc_base_type_id WHERE (((ref_BelmeMex_meas_loc.belmemex_as_sect_id)=" & MeasEventDataRow("belmemex_as_sect_id") & ") AND " &
                                     "((ref_BelmeMex_meas_loc.belmemex_mloc_id)= " & MeasEventDataRow("belmemex_mloc_id") & ") AND " &
                                     "((ref_belmemex_tech_mloc_range.belmemex_tech_class_id)=1) AND ((ref_belmemex_tech_mloc_range.belmemex_tech_type_id)" &
                                     " = " & iTechType & "))"
                End Select
                If sTest = "PI" Then
                    ' Overvoltage is when the imbalance is 999% or more, resulting in a value > 9998
                    ' The OvrRange Value is 1 million to exceed 999%, but avg_M_c3 exceeds 1 million
                    Select Case MeasEventDataRow(1)
                        ' For PI, -9999 or -9998 in column 1 gives 3500, and -1 gives 1000000.
                        Case -9999, -9998
                            iRef = 3500
                        Case -1
                            iRef = 1000000
                    End Select
                    ' strMeasEventTime is ByRef, so the reformatted time flows back to the caller.
                    ' Both rows below use this reformatted time as gmt_event.
                    strMeasEventTime = FormatDate(CDate(strMeasEventTime), 2)
                End If
            End If

            Dim OvrRangeAdapter As OleDbDataAdapter
            OvrRangeAdapter = New OleDbDataAdapter(strSelect, AccessOleConnection)
            ' Fill adds the lookup result to dsOverrange under the name OverRange, which the
            ' caller also holds ByRef.
            OvrRangeAdapter.Fill(dsOverrange, "OverRange")

            ' Takes the id from the first row of the first table. An empty result raises an
            ' exception here, before any row is added, and the function returns False.
            Dim ovrId As Object = dsOverrange.Tables(0).Rows(0)("belmemex_mloc_ovr_id")
            Dim mne As DataRow
            ' NewRow only builds a row with the event table's schema; it is not part of the table
            ' until Rows.Add.
            mne = dsInsMeasEvent.Tables(0).NewRow

            ' All tables have a link to the parent Measurement Event table
            mne("Meas_Loc_Site") = MeasLocsRow("Meas_Loc_Site")
            mne("Meas_Loc_Id") = MeasLocsRow("Meas_Loc_Id")
            ' gmt_event is the value shared by the event row and its data row, and with the
            ' location fields it ties the two together.
            mne("gmt_event") = strMeasEventTime
            mne("ml_db_site") = MeasLocsRow("ml_db_site")
            mne("ml_db_id") = MeasLocsRow("ml_db_id")
            mne("ml_type_code") = MeasLocsRow("ml_type_code")
            mne("gmt_last_updated") = strTime
            ' The last-update site and db id come from module-level values, not from the input
            ' rows.
            mne("last_upd_db_site") = mGlobal_iSiteCode
            mne("last_upd_db_id") = mGlobal_iDbId
            mne("rstat_type_code") = 1

            ' From here on a failure leaves this event row in dsInsMeasEvent without a matching
            ' data row. Rows are only appended in memory; no database write happens in this
            ' function.
            dsInsMeasEvent.Tables(0).Rows.Add(mne)

            Dim DataRow As DataRow
            DataRow = dsInsMeasEventData.Tables(0).NewRow
            DataRow("Meas_Loc_Site") = MeasLocsRow("Meas_Loc_Site")
            DataRow("Meas_Loc_Id") = MeasLocsRow("Meas_Loc_Id")
            DataRow("gmt_event") = strMeasEventTime
            DataRow("eu_db_site") = MeasEventDataRow("eu_db_site")
            DataRow("eu_db_id") = MeasEventDataRow("eu_db_id")
            DataRow("eu_type_code") = MeasEventDataRow("eu_type_code")
            ' Overrange data rows use status 2, whereas InsertException writes status 1.
            DataRow("lc_status") = 2		' all parameters have status = 2
            ' The stored value is the looked-up overrange id, not the raw reading.
            DataRow("data_value") = ovrId
            DataRow("gmt_last_updated") = strTime
            DataRow("last_upd_db_site") = mGlobal_iSiteCode
            DataRow("last_upd_db_id") = mGlobal_iDbId
            DataRow("rstat_type_code") = 1
            ' Tech class comes unchanged from the caller; tech type may be the 1 forced above.
            DataRow("lc_belmemex_class_type_id") = iTechClass
            DataRow("lc_belmemex_tech_type_id") = iTechType
            dsInsMeasEventData.Tables(0).Rows.Add(DataRow)
            ' Reached only when every step succeeds. Otherwise the function keeps its default
            ' return value of False.
            InsertOverrange = True
        Catch ex As Exception
            ' Err reflects the caught exception. The log entry includes the test code and machine
            ' number so the failing input can be traced.
            PrintLine(ifilenum, Now() & vbCrLf & "Test: " & sTest & "Error Occurred In Function InsertOverrange: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "Machine #: " & MachineNumber & vbCrLf)
        End Try
    End Function


    ' Insert an Exception - for low windings in Operator 1 or 2 circuit - a missing low winding

    Public Function InsertException(ByRef MeasEventDataRow As DataRow, ByRef MeasLocsRow As DataRow, ByRef dsInsMeasEvent As DataSet, ByRef iTechType As Short, ByRef iTechClass As Short, ByRef AccessOleConnection As OleDbConnection, ByRef strMeasEventTime As String, ByRef strTime As String, ByRef AssetOrgSite As String, ByRef AssetUUId As String, ByRef sException As Short, ByVal MeasLocSite As String, ByVal MeasLocId As Integer, ByRef dsInsMeasEventData As DataSet, ifilenum As Short, Optional ByVal insAvInd As Short = 0) As Boolean
        ' Input Parms: MeasEventDataRow - parent measurement event - needed for a link     
        '              sException - indicates which of the 3 exceptions this is
        Dim dsMeasLoc As DataSet, strSelect As String

        Try
            ' A positive insAvInd is taken as a section id. Both rows are then moved to that
            ' section's Average Inductance location instead of the location passed in.
            If insAvInd > 0 Then
                ' locate the location for calculated average inductance for this asset
                dsMeasLoc = New DataSet
                ' Joins the conversion mapping to the reference locations by location id, keeping
                ' only the location named Average Inductance in section insAvInd.
                strSelect = "SELECT ref_BelmeMex_meas_loc.belmemex_ml_name, ref_BelmeMex_meas_loc.belmemex_mloc_id, conv_ref_mlocs.section_id, conv_ref_mlocs.meas_loc_site, conv_ref_mlocs.meas_loc_id, conv_ref_mlocs.ml_db_site, conv_ref_mlocs.ml_db_id, conv_ref_mlocs.ml_type_code FROM conv_ref_mlocs INNER JOIN ref_BelmeMex_meas_loc ON conv_ref_mlocs.belmemex_mloc_id = ref_BelmeMex_meas_loc.belmemex_mloc_id WHERE  (((ref_BelmeMex_meas_loc.belmemex_ml_name)='Average Inductance') AND ((ref_BelmeMex_meas_loc.belmemex_as_sect_id)=" & insAvInd & "))"
                Dim LocAdapter As OleDbDataAdapter
                LocAdapter = New OleDbDataAdapter(strSelect, AccessOleConnection)
                ' A new DataSet is created on each call, so Tables(0) here is always this lookup.
                ' If no location matches, the Rows(0) reads below throw and the function returns
                ' False.
                LocAdapter.Fill(dsMeasLoc, "AvInd")

                Dim mne As DataRow
                mne = dsInsMeasEvent.Tables(0).NewRow

                ' All tables have a link to the parent Measurement Event table - which may have been dropped, but the InsertMeasEvent routine will search it out
                mne("Meas_Loc_Site") = dsMeasLoc.Tables(0).Rows(0)("Meas_Loc_Site")
                ' Every location field of the event row, including the db site, db id and type
                ' code, comes from the looked-up row rather than from MeasLocsRow.
                mne("Meas_Loc_Id") = dsMeasLoc.Tables(0).Rows(0)("Meas_Loc_Id")
                mne("gmt_event") = strMeasEventTime
                mne("ml_db_site") = dsMeasLoc.Tables(0).Rows(0)("ml_db_site")
                mne("ml_db_id") = dsMeasLoc.Tables(0).Rows(0)("ml_db_id")
                mne("ml_type_code") = dsMeasLoc.Tables(0).Rows(0)("ml_type_code")
                mne("gmt_last_updated") = strTime
                mne("last_upd_db_site") = mGlobal_iSiteCode
                mne("last_upd_db_id") = mGlobal_iDbId
                mne("rstat_type_code") = 1

                dsInsMeasEvent.Tables(0).Rows.Add(mne)

                Dim DataRow As DataRow

                ' Only the engineering-unit fields come from MeasEventDataRow; the rest are the
                ' lookup, the times and the module-level ids.
                DataRow = dsInsMeasEventData.Tables(0).NewRow
                ' Meas_Loc_Site and Meas_Loc_Id both come from the looked-up
                ' location.
                DataRow("Meas_Loc_Site") = dsMeasLoc.Tables(0).Rows(0)("Meas_Loc_Site")
                DataRow("Meas_Loc_Id") = dsMeasLoc.Tables(0).Rows(0)("Meas_Loc_Id")
                DataRow("gmt_event") = strMeasEventTime
                DataRow("eu_db_site") = MeasEventDataRow("eu_db_site")
                DataRow("eu_db_id") = MeasEventDataRow("eu_db_id")
                DataRow("eu_type_code") = MeasEventDataRow("eu_type_code")
                ' Exception rows carry status 1, unlike the status 2 that InsertOverrange writes.
                DataRow("lc_status") = 1		' all parameters have status = 1
                ' The value stored is the exception code itself, widened from Short.
                DataRow("data_value") = sException
                DataRow("gmt_last_updated") = strTime
                DataRow("last_upd_db_site") = mGlobal_iSiteCode
                DataRow("last_upd_db_id") = mGlobal_iDbId
                DataRow("rstat_type_code") = 1
                DataRow("lc_belmemex_class_type_id") = iTechClass
                DataRow("lc_belmemex_tech_type_id") = iTechType
                dsInsMeasEventData.Tables(0).Rows.Add(DataRow)
            Else
                ' Without an average-inductance section, the rows use the location passed in by
                ' value. The db site, db id and type code still come from MeasLocsRow.
                Dim mne As DataRow
                mne = dsInsMeasEvent.Tables(0).NewRow

                ' All tables have a link to the parent Measurement Event table
                mne("Meas_Loc_Site") = MeasLocSite
                ' These two values come from the ByVal parameters and may differ from
                ' MeasLocsRow's own site and id.
                mne("Meas_Loc_Id") = MeasLocId
                mne("gmt_event") = strMeasEventTime
                mne("ml_db_site") = MeasLocsRow("ml_db_site")
                mne("ml_db_id") = MeasLocsRow("ml_db_id")
                mne("ml_type_code") = MeasLocsRow("ml_type_code")
                mne("gmt_last_updated") = strTime
                mne("last_upd_db_site") = mGlobal_iSiteCode
                mne("last_upd_db_id") = mGlobal_iDbId
                mne("rstat_type_code") = 1

                dsInsMeasEvent.Tables(0).Rows.Add(mne)

                Dim DataRow As DataRow

                ' Except for location fields, this data row is built exactly like the one in the
                ' average-inductance branch.
                DataRow = dsInsMeasEventData.Tables(0).NewRow
                DataRow("Meas_Loc_Site") = MeasLocSite
                DataRow("Meas_Loc_Id") = MeasLocId
                DataRow("gmt_event") = strMeasEventTime
                DataRow("eu_db_site") = MeasEventDataRow("eu_db_site")
                DataRow("eu_db_id") = MeasEventDataRow("eu_db_id")
                DataRow("eu_type_code") = MeasEventDataRow("eu_type_code")
                DataRow("lc_status") = 1		' all parameters have status = 1
                DataRow("data_value") = sException
                DataRow("gmt_last_updated") = strTime
                DataRow("last_upd_db_site") = mGlobal_iSiteCode
                DataRow("last_upd_db_id") = mGlobal_iDbId
                DataRow("rstat_type_code") = 1
                DataRow("lc_belmemex_class_type_id") = iTechClass
                DataRow("lc_belmemex_tech_type_id") = iTechType
                dsInsMeasEventData.Tables(0).Rows.Add(DataRow)
            End If
            ' Set only after both rows of whichever branch ran have been added.
            InsertException = True
        Catch ex As Exception
            ' This log entry identifies the asset by AssetOrgSite and AssetUUId instead of the
            ' test and machine number. Rows already added before the failure stay in the datasets.
            PrintLine(ifilenum, Now() & vbCrLf & "Error Occurred In Function InsertException: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "AssetOrgSite: " & AssetOrgSite & " AssetUUId:" & AssetUUId & vbCrLf)
        End Try
    End Function


End Class
