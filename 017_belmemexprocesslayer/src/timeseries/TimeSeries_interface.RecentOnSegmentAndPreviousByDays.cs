/*
 * Fetches time series of recent, previous or newer readings, counted in days, for an asset or a
 * segment identified by UUID, and returns each as a TimeSeries object. Each public method checks
 * apiContext.connectToken.isWebServices and then takes one of two paths. When it is set, the
 * method builds a REST path, runs it through webAPIInterfaces and deserializes the JSON reply.
 * Otherwise it calls a matching _local method that queries apiContext directly. The two
 * previous-series _local methods write the returned DataSet as XML and pass it through
 * Base64Encode into TimeSeries.data, so callers get the same shape of result on either path.
 */
namespace belmemex.processlayer.timeseries
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.IO;
    using System.Linq;

    using ProcessLayerDef;
    using ProcessLayerDef.TimeSeries;
    
    using Newtonsoft.Json;

    using belmemex.util;

    public partial class TimeSeries_interface
    {

        /// <summary>
        /// Gets the recent series for a segment; every argument is an int, so it is written into
        /// the web path unchanged.
        /// </summary>
        public TimeSeries getRecentSeriesByDaysOnSegment(string UUID,
                                                        int belmemexMlocTypeId,
                                                        int belmemexAsSectId,
                                                        int testTypeID, 
                                                        int days,
                                                        int timeZoneOffset,
                                                        int aggregateFunction)
        {
            var rtnData = new TimeSeries();
            try
            {
                rtnData = new TimeSeries();
                // The apiContext field is the state every method here shares: its connection token
                // picks the path, and it is the object that runs the local queries.
                if (apiContext.connectToken.isWebServices)
                {
                    int p_count = 1;
                    // The {1} placeholder interpolates the literal 1, and "NA" fills the event
                    // slot because a recent series has no anchor event.
                    string p1 = $"api/timeseries/recentseriesbydays/segment/{UUID}/{belmemexMlocTypeId}/{belmemexAsSectId}/{testTypeID}/{days}/{1}/NA/{timeZoneOffset}/{aggregateFunction}";
                    webAPIInterfaces wapi = new webAPIInterfaces();
                    // apiContext is passed by ref, so the call can replace the context that later
                    // calls on this instance will use.
                    String jsonData =  wapi.runAPICall(ref apiContext, p_count, p1);
                    rtnData = JsonConvert.DeserializeObject<TimeSeries>(jsonData);
                }
                else
                {
                    // The local path ends with the flag true, while getNewerSeriesByDays passes
                    // false to the same kind of call.
                    rtnData = getRecentSeriesByDays_local(UUID,
                        belmemexMlocTypeId, 
                        belmemexAsSectId,
                        days,
                        testTypeID,
                        timeZoneOffset,
                        aggregateFunction,
                        true);
                }
            }
            catch (Exception)
            {
                // A bare throw rethrows the original exception with its stack trace intact, so
                // callers see the failure exactly as raised.
                throw;
            }
            return rtnData;
        }

        /// <summary>
        /// Gets the series before lastEvent for an asset; the test type segment of the path is
        /// fixed at 13, and there is no test type parameter.
        /// </summary>
        public TimeSeries getPreviousSeriesByDays(string UUID, 
                                                    string belmemexMlocTypeId, 
                                                    string belmemexAsSectId, 
                                                    int days,
                                                    string lastEvent,
                                                    string timeZoneOffset,
                                                    string aggregateFunction)
        {
            var rtnData = new TimeSeries();
            try
            {
                rtnData = new TimeSeries();
                if (apiContext.connectToken.isWebServices)
                {
                    int p_count = 1;
                    // lastEvent goes through urlEventDate before it is placed in the path, while
                    // timeZoneOffset and aggregateFunction are inserted as the caller's strings.
                    string p1 = $"api/timeseries/previousseriesbydays/asset/{UUID}/{belmemexMlocTypeId}/{belmemexAsSectId}/13/{days}/1/{urlEventDate(lastEvent)}/{timeZoneOffset}/{aggregateFunction}";
                    webAPIInterfaces wapi = new webAPIInterfaces();
                    String jsonData = wapi.runAPICall(ref apiContext, p_count, p1);
                    rtnData = JsonConvert.DeserializeObject<TimeSeries>(jsonData);
                }
                else
                {
                    rtnData = getPreviousSeriesByDays_local(UUID,
                        belmemexMlocTypeId,
                        belmemexAsSectId,
                        days,
                        lastEvent,
                        timeZoneOffset,
                        aggregateFunction);
                }
            }
            catch (Exception)
            {
                throw;
            }
            return rtnData;
        }

        /// <summary>
        /// Builds an asset series from apiContext, reformatting each row's interval to a short date
        /// and keeping the raw value in og_interval.
        /// </summary>
        public TimeSeries getPreviousSeriesByDays_local(string UUID, 
                                                        string belmemexMlocTypeId, 
                                                        string belmemexAsSectId, 
                                                        int days,
                                                        string lastEvent,
                                                        string timeZoneOffset,
                                                        string aggregateFunction)
        {
            var rtnData = new TimeSeries();
            try
            {
                rtnData.UUID = UUID;
                rtnData.type = TimeSeriesType.AssetSeries;
                // Both ids are set to 0 on the result, whatever values the caller passed, and
                // testTypeId is fixed at 13 to match the query below.
                rtnData.belmemexMlocTypeId = 0;
                rtnData.belmemexAsSectId = 0;
                rtnData.testTypeId = 13;

                DataSet ds = new DataSet();
                DataSet dsAddDate = new DataSet();
                // The table has three untyped string columns, filled in the order interval, Value,
                // og_interval by the row loop below.
                DataTable x = new DataTable("q_belmemex_time_series_data");

                x.Columns.Add("interval");
                x.Columns.Add("Value");
                x.Columns.Add("og_interval");
                dsAddDate.Tables.Add(x);
                rtnData.data = "";
                
                string env = "";
                // For an asset query UUID goes first and the second id is empty; the segment
                // version swaps these two positions.
                ds = apiContext.getPreviousSeriesByDays(
                    UUID,
                    "",
                    belmemexAsSectId,
                    "13",
                    belmemexMlocTypeId,
                    days, 
                    lastEvent,
                    Convert.ToInt32(aggregateFunction),
                    timeZoneOffset,
                    false,
                    ref env);
                var count = 0;
                DateTime inputDateTime;
                foreach (DataRow s in ds.Tables[0].Rows)
                {
                    // If the interval text does not parse, TryParse leaves inputDateTime at
                    // DateTime.MinValue, so that row gets the short date of the minimum value
                    // instead of failing.
                    DateTime.TryParse(s["interval"].ToString(), out inputDateTime);
                    // ToShortDateString uses the current culture, so the date text in the output
                    // depends on the machine's regional settings.
                    string d = inputDateTime.ToShortDateString();
                    // Each source row becomes one row: the short date, the value copied as is, and
                    // the original interval text for callers that need the full timestamp.
                    dsAddDate.Tables[0].Rows.Add(new object[] { d, s["Value"], s["interval"] });
                    ++count;
                }

                StringWriter stw = new StringWriter();
                // IgnoreSchema writes only the rows, so the text in strCSV is XML data without an
                // inline schema, not comma-separated values.
                dsAddDate.WriteXml(stw, XmlWriteMode.IgnoreSchema);
                string strCSV = stw.ToString();
                rtnData.data = Base64Encode(strCSV);

            }
            catch (Exception)
            {
                throw;
            }
            return rtnData;
        }

        /// <summary>
        /// Here days is a string, unlike the asset version, and is sent into the web path without
        /// conversion.
        /// </summary>
        public TimeSeries getPreviousSeriesByDaysOnSegment(string UUID,
            string belmemexMlocTypeId,
            string belmemexAsSectId,
            string days,
            string lastEvent,
            string timeZoneOffset,
            string aggregateFunction)
        {
            var rtnData = new TimeSeries();
            try
            {
                rtnData = new TimeSeries();
                if (apiContext.connectToken.isWebServices)
                {
                    int p_count = 1;
                    string p1 = $"api/timeseries/previousseriesbydays/segment/{UUID}/{belmemexMlocTypeId}/{belmemexAsSectId}/13/{days}/1/{urlEventDate(lastEvent)}/{timeZoneOffset}/{aggregateFunction}";
                    webAPIInterfaces wapi = new webAPIInterfaces();
                    String jsonData = wapi.runAPICall(ref apiContext, p_count, p1);
                    rtnData = JsonConvert.DeserializeObject<TimeSeries>(jsonData);
                }
                else
                {
                    rtnData = getPreviousSeriesByDaysOnSegment_local(UUID,
                        belmemexMlocTypeId,
                        belmemexAsSectId,
                        days,
                        lastEvent,
                        timeZoneOffset,
                        aggregateFunction);
                }
            }
            catch (Exception)
            {
                throw;
            }
            return rtnData;
        }

        /// <summary>
        /// Builds a segment series like the asset version but writes the DataSet from apiContext as
        /// returned, with no date reformatting or extra columns.
        /// </summary>
        public TimeSeries getPreviousSeriesByDaysOnSegment_local(string UUID,
                                                                    string belmemexMlocTypeId,
                                                                    string belmemexAsSectId,
                                                                    string days,
                                                                    string lastEvent,
                                                                    string timeZoneOffset,
                                                                    string aggregateFunction)
        {
            var rtnData = new TimeSeries();
            try
            {
                rtnData.UUID = UUID;
                rtnData.type = TimeSeriesType.Segment;
                rtnData.belmemexMlocTypeId = 0;
                rtnData.belmemexAsSectId = 0;
                rtnData.testTypeId = 13;

                DataSet ds = new DataSet();
                rtnData.data = "";

                string env = "";
                // The segment UUID goes in the second position with the first left empty, which is
                // the reverse of the asset call.
                ds = apiContext.getPreviousSeriesByDays(
                    "",
                    UUID,
                    belmemexAsSectId,
                    "13",
                    belmemexMlocTypeId,
                    Convert.ToInt32(days),
                    lastEvent,
                    Convert.ToInt32(aggregateFunction),
                    timeZoneOffset,
                    false,
                    ref env);
                StringWriter stw = new StringWriter();
                // The XML uses the table and column names from the returned DataSet, so it can
                // differ in layout from the asset output.
                ds.WriteXml(stw, XmlWriteMode.IgnoreSchema);
                string strCSV = stw.ToString();
                rtnData.data = Base64Encode(strCSV);

            }
            catch (Exception)
            {
                throw;
            }
            return rtnData;
        }

        //getNewerSeriesByDays
        public TimeSeries getNewerSeriesByDays(string UUID,
                                                int belmemexMlocTypeId,
                                                int belmemexAsSectId,
                                                int testTypeID,
                                                int days, 
                                                string firstEvent,
                                                int timeZoneOffset,
                                                int aggregateFunction)
        {
            // Gets the series after firstEvent for an asset; only the web path normalises
            // firstEvent, and the local path receives it as given.
            var rtnData = new TimeSeries();
            try
            {
                rtnData = new TimeSeries();
                if (apiContext.connectToken.isWebServices)
                {
                    if (firstEvent == null)
                    {
                        // A null firstEvent becomes "NA" so the path still has a value in that
                        // slot; this happens only on the web path.
                        firstEvent = "NA";
                    }
                    // Strips separators from a 19-character stamp laid out as YYYY-MM-DDTHH:MM:SS,
                    // for example, giving YYYYMMDDTHHMMSS. The check looks only for a T and the
                    // length, so other layouts of that length lose characters at the same
                    // positions.
                    if (firstEvent.Contains("T") && firstEvent.Length == 19)
                    {
                        // After the first dash at index 4 is removed, the second dash moves to
                        // index 6, and after the T the colons sit at 11 and then 13. Each index
                        // depends on the removals before it, so the order of these four calls
                        // matters.
                        firstEvent = firstEvent.Remove(4, 1);
                        firstEvent = firstEvent.Remove(6, 1);
                        firstEvent = firstEvent.Remove(11, 1);
                        firstEvent = firstEvent.Remove(13, 1);
                    }
                    int p_count = 1;
                    string p1 = $"api/timeseries/newerseriesbydays/asset/{UUID}/{belmemexMlocTypeId}/{belmemexAsSectId}/{testTypeID}/{days}/{1}/{firstEvent}/{timeZoneOffset}/{aggregateFunction}";
                    webAPIInterfaces wapi = new webAPIInterfaces();
                    String jsonData = wapi.runAPICall(ref apiContext, p_count, p1);
                    rtnData = JsonConvert.DeserializeObject<TimeSeries>(jsonData);
                }
                else
                {
                    // The local call gets firstEvent unchanged, so it may be null or still contain
                    // its separators.
                    rtnData = getNewerSeriesByDays_local(UUID,
                        belmemexMlocTypeId,
                        belmemexAsSectId,
                        days,
                        testTypeID,
                        firstEvent,
                        timeZoneOffset,
                        aggregateFunction,
                        false);
                }
            }
            catch (Exception)
            {
                throw;
            }
            return rtnData;
        }
    }
}
