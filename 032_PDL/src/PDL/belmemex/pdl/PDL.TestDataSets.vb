' Builds and fetches test-data, threshold, peak and asset datasets for the PDL class by packing
' positional name/value parameter arrays and handing them to shared request helpers such as
' processGetObjectRequest and getList, each with the connection string from _connectToken. The
' central path is getBelmeMexTestDataDataSet. It loads test data and decodes its channel values
' and raw arrays. It then adds alarm-register and peak tables, seeding a one-row template from the
' first raw-data row whenever none are returned, and merges everything into one dataset.
' getBelmeMexTestTemplate applies the same seeding to a template dataset, and most methods rethrow
' failures while the user lookups return Nothing.
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Reflection
Imports System.Web.Mail

Imports belmemex
Imports belmemex.util

Namespace PDL.belmemex.pdl
''' <summary>
''' Class PDL
''' </summary>
Partial Public Class PDL
  Implements ICloneable

#Region "Declarations"

#Disable Warning CA2235 ' Mark all non-serializable fields
#Enable Warning CA2235 ' Mark all non-serializable fields
#End Region

#Region "Get Methods"

  ''' <summary>
  ''' Resolves a test event to its asset, section, test type and timestamp, then delegates to
  ''' getBelmeMexTestDataDataSet with gmt_event as both the minimum and maximum, so only data at
  ''' that event's time is requested. Only the first event row is read. When the lookup finds no
  ''' rows, the empty event dataset itself is returned instead of test data, so callers always get a
  ''' dataset and must check its tables.
  ''' </summary>
  Public Function getBelmeMexTestDataDataSetByEventUUID(ByVal test_event_uuid As String, Optional with_baseline As Boolean = True, Optional count_only As Boolean = False, Optional ByRef row_count As String = "", Optional omit_raw_data As Boolean = False, Optional ws_url As String = "", Optional no_alarm_data As Boolean = False) As DataSet
    'v3.0.b
    Dim dsRtn As New DataSet
    Try
      Dim dsEvent As DataSet
      Dim dr As DataRow

      dsEvent = getBelmeMexTestEvent(test_event_uuid, "", "", False, False, "")
      If dsEvent.Tables(0).Rows.Count > 0 Then
        dr = dsEvent.Tables(0).Rows(0)
        dsRtn = getBelmeMexTestDataDataSet(dr("asset_org_site").ToString, dr("asset_uuid").ToString, dr("belmemex_as_sect_id").ToString, dr("test_type_id").ToString, dr("gmt_event").ToString, dr("gmt_event").ToString, with_baseline, count_only, row_count, omit_raw_data, ws_url, no_alarm_data)
        dr = Nothing
      Else
        dsRtn = dsEvent
      End If

      Return dsRtn
    Catch ex As Exception

      Throw ex

    End Try

  End Function

  ''' <summary>
  ''' Assembles the analysis dataset in a fixed order: test data first, then SPA alarm-register
  ''' thresholds, then SPA peaks, each merged into the test-data dataset. The threshold and peak
  ''' seeding both read the first row of q_belmemex_test_raw_data, so they only run when that table
  ''' is valid; otherwise an empty template is merged as returned. row_count is passed by reference
  ''' only to the test-data request.
  ''' </summary>
  Public Function getBelmeMexTestDataDataSet(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, ByVal min_gmt_event As String, Optional ByVal max_gmt_event As String = "", Optional ByVal with_baseline As Boolean = True, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "", Optional omit_raw_data As Boolean = False, Optional ws_url As String = "", Optional no_alarm_data As Boolean = False) As DataSet
    'Generic wrapper for a SPA, but can be used for other test data
    Try
      ' Names and values are paired by index, so both arrays must keep the same length and order;
      ' here there are eleven of each, with show_all fixed at "1" and the boolean flags passed
      ' through convertCountOnly.
      Dim sParamNames() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "belmemex_as_sect_id", "test_type_id", "min_gmt_event", "max_gmt_event" _
                                    , "with_baseline", "show_all", "count_only", "omit_raw_data"}
      Dim sParamValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "", asset_UUID, belmemex_as_sect_id, test_type_id _
                                    , min_gmt_event, max_gmt_event, convertCountOnly(with_baseline), "1", convertCountOnly(count_only), convertCountOnly(omit_raw_data)}
      'V3.0.3 ..this sP returnes all records of the same tet type.  New order for SP params

      Dim dsTestData As DataSet = processGetObjectRequest("getBelmeMexTestDataDataSet", sParamNames, sParamValues, row_count, Nothing, ws_url)

      ' Decoding happens before the threshold and peak steps, so the merged result carries the
      ' decoded data_value column rather than the transport form.
      unicodeDecodeDataColumn(dsTestData, "data_value", "q_belmemex_test_event_channel_test_setup")
      ' The raw_data strings in q_belmemex_test_raw_data become arrays here; the seeding below
      ' reads this same table.
      ConvertBase64StringToArray(dsTestData, "q_belmemex_test_raw_data", "raw_data")

      'v3.0 Temp..from the test data set, build the temal for the data, and then get the data 
      Dim dsSpaTestRequirements As DataSet = getSpaAlarmReg("", asset_UUID, test_type_id, belmemex_as_sect_id, _
                                                            structure_only:=False, ws_url:=ws_url)
      'v3.0b Get SPA thresholds for assembly comparison
      If Not isValidDatatable(dsSpaTestRequirements, "q_belmemex_spa_alarm_reg") Then
        ' With no thresholds returned, the structure-only template is fetched and given one
        ' default row whose location and key columns come from the test's first raw-data row.
        dsSpaTestRequirements = getSpaAlarmRegTemplate("", asset_UUID, test_type_id, belmemex_as_sect_id)
        'v3.0 This datatable is added automatically when getting SpaAlarmReg and we need to verify whether any 
        '     assemblies were added to this test which now need matching thresholds from the SPA Alarm Reg  
        Dim dtAlarmReg As DataTable = dsSpaTestRequirements.Tables("q_belmemex_spa_alarm_reg")
        'Add rows to 
        If isValidDatatable(dsTestData, "q_belmemex_test_raw_data") Then
          Dim dtRawTestData As DataTable = dsTestData.Tables("q_belmemex_test_raw_data")
          ' Rows.Count is taken before the add, so nRow indexes the new row; an empty template
          ' gives nRow 0, and a template already holding one row gives 1.
          Dim nRow As Integer = dtAlarmReg.Rows.Count
          dtAlarmReg.Rows.Add(dtAlarmReg.NewRow)
          ' Both the al_ and alarm_ key pairs are filled from the raw data's eu_db_site and
          ' eu_db_id, so the seeded threshold shares those keys with the test data.
          dtAlarmReg.Rows(nRow)("al_db_site") = dtRawTestData.Rows(0)("eu_db_site")
          dtAlarmReg.Rows(nRow)("alarm_db_site") = dtRawTestData.Rows(0)("eu_db_site")
          dtAlarmReg.Rows(nRow)("al_db_id") = dtRawTestData.Rows(0)("eu_db_id")
          dtAlarmReg.Rows(nRow)("alarm_db_id") = dtRawTestData.Rows(0)("eu_db_id")

          ' Fixed type codes, ids and zero-filled site strings fill the remaining key columns so
          ' the seeded row is complete, and min_amplitude starts at "0".
          dtAlarmReg.Rows(nRow)("al_type_code") = "3"
          dtAlarmReg.Rows(nRow)("mc_db_site") = "0000000000000000"
          dtAlarmReg.Rows(nRow)("mc_db_id") = "1"
          dtAlarmReg.Rows(nRow)("mc_type_code") = "2"

          dtAlarmReg.Rows(nRow)("lc_alert_db_site") = "0000000000000000"
          dtAlarmReg.Rows(nRow)("lc_alert_db_id") = "0"
          dtAlarmReg.Rows(nRow)("lc_alert_db_type_code") = "9"

          dtAlarmReg.Rows(nRow)("pst_sc_db_site") = "0000000000000000"
          dtAlarmReg.Rows(nRow)("pst_sc_db_id") = "0"
          dtAlarmReg.Rows(nRow)("pst_sc_type_code") = "2"

          dtAlarmReg.Rows(nRow)("min_amplitude") = "0"

          ' Columns are copied by name from row 0 of the raw data, so each listed column must
          ' exist in both tables or the assignment throws and the whole call fails.
          Dim arrColumnName() As String = {"meas_loc_site", "meas_loc_UUID", "ml_db_site", "ml_db_id", "ml_type_code", "eu_db_site", "eu_db_id", "eu_type_code"}
          For Each sColumnName As String In arrColumnName
            dtAlarmReg.Rows(nRow)(sColumnName) = dtRawTestData.Rows(0)(sColumnName)
          Next
          dtRawTestData = Nothing
        End If
      End If

      ' Merge brings the threshold tables into the test-data dataset; a table with a matching name
      ' is combined with the existing one rather than added twice.
      dsTestData.Merge(dsSpaTestRequirements)
      'This function will return separate datatab for each different type of test data, but the dataset shiuld be only one record types

      Dim dsPeaks As DataSet = getBelmeMexSpaPeak("", asset_UUID, test_type_id, belmemex_as_sect_id, min_gmt_event, max_gmt_event, False, "", Nothing, False, ws_url)

      ' The peak fallback mirrors the threshold one but copies fewer key columns, and it first
      ' adds lc_display_ordering_seq and eu_type_name when the template lacks them, so the merged
      ' peak table has those columns either way.
      If Not isValidDatatable(dsPeaks, "q_belmemex_spa_peak") Then
        dsPeaks = getBelmeMexSpaPeakTemplate("", asset_UUID, test_type_id, belmemex_as_sect_id, "", "", False, "", Nothing)

        'v3.0 XmL new table name when it is NOT returned in the SP
        Dim dtPeak As DataTable = dsPeaks.Tables("q_belmemex_spa_peak")
        'Add rows to 

        If isValidDatatable(dsTestData, "q_belmemex_test_raw_data") Then
          Dim dtRawTestData As DataTable = dsTestData.Tables("q_belmemex_test_raw_data")
          ' A template without q_belmemex_spa_peak leaves dtPeak as Nothing; seeding is then
          ' skipped and the template is merged as returned.
          If dtPeak IsNot Nothing Then
            If Not dtPeak.Columns.Contains("lc_display_ordering_seq") Then
              dtPeak.Columns.Add("lc_display_ordering_seq")
            End If
            If Not dtPeak.Columns.Contains("eu_type_name") Then
              dtPeak.Columns.Add("eu_type_name")
            End If
            Dim nRow As Integer = dtPeak.Rows.Count
            dtPeak.Rows.Add(dtPeak.NewRow)
            dtPeak.Rows(nRow)("alarm_db_site") = dtRawTestData.Rows(0)("eu_db_site")
            dtPeak.Rows(nRow)("alarm_db_id") = dtRawTestData.Rows(0)("eu_db_id")
            Dim arrColumnName() As String = {"meas_loc_site", "meas_loc_UUID", "eu_db_site", "eu_db_id", "eu_type_code"}
            For Each sColumnName As String In arrColumnName
              dtPeak.Rows(nRow)(sColumnName) = dtRawTestData.Rows(0)(sColumnName)
            Next
          End If

          dtRawTestData = Nothing
        End If
      End If
      'v3.0b Get SPA thresholds for assembly comparison
      dsTestData.Merge(dsPeaks)
      ' AcceptChanges marks the seeded and merged rows as unchanged, so later change tracking does
      ' not treat them as new inserts.
      dsTestData.AcceptChanges()

      Return dsTestData
    Catch ex As Exception

      Throw ex

    End Try
  End Function

  ''' <summary>
  ''' Fetches raw spectrum rows for one event, with gmt_event sent as both the minimum and maximum
  ''' time. With convert_raw_data left True, the base64 raw_data strings in belmemex_sp_raw_data are
  ''' turned into arrays; passing False returns the strings as received. The result is returned
  ''' after the Try, once any exception has been rethrown.
  ''' </summary>
  Public Function getRawTestDataSet(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, ByVal gmt_event As String, Optional ByVal gmt_last_updated As String = "", Optional ByVal pending_only As Boolean = False, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "", Optional convert_raw_data As Boolean = True, Optional get_test_event_raw_data As Boolean = True) As DataSet
    'Get the actual vibration data for a spectral analysis.

    Dim sParamNames() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "belmemex_as_sect_id", "test_type_id", "min_gmt_event", "max_gmt_event", "gmt_last_updated", "pending_only", "show_all" _
                              , "count_only", "get_test_event_raw_data"}
    ' pending_only goes into the String array through Visual Basic's own Boolean-to-String
    ' conversion, while count_only and get_test_event_raw_data go through convertCountOnly.
    Dim sParamValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "", asset_UUID, belmemex_as_sect_id, test_type_id, gmt_event, gmt_event, gmt_last_updated, pending_only, "1" _
                              , convertCountOnly(count_only), convertCountOnly(get_test_event_raw_data)}
    Dim dsTestData As DataSet
    Try
      dsTestData = processGetObjectRequest("getRawTestDataSet", sParamNames, sParamValues, row_count, Nothing, "")

      'Convert the raw data from base64Strings (XML dataset) to 2 single-dimensional arrays
      If convert_raw_data Then
        ConvertBase64StringToArray(dsTestData, "belmemex_sp_raw_data", "raw_data")
      End If
    Catch ex As Exception

      Throw ex

    End Try
    Return dsTestData
  End Function

  ''' <summary>
  ''' Requests scalar test data with show_all "0" and with source_filter and lc_test_status sent as
  ''' empty strings. The result is assigned to the function name rather than returned explicitly;
  ''' twelve names pair with twelve values.
  ''' </summary>
  Public Function getBelmeMexTestScalarDataDataSet(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, _
                                      Optional ByVal min_gmt_event As String = "", Optional ByVal max_gmt_event As String = "", _
                                              Optional ByVal do_not_get_additional_baseline As String = "", _
                                              Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
    Try

      Dim sParamNames() As String = {"sConnectToken", "asset_org_site", "asset_uuid", "belmemex_as_sect_id", "test_type_id", "min_gmt_event" _
                          , "max_gmt_event", "do_not_get_additional_baseline", "show_all", "source_filter", "lc_test_status", "count_only"}
      Dim sParamValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "", asset_UUID, belmemex_as_sect_id, test_type_id, min_gmt_event _
                            , max_gmt_event, do_not_get_additional_baseline, "0", "", "", convertCountOnly(count_only)}

      getBelmeMexTestScalarDataDataSet = processGetObjectRequest("getBelmeMexTestScalarDataDataSet", sParamNames, sParamValues, row_count, Nothing, "")

    Catch ex As Exception

      Throw ex

    End Try

  End Function

  ''' <summary>
  ''' Sends the same request name as getBelmeMexTestScalarDataDataSet but adds an add_relations
  ''' parameter fixed at "0" and passes source_filter and lc_test_status through. Thirteen names
  ''' pair with thirteen values, so any new parameter must be inserted at the same position in both
  ''' arrays.
  ''' </summary>
  Public Function getBelmeMexTestScalarDataDataSetWithoutTableRelations(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, _
                                      Optional ByVal min_gmt_event As String = "", Optional ByVal max_gmt_event As String = "", Optional ByVal source_filter As String = "0", _
                                              Optional ByVal lc_test_status As Integer = 1, Optional ByVal do_not_get_additional_baseline As String = "", _
                                              Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
    'Get the actual vibration data for a spectral analysis.

    Try

      Dim sParamNames() As String = {"sConnectToken", "asset_org_site", "asset_uuid", "belmemex_as_sect_id", "test_type_id", "min_gmt_event" _
                          , "max_gmt_event", "do_not_get_additional_baseline", "show_all", "source_filter", "lc_test_status", "add_relations", "count_only"}
      Dim sParamValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "", asset_UUID, belmemex_as_sect_id, test_type_id, min_gmt_event _
                            , max_gmt_event, do_not_get_additional_baseline, "0", source_filter, CStr(lc_test_status), "0", convertCountOnly(count_only)}

      getBelmeMexTestScalarDataDataSetWithoutTableRelations = processGetObjectRequest("getBelmeMexTestScalarDataDataSet", sParamNames, sParamValues, row_count, Nothing, "")

    Catch ex As Exception

      Throw ex

    End Try

  End Function

  ''' <summary>
  ''' This overload passes source_filter (default "0") and lc_test_status (default 1, sent via CStr)
  ''' instead of the empty strings sent by the shorter overload, and omits add_relations.
  ''' </summary>
  Public Function getBelmeMexTestScalarDataDataSet(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, _
                                      Optional ByVal min_gmt_event As String = "", Optional ByVal max_gmt_event As String = "", Optional ByVal source_filter As String = "0", _
                                              Optional ByVal lc_test_status As Integer = 1, Optional ByVal do_not_get_additional_baseline As String = "", _
                                              Optional count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
    'Get the actual vibration data for a spectral analysis.

    Try

      Dim sParamNames() As String = {"sConnectToken", "asset_org_site", "asset_uuid", "belmemex_as_sect_id", "test_type_id", "min_gmt_event" _
                          , "max_gmt_event", "do_not_get_additional_baseline", "show_all", "source_filter", "lc_test_status", "count_only"}
      Dim sParamValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "", asset_UUID, belmemex_as_sect_id, test_type_id, min_gmt_event _
                            , max_gmt_event, do_not_get_additional_baseline, "0", source_filter, CStr(lc_test_status), convertCountOnly(count_only)}

      getBelmeMexTestScalarDataDataSet = processGetObjectRequest("getBelmeMexTestScalarDataDataSet", sParamNames, sParamValues, row_count, Nothing, "")

    Catch ex As Exception

      Throw ex

    End Try

  End Function

  ''' <summary>
  ''' Fetches a template dataset for a test type and prepares it for a new test. It adds an
  ''' Object-typed raw_data column to belmemex_sp_raw_data and stamps the agent fields on the first
  ''' belmemex_test_event row. It then seeds one peak row and one threshold row from the first
  ''' raw-data row. Parameter order differs from the other getters here: test type and section come
  ''' before the asset.
  ''' </summary>
  Public Function getBelmeMexTestTemplate(ByVal test_type_id As String, ByVal belmemex_as_sect_id As String, ByVal asset_UUID As String, ByVal asset_org_site As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
    'Get the template data representation for any test type for a spectral analysis 

    Dim sParamNames() As String = {"sConnectToken", "test_type_id", "belmemex_as_sect_id", "asset_UUID", "asset_org_site", "count_only"}
    Dim sParamValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), test_type_id, belmemex_as_sect_id, asset_UUID, "", convertCountOnly(count_only)}
    Dim dsTestData As DataSet = Nothing

    Try

      dsTestData = processGetObjectRequest("getBelmeMexTestTemplate", sParamNames, sParamValues, row_count, Nothing, "")
      'Create the raw data column
      If dsTestData.Tables.Contains("belmemex_sp_raw_data") Then
        Dim dcRawData As DataColumn
        ' Typing the column as Object lets each cell hold a converted raw-data array rather than
        ' only a string.
        dcRawData = New DataColumn("raw_data", System.Type.GetType("System.Object"))
        dsTestData.Tables("belmemex_sp_raw_data").Columns.Add(dcRawData)
      End If
      Dim dtPeak As DataTable = dsTestData.Tables("q_belmemex_spa_peak")

      ' Any failure while reading AgentId or writing the cell, such as a missing event table or
      ' row, falls back to an empty agent_uuid; if that fallback write also fails, the outer Catch
      ' rethrows.
      Try
        dsTestData.Tables("belmemex_test_event").Rows(0)("agent_uuid") = AgentId
      Catch ex As Exception
        'In this case, we are using this PDL to get generic test data from SADataDB 
        dsTestData.Tables("belmemex_test_event").Rows(0)("agent_uuid") = ""
      End Try

      Try
        ' Same fallback pattern as agent_uuid, applied to org_agent_site with AgentOrgSite.
        dsTestData.Tables("belmemex_test_event").Rows(0)("org_agent_site") = AgentOrgSite
      Catch ex As Exception
        'In this case, we are using this PDL to get generic test data from SADataDB 
        dsTestData.Tables("belmemex_test_event").Rows(0)("org_agent_site") = ""
      End Try

      ' The seeding below reads row 0 of this table. The template must return belmemex_sp_raw_data
      ' with at least one row whenever the peak or threshold tables are present.
      Dim dtRawTestData As DataTable = dsTestData.Tables("belmemex_sp_raw_data")

      'Add rows to 
      If dtPeak IsNot Nothing Then
        Dim nRow As Integer
        ' Clearing first means the peak table ends with exactly one seeded row, so nRow is always
        ' 0 here; the threshold table below is appended to rather than cleared.
        dtPeak.Rows.Clear()
        nRow = dtPeak.Rows.Count
        dtPeak.Rows.Add(dtPeak.NewRow)
        dtPeak.Rows(nRow)("alarm_db_site") = dtRawTestData.Rows(0)("eu_db_site")
        dtPeak.Rows(nRow)("alarm_db_id") = dtRawTestData.Rows(0)("eu_db_id")
        Dim arrColumnName() As String = {"meas_loc_site", "meas_loc_UUID", "eu_db_site", "eu_db_id", "eu_type_code"}
        For Each sColumnName As String In arrColumnName
          dtPeak.Rows(nRow)(sColumnName) = dtRawTestData.Rows(0)(sColumnName)
        Next

      End If

      Dim dtAlarmReg As DataTable = dsTestData.Tables("q_belmemex_spa_alarm_reg")

      ' dtAlarmReg is Nothing when the template has no q_belmemex_spa_alarm_reg table, and seeding
      ' is then skipped. The values written match the threshold seeding in
      ' getBelmeMexTestDataDataSet, so a change to one should be mirrored in the other.
      If dtAlarmReg IsNot Nothing Then
        Dim nRow As Integer = dtAlarmReg.Rows.Count
        dtAlarmReg.Rows.Add(dtAlarmReg.NewRow)
        dtAlarmReg.Rows(nRow)("al_db_site") = dtRawTestData.Rows(0)("eu_db_site")
        dtAlarmReg.Rows(nRow)("alarm_db_site") = dtRawTestData.Rows(0)("eu_db_site")
        dtAlarmReg.Rows(nRow)("al_db_id") = dtRawTestData.Rows(0)("eu_db_id")
        dtAlarmReg.Rows(nRow)("alarm_db_id") = dtRawTestData.Rows(0)("eu_db_id")

        dtAlarmReg.Rows(nRow)("al_type_code") = "3"
        dtAlarmReg.Rows(nRow)("mc_db_site") = "0000000000000000"
        dtAlarmReg.Rows(nRow)("mc_db_id") = "1"
        dtAlarmReg.Rows(nRow)("mc_type_code") = "2"

        dtAlarmReg.Rows(nRow)("lc_alert_db_site") = "0000000000000000"
        dtAlarmReg.Rows(nRow)("lc_alert_db_id") = "0"
        dtAlarmReg.Rows(nRow)("lc_alert_db_type_code") = "9"

        dtAlarmReg.Rows(nRow)("pst_sc_db_site") = "0000000000000000"
        dtAlarmReg.Rows(nRow)("pst_sc_db_id") = "0"
        dtAlarmReg.Rows(nRow)("pst_sc_type_code") = "2"

        dtAlarmReg.Rows(nRow)("min_amplitude") = "0"

        Dim arrColumnName() As String = {"meas_loc_site", "meas_loc_UUID", "ml_db_site", "ml_db_id", "ml_type_code", "eu_db_site", "eu_db_id", "eu_type_code"}
        For Each sColumnName As String In arrColumnName
          dtAlarmReg.Rows(nRow)(sColumnName) = dtRawTestData.Rows(0)(sColumnName)
        Next

      End If

      dtRawTestData = Nothing
    Catch ex As Exception
      Throw ex

    End Try
    ' AcceptChanges runs after the Try and leaves every seeded row and added value in the
    ' unchanged state for the caller.
    dsTestData.AcceptChanges()
    Return dsTestData

  End Function
  'v3.0
  Public Function getSpaAlarmReg(
         ByVal asset_org_site As String,
         ByVal asset_UUID As String,
         Optional ByVal test_type_id As String = "",
         Optional ByVal belmemex_as_sect_id As String = "",
         Optional ByVal count_only As Boolean = False,
         Optional ByRef row_count As String = "",
         Optional ByRef data_definition_dataset As DataSet = Nothing,
         Optional ByVal structure_only As Boolean = False, Optional ws_url As String = "") As DataSet
    ' Fetches SPA alarm-register rows for an asset, optionally narrowed by test type and section;
    ' structure_only is forwarded as a flag and is what the template overload sets. Seven names
    ' pair by index with seven values.
    Try
      Dim sParamNames() As String = {"sConnectToken", "asset_org_site", "asset_UUID", "test_type_id", "belmemex_as_sect_id", "count_only", "structure_only"}
      Dim sParamValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), "", asset_UUID _
                                          , test_type_id, belmemex_as_sect_id, convertCountOnly(count_only), convertCountOnly(structure_only)}
      ' A caller-supplied data_definition_dataset is forwarded only when present; otherwise
      ' Nothing is sent in its place.
      If data_definition_dataset IsNot Nothing Then
        getSpaAlarmReg = processGetObjectRequest("getSpaAlarmReg", sParamNames, _
                                                 sParamValues, row_count, data_definition_dataset, ws_url)
      Else
        getSpaAlarmReg = processGetObjectRequest("getSpaAlarmReg", sParamNames, sParamValues, row_count, Nothing, ws_url)
      End If
    Catch ex As Exception

      Throw ex

    End Try

  End Function
  'v3.0
  Public Function getSpaAlarmRegTemplate(
           ByVal asset_org_site As String,
           ByVal asset_UUID As String,
           Optional ByVal test_type_id As String = "",
           Optional ByVal belmemex_as_sect_id As String = "",
           Optional ByVal count_only As Boolean = False,
           Optional ByRef row_count As String = "",
           Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet

    ' Delegates to getSpaAlarmReg with structure_only set to True and ws_url left at its empty
    ' default.
    Return getSpaAlarmReg("", asset_UUID, test_type_id, belmemex_as_sect_id, convertCountOnly(count_only), row_count, data_definition_dataset, True)

  End Function
  'v3.0 
  Public Function getSpaAlarmRegTemplate() As DataSet
    'This method is for use when an SP template is not available for the dataset 
    Try
      ' Fills a new empty dataset from the XML template named getSpaAlarmRegTemplate instead of
      ' issuing a request.
      Dim dsSpaAlarmRegTemplate As New DataSet

      loadTemplateFromXML("getSpaAlarmRegTemplate", dsSpaAlarmRegTemplate)
      getSpaAlarmRegTemplate = dsSpaAlarmRegTemplate

    Catch ex As Exception

      Throw ex

    End Try

  End Function

  ''' <summary>
  ''' Sends the caller's dataset as XML inside a data node of the request. The SOAP interface or the
  ''' direct _PDS call is chosen by _connectToken.isWebServices, and the reply is validated and
  ''' merged. Unlike most getters here, any exception, including a Nothing input dataset failing on
  ''' GetXml, returns Nothing instead of propagating.
  ''' </summary>
  Public Function getUserAAByTmpID(ByVal user_g_aa_id_list As DataSet, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
    ''' <summary>
    ''' Get user's own accurate asset by tmp_id.
    ''' </summary>
    ''' <returns>Dataset containing User Accurate Asset and related records.  Null for Exceptions.</returns>

    Dim sParamNames() As String = {"sConnectToken", "count_only"}
    Dim sParamValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), convertCountOnly(count_only)}
    Dim dsReturn As New DataSet
    Dim sFunctionName As String = "getUserAAByTmpID"

    Try
      Dim xmlReq As XmlDocument = buildInterfaceReqXML("belmemex_interface", sFunctionName, sParamNames, sParamValues)
      ' The parent node name comes from sFunctionName plus a "_req" suffix, so renaming
      ' sFunctionName also moves where the data node is attached.
      buildNode(xmlReq, sFunctionName & "_req", "data", user_g_aa_id_list.GetXml())
      Dim sReturnXML As String
      If _connectToken.isWebServices Then
        sReturnXML = _ISOAP.runSoapInterface("getUserAAByTmpID", xmlReq, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
      Else
        sReturnXML = _PDS.getUserAAByTmpID(xmlReq).InnerXml
      End If
      ' If either check throws, control goes to the Catch and the method returns Nothing without
      ' merging the reply.
      checkForWebServicesReturnValues(sReturnXML)
      checkReturnStatus(sReturnXML)
      dsReturn.Merge(buildReturnDataset(sReturnXML, Nothing))
    Catch ex As Exception

      Return Nothing

    End Try

    ' Translation applies only on success; the failure path returns Nothing untranslated.
    Return MultiLang.TranslateDataset(dsReturn)

  End Function

  Public Function getUserAAByAsTypeList(ByVal as_db_site As String, ByVal as_db_id As String, Optional ByVal as_type_code As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet

    Dim sParamNames() As String = {"sConnectToken", "as_db_site", "as_db_id", "as_type_code", "count_only"}
    Dim sParamValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), as_db_site, as_db_id, as_type_code, convertCountOnly(count_only)}

    Try

      ' Uses getList rather than processGetObjectRequest; five names pair by index with five
      ' values, and exceptions are rethrown.
      getUserAAByAsTypeList = getList("getUserAAByAsTypeList", sParamNames, sParamValues, row_count, Nothing, "")

    Catch ex As Exception

      Throw ex

    End Try

  End Function

  ''' <summary>
  ''' Returns Nothing on any exception instead of rethrowing, so callers must test for Nothing
  ''' rather than catch.
  ''' </summary>
  Public Function getUserAAByModel(ByVal model_db_site As String, ByVal model_db_id As String, ByVal model_id As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "", Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet

    Try
      Dim sParamNames() As String = {"sConnectToken", "model_db_site", "model_db_id", "model_id", "count_only"}
      Dim sParamValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), model_db_site, model_db_id, model_id, convertCountOnly(count_only)}

      getUserAAByModel = processGetObjectRequest("getUserAAByModel", sParamNames, sParamValues, row_count, data_definition_dataset, "")

    Catch ex As Exception

      getUserAAByModel = Nothing

    End Try

  End Function

  ''' <summary>
  ''' Same request shape as getUserAAByModel but sent as getUserTSByModel; failures likewise yield
  ''' Nothing.
  ''' </summary>
  Public Function getUserTSByModel(ByVal model_db_site As String, ByVal model_db_id As String, ByVal model_id As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "", Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet

    Try
      Dim sParamNames() As String = {"sConnectToken", "model_db_site", "model_db_id", "model_id", "count_only"}
      Dim sParamValues() As String = {_connectToken.GetSqlAuthenticationConnectionString(), model_db_site, model_db_id, model_id, convertCountOnly(count_only)}

      getUserTSByModel = processGetObjectRequest("getUserTSByModel", sParamNames, sParamValues, row_count, data_definition_dataset, "")

    Catch ex As Exception

      getUserTSByModel = Nothing

    End Try

  End Function

#End Region


End Class

End Namespace
