using System;
using System.Data;
using System.IO;

using Newtonsoft.Json;

using ProcessLayerDef.Security;
using ProcessLayerDef.TimeSeries;
using belmemex.util;
using System.Runtime.InteropServices.WindowsRuntime;
using System.Data.SqlClient;

namespace belmemex.processlayer.timeseries
{
    public partial class TimeSeries_interface
    {
        #region Public Functions

        /// <summary>
        /// Get the most recent time series for the asset specified on the segment specified
        /// </summary>
        /// <param name="UUID">The UUID of the asset</param>
        /// <param name="belmemexMlocTypeId">The asset type</param>
        /// <param name="belmemexAsSectId">The segment number</param>
        /// <param name="testTypeID">The test type</param>
        /// <param name="days">The number of days summarized</param>
        /// <param name="hours">The number of hours per interval</param>
        /// <param name="timeZoneOffset">The time zone offset</param>
        /// <param name="aggregateFunction">The aggregate drawing function</param>
        /// <returns>The resulting time series object</returns>
        public TimeSeries getRecentSeriesByHoursOnSegment(String UUID, Int32 belmemexMlocTypeId,
            Int32 belmemexAsSectId, Int32 testTypeID, 
            Int32 days, Int32 hours, Int32 timeZoneOffset, Int32 aggregateFunction)
        {
            // This initial object is returned only if the branch below assigns nothing; both paths
            // overwrite it.
            TimeSeries rt = new ProcessLayerDef.TimeSeries.TimeSeries();

            // Every exception is rethrown unchanged, keeping the original stack trace; no partial
            // result is returned.
            try
            {
                // check for webservices, if so, then ...
                if (((dynamic)apiContext).connectToken.isWebServices)
                {
                    // Action type 1 selects a GET request in runAPICall.
                    int actionType = 1; // get action

                    // Segments in the URL are joined without escaping, so a UUID containing '/' or
                    // other reserved characters changes the route. The literal NA fills a route
                    // slot that the previous-series routes use for lastevent.
                    String URL = "api/timeseries/recentseriesbyhours/segment/" + UUID +
                                                            "/" + belmemexMlocTypeId.ToString() +
                                                            "/" + belmemexAsSectId.ToString() +
                                                            "/" + testTypeID.ToString() +
                                                            "/" + days.ToString() +
                                                            "/" + hours.ToString() +
                                                            "/NA" +
                                                            "/" + timeZoneOffset.ToString() +
                                                            "/" + aggregateFunction.ToString();

                    webAPIInterfaces wAPI = new webAPIInterfaces();
                    // apiContext is passed by ref, so the call may replace the context used by
                    // later requests on this instance.
                    String response = wAPI.runAPICall(ref apiContext, actionType, URL);
                    // The web service is expected to return JSON matching TimeSeries; an empty
                    // response yields null rather than an exception.
                    rt = JsonConvert.DeserializeObject<TimeSeries>(response);
                }
                else
                {
                    // get it locally
                    rt = getRecentSeriesByHours_local(UUID, belmemexMlocTypeId, belmemexAsSectId, 
                                        days, hours, testTypeID, timeZoneOffset, aggregateFunction, true);
                }
            }
            catch (Exception e)
            {
                // rethrow
                throw;
            }

            return rt;
        }

        /// <summary>
        /// Gets the time series files  previous to a set of dates based on the most recent specified
        /// </summary>
        /// <param name="UUID">The UUID of the locaton for the time series</param>
        /// <param name="belmemexMlocTypeId">The asset type</param>
        /// <param name="belmemexAsSectId">The segment number</param>
        /// <param name="days">The number of days between the last reading and the new starting date</param>
        /// <param name="hours">The number of hours per interval</param>
        /// <param name="lastevent">The last event to get the previous dates</param>
        /// <param name="timeZoneOffset">The time zone offset to get the interals correct</param>
        /// <param name="aggregateFunction">The function to aggregate the intervals</param>
        /// <returns>The TimeSeries intervals</returns>
        public TimeSeries getPreviousSeriesByHours(String UUID, Int32 belmemexMlocTypeId,
            Int32 belmemexAsSectId, Int32 days, Int32 hours, String lastevent, Int32 timeZoneOffset, Int32 aggregateFunction)
        {
            TimeSeries rt = new ProcessLayerDef.TimeSeries.TimeSeries();

            try
            {
                // check for webservices, if so, then ...
                if (((dynamic)apiContext).connectToken.isWebServices)
                {
                    int actionType = 1; // get action

                    String URL = "api/timeseries/previousseriesbyhours/asset/" + UUID +
                                                            "/" + belmemexMlocTypeId.ToString() +
                                                            "/" + belmemexAsSectId.ToString() + "/13" +
                                                            "/" + days.ToString() +
                                                            "/" + hours.ToString() +
                                                            "/" + urlEventDate(lastevent) +
                                                            "/" + timeZoneOffset.ToString() +
                                                            "/" + aggregateFunction.ToString();

                    webAPIInterfaces wAPI = new webAPIInterfaces();
                    String response = wAPI.runAPICall(ref apiContext, actionType, URL);
                    rt = JsonConvert.DeserializeObject<TimeSeries>(response);
                }
                else
                {
                    // get it locally
                    rt = getPreviousSeriesByHours_local(UUID, belmemexMlocTypeId, belmemexAsSectId, 
                                            days, hours, lastevent, timeZoneOffset, aggregateFunction);
                }
            }
            catch (Exception e)
            {
                // rethrow
                throw;
            }

            return rt;

        }

        /// <summary>
        /// Gets the time series files  previous to a set of dates based on the most recent specified
        /// </summary>
        /// <param name="UUID">The UUID of the locaton for the time series</param>
        /// <param name="belmemexMlocTypeId">The asset type</param>
        /// <param name="belmemexAsSectId">The segment number</param>
        /// <param name="days">The number of days between the last reading and the new starting date</param>
        /// <param name="hours">The number of hours per interval</param>
        /// <param name="lastevent">The last event to get the previous dates</param>
        /// <param name="timeZoneOffset">The time zone offset to get the interals correct</param>
        /// <param name="aggregateFunction">The function to aggregate the intervals</param>
        /// <returns>The TimeSeries intervals</returns>
        public TimeSeries getPreviousSeriesByHours_local(String UUID, Int32 belmemexMlocTypeId,
                    Int32 belmemexAsSectId, Int32 days, Int32 hours, String lastevent, 
                    Int32 timeZoneOffset, Int32 aggregateFunction)
        {
            TimeSeries tts = new TimeSeries();

            try
            {
                // set the informational pieces that
                // don't change
                tts.UUID = UUID;
                tts.type = TimeSeriesType.TimeSeriesSummaryByDateInterval;
                // The mloc type and section used in the query are reported on the output.
                tts.belmemexMlocTypeId = belmemexMlocTypeId;
                tts.belmemexAsSectId = belmemexAsSectId;
                // The test type is fixed to 13 here and in the query below; the caller has no way
                // to choose another in this path.
                tts.testTypeId = 13; // Gain

                DataSet tds = new DataSet();
                // tds holds the raw query result and rds the reshaped copy that is serialized;
                // only rds reaches the output.
                DataSet rds = new DataSet();

                // create a table we'll use for our data
                DataTable dt = new DataTable("q_belmemex_time_series_data");
                // Column order must match the object array added per row below: interval, Value,
                // og_interval.
                dt.Columns.Add("interval");
                dt.Columns.Add("Value");
                dt.Columns.Add("og_interval");
                rds.Tables.Add(dt);

                // set the data to nothing
                tts.data = "";

                // Passed by ref to the data layer, which may set it; its value is not used
                // afterwards.
                string connectToken = "";

                // run the command
                tds = ((dynamic)apiContext).getPreviousSeriesByHours(UUID, "", belmemexAsSectId.ToString(),
                    "13", belmemexMlocTypeId.ToString(),
                    days, hours, lastevent,
                    aggregateFunction, timeZoneOffset.ToString(), false, ref connectToken);

                // parse the dates and create our output table
                Int32 ii = 0;
                // tds.Tables[0] must exist, so the data layer has to return at least one table
                // even when there are no intervals; an empty table yields an XML document with no
                // rows rather than an error.
                foreach (DataRow dr in tds.Tables[0].Rows)
                {
                    // use the shortTime
                    DateTime dtx;
                    // The result of TryParse is ignored, so an interval that does not parse
                    // becomes DateTime.MinValue and its short time string is written instead of a
                    // failure being raised.
                    DateTime.TryParse(dr["interval"].ToString(), out dtx);
                    // Only the time of day is kept for display, so intervals on different days at
                    // the same hour get the same label; og_interval keeps the untouched value so
                    // callers can still tell them apart.
                    string dts = dtx.ToShortTimeString();

                    // add the row to our data set
                    rds.Tables[0].Rows.Add(new object[] { dts, dr["Value"], dr["interval"] });
                    // ii counts the copied rows but is not read afterwards.
                    ii++;
                }


                // get the serialized data string
                StringWriter writer = new StringWriter();
                // IgnoreSchema writes the rows without an inline schema, so every column comes
                // back as text when the XML is read, whatever type the source column had.
                rds.WriteXml(writer, System.Data.XmlWriteMode.IgnoreSchema);
                String xml = writer.ToString();



                // put the data into the output object
                tts.data = Base64Encode(xml);

                // return the result
                return tts;
            }
            catch (Exception ex)
            {
                // rethrow
                throw;
            }

        }

        #endregion

        #region Per Segment Calls
        /// <summary>
        /// Gets the time series files  previous to a set of dates based on the most recent specified
        /// </summary>
        /// <param name="UUID">The UUID of the locaton for the time series</param>
        /// <param name="belmemexMlocTypeId">The asset type</param>
        /// <param name="belmemexAsSectId">The segment number</param>
        /// <param name="days">The number of days between the last reading and the new starting date</param>
        /// <param name="hours">The number of hours per interval</param>
        /// <param name="lastevent">The last event to get the previous dates</param>
        /// <param name="timeZoneOffset">The time zone offset to get the interals correct</param>
        /// <param name="aggregateFunction">The function to aggregate the intervals</param>
        /// <returns>The TimeSeries intervals</returns>
        public TimeSeries getPreviousSeriesByHoursOnSegment(String UUID, Int32 belmemexMlocTypeId,
    Int32 belmemexAsSectId, Int32 days, Int32 hours, String lastevent, Int32 timeZoneOffset, Int32 aggregateFunction)
        {
            // Replaced by either the web service result or the local result before return.
            TimeSeries rt = new ProcessLayerDef.TimeSeries.TimeSeries();

            try
            {
                // check for webservices, if so, then ...
                if (((dynamic)apiContext).connectToken.isWebServices)
                {
                    int actionType = 1; // get action

                    String URL = "api/timeseries/previousseriesbyhours/segment/" + UUID +
                                                            "/" + belmemexMlocTypeId.ToString() +
                                                            "/" + belmemexAsSectId.ToString() + "/13" +
                                                            "/" + days.ToString() +
                                                            "/" + hours.ToString() +
                                                            "/" + urlEventDate(lastevent) +
                                                            "/" + timeZoneOffset.ToString() +
                                                            "/" + aggregateFunction.ToString();

                    webAPIInterfaces wAPI = new webAPIInterfaces();
                    // Any transport or status failure surfaces as whatever runAPICall throws, then
                    // is rethrown unchanged by the catch below.
                    String response = wAPI.runAPICall(ref apiContext, actionType, URL);
                    rt = JsonConvert.DeserializeObject<TimeSeries>(response);
                }
                else
                {
                    // get it locally
                    rt = getPreviousSeriesByHoursOnSegment_local(UUID, belmemexMlocTypeId, belmemexAsSectId,
                                            days, hours, lastevent, timeZoneOffset, aggregateFunction);
                }
            }
            catch (Exception e)
            {
                // rethrow
                throw;
            }

            return rt;

        }

        /// <summary>
        /// Gets the time series files  previous to a set of dates based on the most recent specified
        /// </summary>
        /// <param name="UUID">The UUID of the locaton for the time series</param>
        /// <param name="belmemexMlocTypeId">The asset type</param>
        /// <param name="belmemexAsSectId">The segment number</param>
        /// <param name="days">The number of days between the last reading and the new starting date</param>
        /// <param name="hours">The number of hours per interval</param>
        /// <param name="lastevent">The last event to get the previous dates</param>
        /// <param name="timeZoneOffset">The time zone offset to get the interals correct</param>
        /// <param name="aggregateFunction">The function to aggregate the intervals</param>
        /// <returns>The TimeSeries intervals</returns>
        public TimeSeries getPreviousSeriesByHoursOnSegment_local(String UUID, Int32 belmemexMlocTypeId,
                    Int32 belmemexAsSectId, Int32 days, Int32 hours, String lastevent,
                    Int32 timeZoneOffset, Int32 aggregateFunction)
        {
            TimeSeries tts = new TimeSeries();

            try
            {
                // set the informational pieces that
                // don't change
                tts.UUID = UUID;
                // The segment variant reports raw data while the asset variant reports a summary
                // by date interval, although both call the same data layer method.
                tts.type = TimeSeriesType.TimeSeriesRaw;
                tts.belmemexMlocTypeId = belmemexMlocTypeId;
                tts.belmemexAsSectId = belmemexAsSectId;
                tts.testTypeId = 13; // Gain

                DataSet tds = new DataSet();

                // set the data to nothing
                tts.data = "";

                string connectToken = "";

                // run the command
                tds = ((dynamic)apiContext).getPreviousSeriesByHours("", UUID, belmemexAsSectId.ToString(),
                    "13", belmemexMlocTypeId.ToString(),
                    days, hours, lastevent,
                    aggregateFunction, timeZoneOffset.ToString(), false, ref connectToken);

                // get the serialized data string
                StringWriter writer = new StringWriter();
                // The data layer's DataSet is serialized as returned, so table and column names in
                // the XML are whatever it produced, unlike the asset call which renames them into
                // q_belmemex_time_series_data.
                tds.WriteXml(writer, System.Data.XmlWriteMode.IgnoreSchema);
                String xml = writer.ToString();



                // put the data into the output object
                tts.data = Base64Encode(xml);

                // return the result
                return tts;
            }
            catch (Exception ex)
            {
                // rethrow
                throw;
            }

        }

        #endregion
    }
}
