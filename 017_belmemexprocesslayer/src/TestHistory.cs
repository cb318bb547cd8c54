/*
 * Builds a test history package for one asset section and test type. It either calls a web API
 * route and deserializes the JSON it returns, or assembles the package locally from data sets
 * returned by the _pdl object. The caller must hand in _pdl through setPDoRef before any query,
 * and _aa through setAARef before a local query reaches recorded scalar readings, because both are
 * called late-bound. The two time bounds pass through a chain of private converters that moves
 * them between a compact 24-character URL form, a 29-character form with nine fractional zeros,
 * and empty or "NA" for no bound. The local builder walks test events in ascending gmt_event order
 * and attaches numeric values, one scalar entry per template location and one demodulation entry
 * per alarm region. Any exception inside that build stops it and is reported through the package's
 * message rather than thrown.
 */
using System;
using System.Data;
using System.Linq;
using Newtonsoft.Json;
using ProcessLayerDef;
using ProcessLayerDef.TestHistory;
using belmemex.util;
using belmemex.common;

namespace belmemex.processlayer
{
        /// <summary>
        /// Holds late-bound references set by the caller and answers test history queries; no query
        /// state is kept in fields between calls, so one instance can serve repeated queries once
        /// its references are set.
        /// </summary>
        public class TestHistory
        {
            //PDL external reference starting point
            private dynamic _pdl;
            private object _ui;
            private object report;
            /// <summary>
            /// Late-bound helper for the scalar display lookups and for the per-location and
            /// baseline calculations; only the local path calls it.
            /// </summary>
            private dynamic _aa;

            private string assemblyLocation;
            /// <summary>
            /// Write-only property: a value can be assigned through it but never read back.
            /// </summary>
            public object setReportRef
            {
                set { report = value; }
            }
            public string setLocation
            {
                set { assemblyLocation = value; }
            }

            /// <summary>
            /// The ref parameter is only read; the field keeps the object the caller's variable
            /// held at this moment, and a later reassignment of that variable is not seen here.
            /// </summary>
            public void setUIRef(ref object ui)
            {
                this._ui = ui;
            }
            /// <summary>
            /// Must run before getTestHistoryTestEvents, which reads _pdl.connectToken first; as
            /// with the other setters, only the current object is kept.
            /// </summary>
            public void setPDoRef(ref object pdl)
            {
                this._pdl = pdl;
            }
            /// <summary>
            /// Needed before the local path formats any recorded scalar reading; the web path never
            /// touches _aa.
            /// </summary>
            public void setAARef(ref object aa)
            {
                this._aa = aa;
            }

            /*
                * all inputs are string type so that web API caller can call any value it wants for query
            */

            public  TestHistoryEventPackage getTestHistoryTestEvents(string asset_org_site, string asset_uuid, string belmemex_as_sect_id, string test_type_id,
                string include_additional_baseline, string min_gmt_datetime, string max_gmt_datetime, string source_filter)
            {
                // The catch only rethrows with the original stack, so exceptions from the
                // connection check, the time conversion, the API call or deserialization reach the
                // caller; the local path instead reports its failures inside the returned package.
                try
                {
                    var tshp = new TestHistoryEventPackage();

                    // isWebServices picks the source: true sends the query to the remote API, and
                    // false builds the package from the local data calls with the raw time bounds.
                    if (_pdl.connectToken.isWebServices)
                    {
                        int orgid = 1; // BelmeMex org_id for BelmeMex
                        // Each bound becomes the compact 24-character form without '-', ':' or
                        // '.', or "NA" when no bound was given, so it fits in one path segment; a
                        // value with a non-letter character that is not 29 characters long and
                        // cannot be parsed as a date throws here.
                        min_gmt_datetime = getURLGMTFormat(min_gmt_datetime);
                        max_gmt_datetime = getURLGMTFormat(max_gmt_datetime);
                        // The route is built from all eight inputs in this exact order, and no
                        // escaping is applied. An empty segment would collapse the path, which is
                        // why the time bounds go through getURLGMTFormat first and no source filter
                        // goes as "0" (all sources).
                        string url = "api/Test/Asset/" + asset_org_site + "/" + asset_uuid + "/TestHistory/" + belmemex_as_sect_id + "/" + test_type_id +
                                                "/" + include_additional_baseline + "/" + min_gmt_datetime + "/" + max_gmt_datetime + "/" + (string.IsNullOrEmpty(source_filter) ? "0" : source_filter);


                        webAPIInterfaces w = new webAPIInterfaces();
                        // runAPICall gets _pdl by ref together with the fixed org id and the
                        // relative route, and its string result is read as a JSON
                        // TestHistoryEventPackage.
                        var jsonDataString = w.runAPICall(ref _pdl, orgid, url);
                        tshp = JsonConvert.DeserializeObject<TestHistoryEventPackage>(jsonDataString);
                    }
                    else
                    {
                        // Bounds go in unconverted because getTestHistoryTestEvents_local runs
                        // them through convertGMTStringToFormat itself; that method catches its
                        // own exceptions and reports them in the package's message.
                        tshp = getTestHistoryTestEvents_local(asset_org_site, asset_uuid, belmemex_as_sect_id, test_type_id, include_additional_baseline, min_gmt_datetime,max_gmt_datetime, source_filter);

                        var jsonResult = Newtonsoft.Json.JsonConvert.SerializeObject(tshp);

                    }

                    return tshp;
                }
                catch (Exception EX)
                {
                    throw;
                }
            }

            /// <summary>
            /// Turns a time bound into its URL segment: empty becomes "NA", a 29-character value
            /// with a 'T' loses its separators, and anything else passes through as
            /// convertGMTStringToFormat left it. Removing two dashes, two colons and one dot from
            /// 29 characters leaves 24, the exact length convertURLTimeToGMTString needs to restore
            /// them.
            /// </summary>
            private string getURLGMTFormat(string incoming_gmt_string)
            {
                string gmt_string = convertGMTStringToFormat(incoming_gmt_string); // "yyyy-MM-ddTHH:mm:ss.000000000", whatever form the bound came in

                if (string.IsNullOrEmpty(gmt_string))
                {
                    gmt_string = "NA";
                }
                else
                {
                    // The 'T' and length test limits stripping to the normalized form; an
                    // all-letter value other than "na" comes back from convertGMTStringToFormat
                    // unchanged and is left as it is.
                    if (gmt_string.Contains("T") && (gmt_string.Length == 29))
                    {
                        gmt_string = gmt_string.Replace("-", String.Empty).Replace(".", String.Empty).Replace(":", String.Empty);
                    }
                }

                return gmt_string;

            }
            /// <summary>
            /// Reverses the URL form: null, empty and "na" in any letter case become empty, meaning
            /// no bound, and a 24-character value containing 'T' gets its separators back.
            /// </summary>
            private string convertURLTimeToGMTString(string incoming_gmt_string)
            {
                string gmt_string = incoming_gmt_string;

                if (string.IsNullOrEmpty(gmt_string))
                {
                    gmt_string = "";
                }
                else
                {
                    if (gmt_string.ToLower() == "na")
                    {
                        gmt_string = "";
                    }
                    else
                    {
                        // Any other text, such as a value already in the 29-character form, is
                        // returned as given.
                        if (gmt_string.Contains("T") && (gmt_string.Length == 24))
                        {
                            try
                            {
                                // Each index counts the characters already inserted: after '-' at
                                // 4, the month ends at 6 and the second '-' goes at 7; the 'T'
                                // then sits at 10, colons go at 13 and 16, and '.' at 19 precedes
                                // the nine fractional digits, giving 29 characters.
                                gmt_string = gmt_string.Insert(4, "-");
                                gmt_string = gmt_string.Insert(7, "-");
                                gmt_string = gmt_string.Insert(13, ":");
                                gmt_string = gmt_string.Insert(16, ":");
                                gmt_string = gmt_string.Insert(19, ".");
                            }
                            catch (Exception EX)
                            {
                                gmt_string = "";
                            }
                        }
                    }
                }

                return gmt_string;

            }

            /// <summary>
            /// Normalizes a bound to the 29-character form: the URL form is expanded first, a value
            /// already 29 characters long or made only of letters is returned unchanged, and any
            /// other value is parsed with Convert.ToDateTime and written back with nine literal
            /// zeros, so any fraction in the input is dropped. A value that cannot be parsed throws
            /// FormatException to the caller.
            /// </summary>
            private string convertGMTStringToFormat(string incoming_gmt_string)
            {
                string gmt_string = convertURLTimeToGMTString(incoming_gmt_string);// convert to "yyyy-MM-ddTHH:mm:ss.fffffff"

                // convert to "yyyy-MM-ddTHH:mm:ss.fffffff" 
                if (!string.IsNullOrEmpty(gmt_string))
                {
                    // All(char.IsLetter) lets word values through without parsing; the empty
                    // string, for which All is true, is already excluded by the check above.
                    if (!gmt_string.All(char.IsLetter)) // return a boolean
                    {
                        if (gmt_string.Length != 29)
                        {
                            //converting to have nanosecond precision --> "yyyy-MM-ddTHH:mm:ss.fffffff" --> "yyyy-MM-ddTHH:mm:ss.000000000" we will use a fixed value of .000000000 nanseconds as per IEEE standards
                            gmt_string = Convert.ToDateTime(gmt_string).ToString("yyyy-MM-ddTHH:mm:ss.000000000");
                            // This one formatted result is treated as no bound and turned into
                            // empty, so the local query sees it as missing and getURLGMTFormat
                            // sends it as "NA".
                            if (gmt_string == "0001-01-01T05:00:00.000000000")
                            {
                                gmt_string = "";
                            }
                        }
                    }
                }

                return gmt_string;
            }
            /// <summary>
            /// Deserializes a JSON package such as the web API returns; the empty package created
            /// first is replaced by the deserialized result.
            /// </summary>
            public TestHistoryEventPackage convertToTestHistoryPackageFromString(string json_str)
            {
                var tshp = new TestHistoryEventPackage();


                tshp = JsonConvert.DeserializeObject<TestHistoryEventPackage>(json_str);

                return tshp;

            }

            /// <summary>
            /// Assembles the package from the asset row, the event and reading tables for the
            /// section and test type, the AA settings and the location list. Everything runs inside
            /// one try, so a missing row or column, or a value int.Parse cannot read, stops the
            /// build. Entries added before the failure stay in the package, which is then marked
            /// with setMessageUndefinedProblems instead of setMessageComplete.
            /// </summary>
            public TestHistoryEventPackage getTestHistoryTestEvents_local(string asset_org_site, string asset_uuid, string belmemex_as_sect_id, string test_type_id,
                string include_additional_baseline, string min_gmt_string,string max_gmt_string, string source_filter)
            {
                /*
                 *   Summary:  Returns a TestHistoryEventPackage object from a BelmeMex server instance on a specific asset filtered to a specific BELMEMEX section
                 */
                var tep_out = new TestHistoryEventPackage();
                string meas_loc_tmp_id;
                string unit_of_measure;
                string asset_type_id;
                string temp_str = "";

                try
                {
                    // Only the first row of the asset table is used; with no matching asset,
                    // Rows[0] throws and the build ends in the catch.
                    DataSet t1 = _pdl.getAssetsList(asset_org_site, asset_uuid, false, ref temp_str);
                    unit_of_measure = t1.Tables["asset"].Rows[0]["lc_aa_local_as"].ToString();
                    meas_loc_tmp_id = t1.Tables["asset"].Rows[0]["lc_aa_tmp_id"].ToString();
                    asset_type_id = t1.Tables["asset"].Rows[0]["belmemex_as_type_id"].ToString();

                    // Bounds are normalized to the 29-character form, or to empty for no bound,
                    // before the event query.
                    string gmt_string_max = convertGMTStringToFormat(max_gmt_string);
                    string gmt_string_min = convertGMTStringToFormat(min_gmt_string);
                    // The data set returned here is used further down through its tables:
                    // q_belmemex_test_event_num_data_tmp, q_belmemex_test_scalar_data_tmp,
                    // q_belmemex_test_event_by_asset, q_belmemex_test_event_num_data,
                    // q_belmemex_test_scalar_data, q_belmemex_spa_alarm_reg and q_belmemex_spa_peak.
                    DataSet test_event_metadata = _pdl.getBelmeMexTestScalarDataDataSetWithoutTableRelations(asset_org_site, asset_uuid, belmemex_as_sect_id,
                        test_type_id, gmt_string_min, gmt_string_max, source_filter, 1, include_additional_baseline, false, ref temp_str);
                    DataRow[] dr;
                    // aarb_ds is built from the location id read from the asset row and the whole
                    // asset data set, and the same data set goes to every AA and baseline call
                    // below.
                    DataSet aarb_ds = belmemex.util.General.GetAASettingsDataSet(ref _pdl, asset_org_site, asset_uuid, meas_loc_tmp_id, t1);


                    //apply filters and assign meta data to the development object
                    DataSet temp_mloc_ds = _pdl.getAAMlocsByBelmemexList(asset_type_id, test_type_id, belmemex_as_sect_id, false, ref temp_str); // Gets the field names
                    // Both templates list locations sorted by ordering_seq; the scalar template
                    // order is reused below to lay out each event's scalar entries.
                    dr = test_event_metadata.Tables["q_belmemex_test_event_num_data_tmp"].Select("", "ordering_seq asc");
                    foreach (DataRow dr_mlocs in dr)
                    {
                        testEventTemplateFields ted = new testEventTemplateFields();
                        ted.belmemex_mloc_id = dr_mlocs["belmemex_mloc_id"].ToString();
                        ted.ordering_seq = dr_mlocs["ordering_seq"].ToString();
                        ted.belmemex_ml_name = dr_mlocs["belmemex_ml_name"].ToString();
                        ted.belmemex_mloc_type_id = dr_mlocs["belmemex_mloc_type_id"].ToString();

                        tep_out.testEventNumTemplate.Add(ted);
                    }

                    dr = test_event_metadata.Tables["q_belmemex_test_scalar_data_tmp"].Select("", "ordering_seq asc");
                    foreach (DataRow dr_mlocs in dr)
                    {
                        testEventTemplateFields ted = new testEventTemplateFields();
                        ted.belmemex_mloc_id = dr_mlocs["belmemex_mloc_id"].ToString();
                        ted.ordering_seq = dr_mlocs["ordering_seq"].ToString();
                        ted.belmemex_ml_name = dr_mlocs["belmemex_ml_name"].ToString();
                        ted.belmemex_mloc_type_id = dr_mlocs["belmemex_mloc_type_id"].ToString();

                        tep_out.testEventScalarTemplate.Add(ted);
                    }

                    //apply filters and assign meta data to the overall package    
                    bool baselineTestEventFound = false;
                    // baselineTestEventFound and baseline_gmt_event persist across the event loop.
                    // Events are walked in ascending gmt_event order, so only events after a
                    // baseline event get a baseline comparison, and a later baseline event
                    // replaces the earlier one as the reference.
                    string baseline_gmt_event = "";
                    // Holds the baseline row for the location just looked up; it is reassigned for
                    // each recorded reading once a baseline exists, and is null when that location
                    // has none.
                    DataRow baseline_event = null;
                    // Only events with lc_test_status 1 become entries; each one yields one
                    // testHistoryEventItem, appended in time order.
                    dr = test_event_metadata.Tables["q_belmemex_test_event_by_asset"].Select("lc_test_status =1", "gmt_event asc");
                    foreach (DataRow dr_test_event in dr)
                    {
                        testHistoryEventItem the = new testHistoryEventItem();
                        testEvent te = new testEvent();
                        te.asset_org_site = dr_test_event["asset_org_site"].ToString();
                        te.asset_UUID = dr_test_event["asset_UUID"].ToString();
                        // int.Parse throws on an empty or non-numeric value, including a database
                        // null whose ToString is empty, and that ends the whole build.
                        te.test_type_id = int.Parse(dr_test_event["test_type_id"].ToString());
                        te.belmemex_as_sect_id = int.Parse(dr_test_event["belmemex_as_sect_id"].ToString());
                        te.gmt_event = dr_test_event["gmt_event"].ToString();
                        te.org_agent_site = dr_test_event["org_agent_site"].ToString();
                        te.agent_uuid = dr_test_event["agent_uuid"].ToString();
                        te.belmemex_tech_class_id = int.Parse(dr_test_event["belmemex_tech_class_id"].ToString());
                        te.test_event_uuid = dr_test_event["uuid"].ToString();
                        te.eac_agent_uuid = dr_test_event["eac_agent_uuid"].ToString();

                        // Both EAM fields start empty, so the package carries empty text rather
                        // than a missing value when the column holds nothing.
                        te.eam_config_uuid = "";
                        if (!string.IsNullOrEmpty(dr_test_event["eam_config_uuid"].ToString()))
                        {
                            te.eam_config_uuid = dr_test_event["eam_config_uuid"].ToString();
                        }
                        te.eam_test_queue_type = "";
                        if (!string.IsNullOrEmpty(dr_test_event["eam_test_queue_type"].ToString()))
                        {
                            te.eam_test_queue_type = dr_test_event["eam_test_queue_type"].ToString();
                        }

 
                        var login = "";
                        // measurement_source 3 takes the name from eac_agent_logon and shows "N/A"
                        // when that is blank; every other source uses logon as stored.
                        if (int.Parse(dr_test_event["measurement_source"].ToString()) == 3)
                        {
                            if (dr_test_event["eac_agent_logon"].ToString().Trim() == "")
                            {
                                login = "N/A";
                            }
                            else
                            {
                                login = dr_test_event["eac_agent_logon"].ToString();
                            }
                        }
                        else
                        {
                            // A database null in logon gives an empty login, because its ToString
                            // is empty.
                            if (dr_test_event["logon"] != null) { login = dr_test_event["logon"].ToString(); }

                        }

                        te.logon = login;


                        // Baseline is compared as text, so a boolean true or the text "true" in
                        // any case marks a baseline event, and its gmt_event is recorded for the
                        // reading lookups below.
                        if (dr_test_event["Baseline"].ToString().ToLower() == "true")
                        {
                            te.baseline = true;
                            baselineTestEventFound = true;// to be used in .CalculateBaseline
                            baseline_gmt_event = dr_test_event["gmt_event"].ToString();
                        }
                        else
                        {
                            te.baseline = false;
                        }

                        te.test_loc_item_id = int.Parse(dr_test_event["test_loc_item_id"].ToString());
                        te.mtap_id = dr_test_event["mtap_id"].ToString();
                        te.serial_number = dr_test_event["serial_number"].ToString();
                        te.tester_id = dr_test_event["tester_id"].ToString();
                        te.rstat_type_code = int.Parse(dr_test_event["rstat_type_code"].ToString());
                        te.belmemex_class_name = dr_test_event["belmemex_class_name"].ToString();
                        te.test_loc_type_id = int.Parse(dr_test_event["test_loc_type_id"].ToString());
                        te.test_loc_type_name = dr_test_event["test_loc_type_name"].ToString();
                        te.test_loc_name = dr_test_event["test_loc_name"].ToString();
                        te.test_name = dr_test_event["test_name"].ToString();
                        // display_gmt_event is copied only when the
                        // q_belmemex_test_event_num_data_tmp table has a column of that name;
                        // otherwise the field keeps its default.
                        if (test_event_metadata.Tables["q_belmemex_test_event_num_data_tmp"].Columns.Contains("display_gmt_event")) te.display_gmt_event = dr_test_event["display_gmt_event"].ToString();

                        the.testEventDataVal = te;

                        // Numeric values are matched to the event by gmt_event text and sorted by
                        // ordering_seq; rows with ordering_seq 0 or below are left out.
                        DataRow[] dr_mlocs = test_event_metadata.Tables["q_belmemex_test_event_num_data"].Select("gmt_event='" + dr_test_event["gmt_event"].ToString() + "' and ordering_seq>0", "ordering_seq asc");
                        foreach (DataRow dr_val in dr_mlocs)
                        {
                            testEventNumData ted = new testEventNumData();
                            ted.belmemex_mloc_id = int.Parse(dr_val["belmemex_mloc_id"].ToString());
                            ted.belmemex_ml_name = dr_val["belmemex_ml_name"].ToString();
                            ted.belmemex_mloc_type_id = int.Parse(dr_val["belmemex_mloc_type_id"].ToString());
                            ted.data_value = dr_val["data_value"].ToString();
                            ted.ts_caption = dr_val["ts_caption"].ToString();
                            the.testEventNumDataVal.Add(ted);
                        }

                        // Each scalar template location yields exactly one scalar entry per event,
                        // in template order, so every event has the same number of scalar entries
                        // whether or not that location was measured.
                        dr_mlocs = test_event_metadata.Tables["q_belmemex_test_scalar_data_tmp"].Select("", "ordering_seq asc");
                        foreach (DataRow dr_val in dr_mlocs)
                        {

                            DataRow[] dr_point = test_event_metadata.Tables["q_belmemex_test_scalar_data"].Select("gmt_event='" + dr_test_event["gmt_event"].ToString() + "' and belmemex_mloc_id=" + dr_val["belmemex_mloc_id"].ToString(), "ordering_seq asc");
                            testScalarData tsd = new testScalarData();

                            // Exactly one matching row counts as a recorded reading; no row, or
                            // more than one, falls to the placeholder branch.
                            if (dr_point.Length == 1)
                            {//test conducted
                                DataRow current_event = dr_point[0];

                                // The baseline row for this location comes from the same scalar
                                // table, using the time of the last baseline event seen.
                                if (baselineTestEventFound)
                                {
                                    DataRow[] baseline_rows = test_event_metadata.Tables["q_belmemex_test_scalar_data"].Select("gmt_event='" + baseline_gmt_event + "' AND belmemex_mloc_id = '" + current_event["belmemex_mloc_id"].ToString() + "'");
                                    // If no baseline row exists for this location, baseline_event
                                    // is null and no baseline comparison is made.
                                    baseline_event = baseline_rows.Length > 0 ? baseline_rows[0] : null;
                                }

                                tsd.belmemex_mloc_id = int.Parse(current_event["belmemex_mloc_id"].ToString());
                                // decimal_point sets the spreadsheet decimal places; the default
                                // branch of the switch may replace it with the formatter's result.
                                tsd.spreadSheetNumericDecimalPlaces = int.Parse(current_event["decimal_point"].ToString());
                                tsd.belmemex_ml_name = current_event["belmemex_ml_name"].ToString();
                                tsd.belmemex_mloc_type_id = int.Parse(current_event["belmemex_mloc_type_id"].ToString());
                                tsd.severity_rank = current_event["severity_rank"].ToString();
                                tsd.data_value = current_event["data_value"].ToString();
                                tsd.lc_status = int.Parse(current_event["lc_status"].ToString());
                                // The stored display_color is the starting colour: lookupException
                                // and lookupText may change it through ref, lookupOverange
                                // replaces it, and status 5 clears it.
                                string display_text_color = current_event["display_color"].ToString();
                                string new_display_text = "";
                                try
                                {
                                    // lc_status decides how the stored value becomes display text:
                                    // 1, 2 and 3 go to the _aa lookups, 5 leaves the text empty,
                                    // and any other status is formatted as a number.
                                    switch (current_event["lc_status"].ToString())
                                    {
                                        case "1":
                                            new_display_text = _aa.lookupException(current_event["data_value"].ToString(), ref display_text_color);
                                            break;
                                        case "2":
                                            {
                                                // lookupOverange returns the text at index 0 and the
                                                // colour at index 1; it also receives the status as
                                                // a number and false.
                                                string[] string_lookup = this._aa.lookupOverange(current_event["data_value"].ToString(), int.Parse(current_event["lc_status"].ToString()), false);
                                                new_display_text = string_lookup[0];
                                                display_text_color = string_lookup[1];
                                            }
                                            break;
                                        case "3":
                                            {
                                                new_display_text = this._aa.lookupText(current_event["data_value"].ToString(), ref display_text_color);
                                                break;
                                            }
                                        case "5":
                                            display_text_color = "";
                                            break;
                                        default:
                                            // ss_format starts at 3 and goes in by ref; whatever
                                            // the formatter leaves in it becomes the decimal
                                            // places, overriding decimal_point, and the numeric
                                            // data table is passed in for its lookups.
                                            int ss_format = 3;
                                            new_display_text = ResolutionFormatter.FormatValueForResolutionWithRefLookup(float.Parse(current_event["data_value"].ToString()),
                                                                                                                                   int.Parse(current_event["belmemex_mloc_type_id"].ToString()),
                                                                                                                                       int.Parse(current_event["decimal_point"].ToString()),
                                                                                                                                           test_event_metadata.Tables["q_belmemex_test_event_num_data"],
                                                                                                                                               ref ss_format);

                                            tsd.spreadSheetNumericDecimalPlaces = ss_format;
                                            break;
                                    }
                                }
                                catch (Exception EX)
                                {
                                    // A failed lookup, or a data value float.Parse cannot read,
                                    // clears the colour and keeps any text already set, so one bad
                                    // reading does not end the build.
                                    display_text_color = "";
                                }

                                tsd.display_color = display_text_color;
                                tsd.displayText = new_display_text;

                                // current_event_mod starts as the same DataRow reference;
                                // CalaTestHistoryAAByMloc gets it by ref and may leave a different
                                // row or changed values, and the status test, colour and severity
                                // below read current_event_mod.
                                var current_event_mod = current_event;
                                // The location id is converted to long for this call, and
                                // temp_mloc_ds from getAAMlocsByBelmemexList goes in by ref.
                                _aa.CalaTestHistoryAAByMloc(ref  current_event_mod, aarb_ds, System.Convert.ToInt64(current_event["belmemex_mloc_id"].ToString()), ref temp_mloc_ds);

                                if (baselineTestEventFound)
                                {
                                    if (!te.baseline)
                                    {
                                        // The baseline comparison runs only for non-baseline
                                        // events, only when this location has a baseline row, and
                                        // only when the status after the AA calculation is neither
                                        // 1 nor 2, the codes handled by lookupException and
                                        // lookupOverange.
                                        if (((int.Parse(current_event_mod["lc_status"].ToString()) != 2) && (int.Parse(current_event_mod["lc_status"].ToString()) != 1)) && (baseline_event != null))
                                        {
                                            // The baseline row's location id and raw data_value go
                                            // in with the current row by ref, so any result
                                            // written to current_event_mod reaches the colour and
                                            // severity reads below.
                                            _aa.CalculateBaseline(aarb_ds, int.Parse(baseline_event["BelmeMex_Mloc_ID"].ToString()), baseline_event["data_value"].ToString(), ref current_event_mod, ref temp_mloc_ds);
                                        }
                                    }
                                }


                                // Colour precedence: a non-blank colour on current_event_mod wins,
                                // then the colour from the lookups, and white "255,255,255" when
                                // both are blank.
                                if (string.IsNullOrWhiteSpace(current_event_mod["display_color"].ToString()))
                                {
                                    if (string.IsNullOrWhiteSpace(tsd.display_color))
                                    {
                                        tsd.display_color = "255,255,255";
                                    }
                                }
                                else { tsd.display_color = current_event_mod["display_color"].ToString(); }

                                // Severity comes from current_event_mod, replacing the value
                                // copied earlier, and a blank value becomes "0".
                                if (string.IsNullOrWhiteSpace(current_event_mod["severity_rank"].ToString()))
                                {
                                    tsd.severity_rank = "0";
                                }
                                else { tsd.severity_rank = current_event_mod["severity_rank"].ToString(); }
                                
                                the.testEventScalarDataVal.Add(tsd);
                            }
                            else
                            {
                                // Placeholder for a location without a single reading at this
                                // event: template name and decimal places, empty value and text,
                                // status -1, white and severity 0, so the entry still holds its
                                // place in template order.
                                tsd.belmemex_mloc_id = int.Parse(dr_val["belmemex_mloc_id"].ToString());
                                tsd.spreadSheetNumericDecimalPlaces = int.Parse(dr_val["decimal_point"].ToString());
                                tsd.belmemex_ml_name = dr_val["belmemex_ml_name"].ToString();
                                tsd.belmemex_mloc_type_id = int.Parse(dr_val["belmemex_mloc_type_id"].ToString());
                                tsd.data_value = "";
                                tsd.lc_status = -1;
                                tsd.display_color = "255,255,255";
                                tsd.displayText = "";
                                tsd.severity_rank = "0";
                                the.testEventScalarDataVal.Add(tsd);
                            }
                        }

                        // Alarm regions are not filtered by event, so every event carries one
                        // DemodData per region in ordering_seq order; only the peak lookup is tied
                        // to the event.
                        DataRow[] dr_alarm_regions = test_event_metadata.Tables["q_belmemex_spa_alarm_reg"].Select("", "ordering_seq asc");
                        if (dr_alarm_regions.Length > 0)
                        {
                            foreach (DataRow dr_alarm_region in dr_alarm_regions)
                            {
                                DemodData dd = new DemodData();

                                dd.alarm_color = dr_alarm_region["alarm_color"].ToString();
                                dd.alert_color = dr_alarm_region["alert_color"].ToString();
                                dd.lc_alert_max_amplitude = dr_alarm_region["lc_alert_max_amplitude"].ToString();
                                dd.name = dr_alarm_region["name"].ToString();
                                dd.max_amplitude_alarm_level = dr_alarm_region["max_amplitude"].ToString();
                                dd.peak_freq = "";
                                dd.peak_level = "";
                                // The peak filter matches the region's alarm and location keys,
                                // its ordering_seq and this event's gmt_event; text keys are
                                // quoted, while alarm_db_id and ordering_seq are not.
                                var filterExpression = "( alarm_db_site = '" + dr_alarm_region["alarm_db_site"].ToString() + "' ) AND ( alarm_db_id = " + dr_alarm_region["alarm_db_id"].ToString() + " ) AND ( meas_loc_site = '" + dr_alarm_region["meas_loc_site"].ToString() + "' ) AND ( meas_loc_UUID = '" + dr_alarm_region["meas_loc_UUID"].ToString() + "' ) AND ( ordering_seq = " + dr_alarm_region["ordering_seq"].ToString() + " ) AND ( gmt_event = '" + dr_test_event["gmt_event"].ToString() + "' )";

                                DataRow[] dr_peaks = test_event_metadata.Tables["q_belmemex_spa_peak"].Select(filterExpression);
                                // Only the first matching peak is used; with none, peak_freq and
                                // peak_level stay empty.
                                if (dr_peaks.Length > 0)
                                {
                                    dd.peak_freq = dr_peaks[0]["peak_freq"].ToString();
                                    dd.peak_level = dr_peaks[0]["peak_level"].ToString();

                                }


                                the.testDemodData.Add(dd);
                            }
                        }

                        tep_out.testEventEntries.Add(the);

                    }
                    // Reached only when every event has been built, and marks the package
                    // complete.
                    tep_out.setMessageComplete();
                }
                catch (Exception EX)
                {
                    // The message carries the bounds as the caller passed them, before
                    // normalization, followed by the full exception text, in the form
                    // "min_<min>--max_<max>ex_<exception>".
                    tep_out.setMessageUndefinedProblems("min_"+min_gmt_string +"--max_"+max_gmt_string+"ex_"+EX.ToString());
                }


                // The package is returned on both paths; the message set above is what tells a
                // complete result from a partial one.
                return tep_out;
            }

        }
}
