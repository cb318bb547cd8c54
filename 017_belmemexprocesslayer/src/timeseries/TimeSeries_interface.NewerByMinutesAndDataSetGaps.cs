/*
 * Fetches a recent window of readings for an asset or a segment and returns it as a TimeSeries.
 * When the connection token selects web services, the request goes out as a REST path and the JSON
 * reply is deserialized. Otherwise the data is queried through apiContext. It is then laid onto a
 * regular time grid by setGapsInDataSetMinutes, with -99999 marking empty slots, and written out
 * as schema-less XML that is Base64-encoded into TimeSeries.data. The hour, day and week gap
 * helpers build the same grid with larger steps.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using belmemex.util;
using ProcessLayerDef.TimeSeries;
using Newtonsoft.Json;
using belmemex.util;
using System.Data;
using System.IO;

namespace belmemex.processlayer.timeseries
{
    public partial class TimeSeries_interface
    {
        /// <summary>
        /// Entry point for an asset. The caller gets the same TimeSeries shape whether the data
        /// comes from the web API or from the local query.
        /// </summary>
        public TimeSeries getNewerSeriesByMinutes(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int testTypeID, int hours, int minutes, string firstevent, int timeZoneOffset, int aggregateFunction)
        {
            TimeSeries return_ts;
            try
            {
                return_ts = new TimeSeries();
                // isWebServices decides the route. The web branch only builds a URL, and the local
                // branch does the querying and gap filling itself.
                if (apiContext.connectToken.isWebServices)
                {
                    int webAPI = 1;

                    // A null first event becomes the literal "NA" so the path keeps a segment in
                    // that position. The local branch receives firstevent untouched, null
                    // included.
                    if (firstevent == null)
                    {
                        firstevent = "NA";
                    }
                    // A 19-character ISO timestamp such as "yyyy-MM-ddTHH:mm:ss" loses the
                    // characters at 4, 6, 11 and 13 in turn. Each index is taken after the earlier
                    // removals, so it becomes "yyyyMMddTHHmmss" with no dashes or colons left in
                    // the path segment.
                    if (firstevent.Contains("T") && firstevent.Length == 19)
                    {
                        firstevent = firstevent.Remove(4, 1);
                        firstevent = firstevent.Remove(6, 1);
                        firstevent = firstevent.Remove(11, 1);
                        firstevent = firstevent.Remove(13, 1);
                    }

                    // The segment order here must match the server route: UUID, mloc type,
                    // section, test type, hours, minutes, first event, offset, aggregate.
                    string apiPath = "api/timeseries/newerseriesbyminutes/asset/" + UUID + "/" + belmemexMlocTypeId.ToString() + "/" + belmemexAsSectId.ToString() + "/" + testTypeID.ToString() + "/" + hours.ToString() + "/" + minutes.ToString() + "/" + firstevent + "/" + timeZoneOffset.ToString() + "/" + aggregateFunction.ToString();

                    webAPIInterfaces wap = new webAPIInterfaces();
                    string retVal = wap.runAPICall(ref apiContext, webAPI, apiPath);
                    // The reply body is expected to be a serialized TimeSeries; its data field is
                    // already in the local path's Base64 XML form.
                    return_ts = JsonConvert.DeserializeObject<TimeSeries>(retVal);
                }
                else
                {
                    // The local method takes hours and minutes before testTypeID, so the arguments
                    // are reordered here. A false isSegment makes the UUID be treated as an asset
                    // id.
                    return_ts = getNewerSeriesByMinutes_local(UUID, belmemexMlocTypeId, belmemexAsSectId, hours, minutes, testTypeID, firstevent, timeZoneOffset, aggregateFunction, false);
                }

                return return_ts;
            }
            catch (Exception)
            {
                // Rethrows unchanged, keeping the original stack trace for the caller.
                throw;
            }
           

        }


        /// <summary>
        /// Local worker shared by the asset and segment entry points; isSegment only changes which
        /// query argument receives the UUID. The result's data holds the Base64 text of the grid
        /// XML, or an empty string if an exception escapes before encoding.
        /// </summary>
        public TimeSeries getNewerSeriesByMinutes_local(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int hours, int minutes,
            int testTypeID, string firstevent, int timeZoneOffset, int aggregateFunction, bool isSegment)
        {
            TimeSeries return_ts = new TimeSeries();

            
            try
            {
                // These header fields record the ids passed in.
                return_ts.UUID = UUID;
                return_ts.type = TimeSeriesType.Tag;
                return_ts.belmemexMlocTypeId = belmemexMlocTypeId;
                return_ts.belmemexAsSectId = belmemexAsSectId;
                return_ts.testTypeId = testTypeID;

                // ds_time_interval_data is the output shape: each grid slot becomes one row with a
                // display time, the value, and the full grid timestamp.
                DataSet ds_data = new DataSet();
                DataSet ds_time_interval_data = new DataSet();
                DataTable dtSeriesData = new DataTable("q_belmemex_time_series_data");
                dtSeriesData.Columns.Add("interval");
                dtSeriesData.Columns.Add("Value");
                dtSeriesData.Columns.Add("og_interval");   // due to being sometimes converter to local time zone.
                ds_time_interval_data.Tables.Add(dtSeriesData);
                // Empty data is the default so a partially built series never carries stale
                // content.
                return_ts.data = "";  // Default return data to no data.
                string sql = "";

                // For segments the UUID goes into the second query argument and the first is left
                // empty; for assets it is the other way round. The sql string is passed by
                // reference for the query to fill.
                if (isSegment)
                {
                   ds_data = apiContext.getNewerSeriesByMinutes("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), belmemexMlocTypeId.ToString(), hours, minutes, firstevent, aggregateFunction, timeZoneOffset.ToString(), false, ref sql);
                }
                else
                {
                    ds_data = apiContext.getNewerSeriesByMinutes(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), belmemexMlocTypeId.ToString(), hours, minutes, firstevent, aggregateFunction, timeZoneOffset.ToString(), false, ref sql);
                }

                // Turns the raw query rows into exactly hours*60/minutes evenly spaced rows
                // starting at the first returned interval.
                DataSet ds_return_data = setGapsInDataSetMinutes(ds_data, hours, minutes);

                int x = 0;

                foreach (DataRow dr in ds_return_data.Tables[0].Rows)
                {
                    DateTime dt;
                    // If the grid string does not parse, dt remains DateTime.MinValue, so the
                    // short time shows midnight.
                    DateTime.TryParse(dr["interval"].ToString(), out dt);
                    string time = dt.ToShortTimeString();
                    // Column order matches the table: interval gets the short time, while
                    // og_interval keeps the full grid timestamp string so the date is not lost.
                    ds_time_interval_data.Tables[0].Rows.Add(new object[] { time, dr["Value"], dr["interval"] });
                       
                    x++;
                }
                var stringWriter = new System.IO.StringWriter();

                // IgnoreSchema writes only the rows, so the consumer must know the column names.
                ds_time_interval_data.WriteXml(stringWriter, XmlWriteMode.IgnoreSchema);
                string retS = stringWriter.ToString();
                // The XML is Base64-encoded before being stored in the string field.
                return_ts.data = Base64Encode(retS);
            }
            catch (Exception)
            {
                throw;
            }
            return return_ts;
        }

        /// <summary>
        /// Builds a regular minute grid that starts at the first row's interval. Slots
        /// with no matching row get -99999.
        /// </summary>
        public DataSet setGapsInDataSetMinutes(DataSet dsDataSeries, int hours, int minutes)
        {
            DataSet dsTemp = new DataSet();
            dsTemp.Tables.Add("Return Data");
            dsTemp.Tables["Return Data"].Columns.Add("interval");
            dsTemp.Tables["Return Data"].Columns.Add("Value");


            // With no source rows the grid starts at the current UTC time and every slot gets
            // -99999.
            DateTime currentDate = DateTime.UtcNow;

            // The grid anchors on the first row in whatever order the table holds it; earlier rows
            // lying before that anchor never match a slot.
            if (dsDataSeries.Tables[0].Rows.Count > 0)
            {
                currentDate = DateTime.Parse(dsDataSeries.Tables[0].Rows[0]["interval"].ToString());
            }

            // Integer division truncates. For example, 2 hours at 15 minutes gives 120/15 = 8
            // rows, while 1 hour at 7 minutes gives 60/7 = 8 rows covering 56 minutes. A minutes
            // value of 0 throws DivideByZeroException.
            int numberIntervals = (((hours * 60) / (minutes)));

            int x = 0;
            DataRow[] drs;
            DateTime addDate = new DateTime();
            addDate = currentDate;
            while (x < numberIntervals)
            {
                // A slot matches only when the stored interval string equals addDate.ToString() in
                // the current culture. A source row in another format or with extra seconds counts
                // as a gap.
                drs = dsDataSeries.Tables[0].Select("interval = '" + addDate.ToString() + "'");
                if (drs.Length > 0)
                {
                    dsTemp.Tables["Return Data"].Rows.Add
                            (
                                new object[] { addDate.ToString(), drs[0]["value"] }
                            );
                }
                else
                {
                    // The -99999 sentinel marks a slot with no data so the grid keeps a fixed row
                    // count.
                    dsTemp.Tables["Return Data"].Rows.Add
                            (
                                new object[] { addDate.ToString(), -99999 }
                            );
                }
                // Each step adds the minute width to the previous slot, so the grid stays evenly
                // spaced from the anchor.
                addDate = addDate.AddMinutes(minutes);
                x++;
            }

            return dsTemp;

        }
        /// <summary>
        /// This is the same grid as the minute version, but it steps by whole hours. For example, 7
        /// days at 6 hours gives 28 intervals and 28 rows. An hours value of 0 throws
        /// DivideByZeroException.
        /// </summary>
        public DataSet setGapsInDataSetHours(DataSet dsDataSeries, int days, int hours)
        {
            DataSet dsTemp = new DataSet();
            dsTemp.Tables.Add("Return Data");
            dsTemp.Tables["Return Data"].Columns.Add("interval");
            dsTemp.Tables["Return Data"].Columns.Add("Value");


            DateTime currentDate = DateTime.UtcNow;

            if (dsDataSeries.Tables[0].Rows.Count > 0)
            {
                currentDate = DateTime.Parse(dsDataSeries.Tables[0].Rows[0]["interval"].ToString());
            }

            int numberIntervals = (((days * (24)) / (1 * hours)));

            int x = 0;
            DataRow[] drs;
            DateTime addDate = new DateTime();
            addDate = currentDate;
            while (x < numberIntervals)
            {
                // Matching uses the same culture string comparison as the minute grid, so only
                // exact hour-aligned timestamps fill a slot.
                drs = dsDataSeries.Tables[0].Select("interval = '" + addDate.ToString() + "'");
                if (drs.Length > 0)
                {
                    dsTemp.Tables["Return Data"].Rows.Add
                            (
                                new object[] { addDate.ToString(), drs[0]["value"] }
                            );
                }
                else
                {
                    dsTemp.Tables["Return Data"].Rows.Add
                            (
                                new object[] { addDate.ToString(), -99999 }
                            );
                }
                // Steps by the hour width, for example 6 hours per row.
                addDate = addDate.AddHours(1 * hours);
                x++;
            }

            return dsTemp;

        }
        /// <summary>
        /// This version steps one day at a time and returns days rows from the first row's
        /// date. A days value of 0 or less returns an empty table.
        /// </summary>
        public DataSet setGapsInDataSetDays(DataSet dsDataSeries, int days)
        {
            DataSet dsTemp = new DataSet();
            dsTemp.Tables.Add("Return Data");
            dsTemp.Tables["Return Data"].Columns.Add("interval");
            dsTemp.Tables["Return Data"].Columns.Add("Value");


            DateTime currentDate = DateTime.UtcNow;

            if (dsDataSeries.Tables[0].Rows.Count > 0)
            {
                currentDate = DateTime.Parse(dsDataSeries.Tables[0].Rows[0]["interval"].ToString());
            }

            // Each day is one row, so the row count equals days with no division.
            int numberIntervals = (days);

            int x = 0;
            DataRow[] drs;
            DateTime addDate = new DateTime();
            addDate = currentDate;
            while (x < numberIntervals)
            {
                drs = dsDataSeries.Tables[0].Select("interval = '" + addDate.ToString() + "'");
                if (drs.Length > 0)
                {
                    dsTemp.Tables["Return Data"].Rows.Add
                            (
                                new object[] { addDate.ToString(), drs[0]["value"] }
                            );
                }
                else
                {
                    dsTemp.Tables["Return Data"].Rows.Add
                            (
                                new object[] { addDate.ToString(), -99999 }
                            );
                }
                // Advances exactly one day per slot from the first row's timestamp, keeping its
                // time of day.
                addDate = addDate.AddDays(1 * 1);
                x++;
            }

            return dsTemp;

        }

        /// <summary>
        /// This version steps seven days at a time and returns weeks rows. A weeks value of 0
        /// or less returns an empty table.
        /// </summary>
        public DataSet setGapsInDataSetWeeks(DataSet dsDataSeries, int weeks)
        {
            DataSet dsTemp = new DataSet();
            dsTemp.Tables.Add("Return Data");
            dsTemp.Tables["Return Data"].Columns.Add("interval");
            dsTemp.Tables["Return Data"].Columns.Add("Value");


            DateTime currentDate = DateTime.UtcNow;

            if (dsDataSeries.Tables[0].Rows.Count > 0)
            {
                currentDate = DateTime.Parse(dsDataSeries.Tables[0].Rows[0]["interval"].ToString());
            }

            // The row count equals weeks, one row per seven-day step.
            int numberIntervals = (weeks);

            int x = 0;
            DataRow[] drs;
            DateTime addDate = new DateTime();
            addDate = currentDate;
            while (x < numberIntervals)
            {
                drs = dsDataSeries.Tables[0].Select("interval = '" + addDate.ToString() + "'");
                if (drs.Length > 0)
                {
                    dsTemp.Tables["Return Data"].Rows.Add
                            (
                                new object[] { addDate.ToString(), drs[0]["value"] }
                            );
                }
                else
                {
                    dsTemp.Tables["Return Data"].Rows.Add
                            (
                                new object[] { addDate.ToString(), -99999 }
                            );
                }
                // Adds seven days per slot, so a 4-week request covers 28 days from the anchor.
                addDate = addDate.AddDays(1 * 7);
                x++;
            }

            return dsTemp;

        }

        /// <summary>
        /// Segment counterpart of getNewerSeriesByMinutes. It has the same first-event handling but
        /// uses the segment route and passes isSegment true to the local worker.
        /// </summary>
        public TimeSeries getNewerSeriesByMinutesOnSegment(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int testTypeID, int hours, int minutes, string firstevent, int timeZoneOffset, int aggregateFunction)
        {
            TimeSeries return_ts;
            try
            {
                return_ts = new TimeSeries();
                if (apiContext.connectToken.isWebServices)
                {
                    int webAPI = 1;

                    if (firstevent == null)
                    {
                        firstevent = "NA";
                    }
                    if(firstevent.Contains("T") && firstevent.Length == 19)
                    {
                        firstevent = firstevent.Remove(4, 1);
                        firstevent = firstevent.Remove(6, 1);
                        firstevent = firstevent.Remove(11, 1);
                        firstevent = firstevent.Remove(13, 1);
                    }

                    string apiPath = "api/timeseries/newerseriesbyminutes/segment/" + UUID + "/" + belmemexMlocTypeId.ToString() + "/" + belmemexAsSectId.ToString() + "/" + testTypeID.ToString() + "/" + hours.ToString() + "/" + minutes.ToString() + "/" + firstevent + "/" + timeZoneOffset.ToString() + "/" + aggregateFunction.ToString();

                    webAPIInterfaces wap = new webAPIInterfaces();
                    string retVal = wap.runAPICall(ref apiContext, webAPI, apiPath);
                    return_ts = JsonConvert.DeserializeObject<TimeSeries>(retVal);
                }
                else
                {
                    // True routes the UUID into the segment slot of the local query.
                    return_ts = getNewerSeriesByMinutes_local(UUID, belmemexMlocTypeId, belmemexAsSectId, hours, minutes, testTypeID, firstevent, timeZoneOffset, aggregateFunction, true);
                }

                return return_ts;
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Hour-bucket entry point over a span of days. It uses the same web-or-local split as the
        /// minute methods.
        /// </summary>
        public TimeSeries getRecentSeriesByHours(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int testTypeID, int days, int hours, int timeZoneOffset, int aggregateFunction)
        {
            TimeSeries return_ts;
            try
            {
                return_ts = new TimeSeries();
                if (apiContext.connectToken.isWebServices)
                {
                    int webAPI = 1;


                    // No first event is taken here, so the path carries the literal "NA" in that
                    // position.
                    string apiPath = "api/timeseries/recentseriesbyhours/asset/" + UUID + "/" + belmemexMlocTypeId.ToString() + "/" + belmemexAsSectId.ToString() + "/" + testTypeID.ToString() + "/" + days.ToString() + "/" + hours.ToString() + "/NA/" + timeZoneOffset.ToString() + "/" + aggregateFunction.ToString();
                    webAPIInterfaces wap = new webAPIInterfaces();
                    string retVal = wap.runAPICall(ref apiContext, webAPI, apiPath);
                    return_ts = JsonConvert.DeserializeObject<TimeSeries>(retVal);
                }
                else
                {
                    // The local path again reorders arguments, with days and hours before
                    // testTypeID, and false marks an asset request.
                    return_ts = getRecentSeriesByHours_local(UUID, belmemexMlocTypeId, belmemexAsSectId, days, hours, testTypeID, timeZoneOffset, aggregateFunction, false);
                }

                return return_ts;
            }
            catch (Exception)
            {
                throw;
            }



        }

    }
}
