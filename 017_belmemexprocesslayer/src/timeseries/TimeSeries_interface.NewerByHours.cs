/*
 * Fetches time-series data for an asset or a segment and returns it as a TimeSeries object, either
 * through a web API or by querying the data context directly. When
 * apiContext.connectToken.isWebServices is set, each public method builds a slash-separated URL
 * path from its arguments, sends it through webAPIInterfaces.runAPICall and deserializes the JSON
 * reply; otherwise it calls a _local method. getNewerSeriesByHours_local serves both asset and
 * segment requests, reads rows through apiContext, passes them through setGapsInDataSetHours and
 * packs the result as Base64-encoded XML in the data field. All methods share the partial class's
 * apiContext, which runAPICall receives by ref.
 */
using ProcessLayerDef.TimeSeries;
using System;
using System.Data;
using System.IO;
using belmemex.util;

namespace belmemex.processlayer.timeseries
{
    public partial class TimeSeries_interface
    {
        #region Public Methods

        #region get series
        /// <summary>
        /// Asset variant. In the local branch firstevent is passed on exactly as received, with no
        /// null replacement or reformatting.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getNewerSeriesByHours(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int testTypeID, int days, int hours, string firstevent, int timeZoneOffset, int aggregateFunction)
        {
            ProcessLayerDef.TimeSeries.TimeSeries ts = new ProcessLayerDef.TimeSeries.TimeSeries();

            try
            {
                if (apiContext.connectToken.isWebServices)
                {
                    // A null would put an empty segment into the URL path, so the placeholder NA
                    // fills that position instead.
                    if (firstevent == null)
                        firstevent = "NA";

                    // Each Remove shifts later characters left, so the indexes apply to the
                    // shrinking string: for the pattern YYYY-MM-DDTHH:MM:SS, index 4 drops the
                    // first dash, 6 the second, 11 the first colon and 13 the second, giving
                    // YYYYMMDDTHHMMSS. Any other 19-character value containing T loses whatever
                    // characters sit at those positions.
                    if (firstevent.Contains("T") && firstevent.Length == 19)
                    {
                        firstevent = firstevent.Remove(4, 1);
                        firstevent = firstevent.Remove(6, 1);
                        firstevent = firstevent.Remove(11, 1);
                        firstevent = firstevent.Remove(13, 1);
                    }

                    int method = 1;

                    // The segment order must match what the endpoint expects: UUID, type id,
                    // section id, test type, days, hours, first event, time-zone offset, aggregate
                    // function.
                    String json = "api/timeseries/newerseriesbyhours/asset/" + UUID + "/" + belmemexMlocTypeId.ToString() + "/" + belmemexAsSectId.ToString()  + "/" + testTypeID.ToString() + "/" + days.ToString() + "/" + hours.ToString() + "/" + firstevent + "/" + timeZoneOffset.ToString() + "/" + aggregateFunction.ToString();

                    belmemex.util.webAPIInterfaces WAI = new belmemex.util.webAPIInterfaces();
                    var retString = WAI.runAPICall(ref apiContext, method, json);

                    // The reply is expected to be the JSON form of a whole TimeSeries; it is not
                    // checked before being returned.
                    ts = Newtonsoft.Json.JsonConvert.DeserializeObject<ProcessLayerDef.TimeSeries.TimeSeries>(retString);
                }
                else
                {
                    // Note the argument order differs from this method's signature: days and hours
                    // come before testTypeID.
                    ts = getNewerSeriesByHours_local(UUID, belmemexMlocTypeId, belmemexAsSectId, days, hours, testTypeID, firstevent, timeZoneOffset, aggregateFunction, false);
                }
            }
            catch (Exception)
            {
                throw;
            }

            return ts;
        }

        /// <summary>
        /// The asset and segment callers share this method, and isSegment chooses which apiContext
        /// parameter carries the UUID. The returned object holds the request ids plus the rows as
        /// Base64 text.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getNewerSeriesByHours_local(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int days, int hours, int testTypeID, string firstevent, int timeZoneOffset, int aggregateFunction, bool isSegment)
        {
            ProcessLayerDef.TimeSeries.TimeSeries _ds = new ProcessLayerDef.TimeSeries.TimeSeries();

            try
            {
                _ds.UUID = UUID;
                _ds.type = TimeSeriesType.ByInterval;
                // The output header carries the requested type and section ids and test type.
                _ds.belmemexMlocTypeId = belmemexMlocTypeId;
                _ds.belmemexAsSectId = belmemexAsSectId;
                _ds.testTypeId = testTypeID;

                DataSet dataSet;
                DataSet ds = new DataSet();
                // The columns are added without a type, so each one stores strings; Value is
                // converted to text when rows are added.
                DataTable dt = new DataTable("q_belmemex_time_series_data");
                dt.Columns.Add("interval");
                dt.Columns.Add("Value");
                dt.Columns.Add("og_interval");
                ds.Tables.Add(dt);

                // process the data
                _ds.data = "";

                string userID = "";
                // The UUID goes in the first argument for segments and in the second for assets,
                // with the other one left empty. Section id, test type and type id are passed in
                // that order, unlike this method's own parameters.
                if (isSegment == true)
                    dataSet = apiContext.getNewerSeriesByHours("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), belmemexMlocTypeId.ToString(), days, hours, firstevent, aggregateFunction, timeZoneOffset.ToString(), false, ref userID);
                else
                    dataSet = apiContext.getNewerSeriesByHours(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), belmemexMlocTypeId.ToString(), days, hours, firstevent, aggregateFunction, timeZoneOffset.ToString(), false, ref userID);

                // Only the first table of this result is read below.
                DataSet results = setGapsInDataSetHours(dataSet, days, hours);
                
                {
                    // loop through the dataset and get the data I need
                    int i = 0;
                    foreach (DataRow dr in results.Tables[0].Rows)
                    {
                        DateTime dateValue;
                        // If parsing fails, dateValue keeps its default DateTime.MinValue, so the
                        // row gets that value's time (midnight) as its key rather than being
                        // skipped.
                        DateTime.TryParse(dr["interval"].ToString(), out dateValue);

                        // The key keeps only the time of day, formatted by the current culture, so
                        // rows from different days can share the same interval text.
                        string keyDate = dateValue.ToShortTimeString();

                        // og_interval keeps the unparsed source value, so the full date survives
                        // alongside the shortened key.
                        ds.Tables[0].Rows.Add(keyDate, dr["Value"], dr["interval"]);
                        i++;
                    }

                    StringWriter stringWriter = new StringWriter(); // Get the table in XML format using string writer.
                    // IgnoreSchema writes only the rows, so the consumer has to know the three
                    // column names.
                    ds.WriteXml(stringWriter, XmlWriteMode.IgnoreSchema); // Create the xml with the specified stream
                    String final = stringWriter.ToString();
                    // data ends up as Base64 text of the XML, not the XML itself.
                    _ds.data = Base64Encode(final);

                }
            }
            catch (Exception)
            {
                throw;
            }

            return _ds;
        }

        /// <summary>
        /// Segment variant. Unlike the asset variant, it sends a 19-character firstevent unchanged,
        /// separators included.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getNewerSeriesByHoursOnSegment(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int testTypeID, int days, int hours, string firstevent, int timeZoneOffset, int aggregateFunction)
        {
            ProcessLayerDef.TimeSeries.TimeSeries ts = new ProcessLayerDef.TimeSeries.TimeSeries();

            try
            {
                if (apiContext.connectToken.isWebServices)
                {
                    if (firstevent == null)
                        firstevent = "NA";
                    int method = 1;

                    String json = "api/timeseries/newerseriesbyhours/segment/" + UUID + "/" + belmemexMlocTypeId.ToString() + "/" + belmemexAsSectId.ToString() + "/" + testTypeID.ToString() + "/" + days.ToString() + "/" + hours.ToString() + "/" + firstevent + "/" + timeZoneOffset.ToString() + "/" + aggregateFunction.ToString();

                    belmemex.util.webAPIInterfaces WAI = new belmemex.util.webAPIInterfaces();
                    var retString = WAI.runAPICall(ref apiContext, method, json);

                    ts = Newtonsoft.Json.JsonConvert.DeserializeObject<ProcessLayerDef.TimeSeries.TimeSeries>(retString);

                }
                else
                {
                    // Passing true makes the local query look up the UUID as a segment.
                    ts = getNewerSeriesByHours_local(UUID, belmemexMlocTypeId, belmemexAsSectId, days, hours, testTypeID, firstevent, timeZoneOffset, aggregateFunction, true);
                }
            }
            catch (Exception)
            {
                throw;
            }

            return ts;
        }

        /// <summary>
        /// Web-service calls reuse the same path layout as the by-hours endpoints, with fixed
        /// values in the hours and first-event positions.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getRecentSeriesByDays(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int testTypeID, int days, int timeZoneOffset, int aggregateFunction)
        {
            ProcessLayerDef.TimeSeries.TimeSeries ts = new ProcessLayerDef.TimeSeries.TimeSeries();

            try
            {
                if (apiContext.connectToken.isWebServices)
                {
                    int method = 1;

                    // The hours position is always 1 and the first-event position always NA, so
                    // the URL has the same nine segments as the by-hours requests.
                    String json = "api/timeseries/recentseriesbydays/asset/" + UUID + "/" + belmemexMlocTypeId.ToString() + "/" + belmemexAsSectId.ToString() + "/" + testTypeID.ToString() + "/" + days.ToString() + "/" + 1.ToString() + "/NA/" + timeZoneOffset.ToString() + "/" + aggregateFunction.ToString();

                    belmemex.util.webAPIInterfaces WAI = new belmemex.util.webAPIInterfaces();
                    var retString = WAI.runAPICall(ref apiContext, method, json);

                    ts = Newtonsoft.Json.JsonConvert.DeserializeObject<ProcessLayerDef.TimeSeries.TimeSeries>(retString);
                }
                else
                {
                    // Here testTypeID follows days, matching the parameter order of
                    // getRecentSeriesByDays_local as it is called.
                    ts = getRecentSeriesByDays_local(UUID, belmemexMlocTypeId, belmemexAsSectId, days, testTypeID, timeZoneOffset, aggregateFunction, false);
                }
            }
            catch (Exception)
            {
                throw;
            }

            return ts;
        }
        #endregion

        #endregion


    }
}
