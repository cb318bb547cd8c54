/*
 * Builds TimeSeries results for the "newer series by days" and "recent series by weeks" queries.
 * Each public method checks apiContext.connectToken.isWebServices. When it is set, the method
 * builds a slash-separated REST path, runs it through webAPIInterfaces.runAPICall and deserializes
 * the JSON reply into a TimeSeries. Otherwise it calls a local method, such as
 * getNewerSeriesByDays_local. That method reads a DataSet from apiContext, fills gaps via
 * setGapsInDataSetDays, re-keys each row by short date, and stores the rows as Base64-encoded XML
 * in ts.data. Exceptions are rethrown unchanged.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Newtonsoft.Json;
using ProcessLayerDef.TimeSeries;
using belmemex.util;
using System.IO;
using System.Dynamic;
using Microsoft.CSharp.RuntimeBinder;

namespace belmemex.processlayer.timeseries
{
    public partial class TimeSeries_interface
    {
        public TimeSeries getNewerSeriesByDays_local(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int days, int testTypeID, string firstEvent, int timeZoneOffset, int aggregateFunction, bool isSegment)
        {
            TimeSeries ts = new TimeSeries();
            try
            {
                ts.UUID = UUID;
                ts.type = TimeSeriesType.NEWER_SERIES_BY_DAYS;
                ts.belmemexMlocTypeId = belmemexMlocTypeId;
                ts.belmemexAsSectId = belmemexAsSectId;
                ts.testTypeId = testTypeID;

                DataSet ds0 = new DataSet(); 

                DataSet tsDS = new DataSet();
                // The table name and column names become the XML element names in ts.data.
                // interval holds the short date, and og_interval holds the interval text as it was
                // received.
                DataTable dt0 = new DataTable("q_belmemex_time_series_data");
                dt0.Columns.Add("interval");
                dt0.Columns.Add("Value");
                dt0.Columns.Add("og_interval");
                tsDS.Tables.Add(dt0);


                ts.data = "";
                string _webSvcError = "";

                // Only the position of UUID changes with isSegment: first argument for a segment,
                // second for an asset, with "" in the other slot.
                if (isSegment == true)
                {
                    ds0 = apiContext.getNewerSeriesByDays("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), belmemexMlocTypeId.ToString(), days, firstEvent, aggregateFunction, timeZoneOffset.ToString(), false, ref _webSvcError);
                }
                else
                {
                    ds0 = apiContext.getNewerSeriesByDays(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), belmemexMlocTypeId.ToString(), days, firstEvent, aggregateFunction, timeZoneOffset.ToString(), false, ref _webSvcError);
                }

                // Only the first table of the gap-filled DataSet is read below.
                DataSet ds = setGapsInDataSetDays(ds0, days);


                int c4 = 0;
                foreach (DataRow row in ds.Tables[0].Rows)
                {
                    DateTime dtime;
                    // If parsing fails, dtime stays DateTime.MinValue, so the short date comes
                    // from that value. og_interval still keeps the original string.
                    DateTime.TryParse(row["interval"].ToString(), out dtime);

                    // ToShortDateString follows the current culture, so the text in interval
                    // depends on the host's culture settings.
                    String mydate = dtime.ToShortDateString();
                    tsDS.Tables["q_belmemex_time_series_data"].Rows.Add(mydate, row["Value"], row["interval"]);
                    c4 = c4 + 1;

                }

                StringWriter sw = new StringWriter();
                // IgnoreSchema writes only the row elements, with no inline XSD.
                tsDS.WriteXml(sw, XmlWriteMode.IgnoreSchema);
                string ddd = sw.ToString();

                ts.data = Base64Encode(ddd);


            }
            catch (Exception myerror)
            {
                // A bare throw rethrows the exception and keeps its original stack trace.
                throw;
            }

            return ts;

        }
        public TimeSeries getNewerSeriesByDaysOnSegment(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int testTypeID, int days, string firstEvent, int timeZoneOffset, int aggregateFunction)
        {
            TimeSeries ts;
            try
            {
                ts = new TimeSeries();
                if (apiContext.connectToken.isWebServices)
                {
                    // A null firstEvent becomes "NA", so the URL path never has an empty segment
                    // there.
                    if (firstEvent == null)
                    {
                        firstEvent = "NA";
                    }

                    // A 19-character value with a 'T', such as yyyy-MM-ddTHH:mm:ss, is compacted.
                    // Removing indices 4, 6, 11 and 13 in turn gives yyyyMMddTHHmmss, with no
                    // dashes or colons in the path.
                    if ((bool)(firstEvent.Contains('T') && (firstEvent.Length == 19)))
                    {
                        firstEvent = firstEvent.Remove(4, 1);
                        firstEvent = firstEvent.Remove(6, 1);
                        firstEvent = firstEvent.Remove(11, 1);
                        firstEvent = firstEvent.Remove(13, 1);
                    }

                    Int32 reqType = 1;
                    // The path puts testTypeID before days and sends a literal 1 after days. The
                    // weeks call sends "0" in that slot.
                    string ApiCall = "api/timeseries/newerseriesbydays/segment/" + UUID + '/' + belmemexMlocTypeId + '/' + belmemexAsSectId + '/' + testTypeID + '/' + days + '/'
                                + 1 + '/' + firstEvent + '/' + timeZoneOffset + '/' + aggregateFunction;
                    webAPIInterfaces myapi = new webAPIInterfaces();
                    var myResults = myapi.runAPICall(ref apiContext, reqType, ApiCall);

                    ts = JsonConvert.DeserializeObject<TimeSeries>(myResults);

                }
                else
                {
                    // The local call takes days before testTypeID, unlike the URL order. It passes
                    // true so that UUID is sent as the segment argument.
                    ts = getNewerSeriesByDays_local(UUID, belmemexMlocTypeId, belmemexAsSectId, days, testTypeID, firstEvent, timeZoneOffset, aggregateFunction, true);
                }

            }
            catch (Exception myerror)
            {
                throw;
            }

            return ts;
        }
        public TimeSeries getRecentSeriesByWeeks(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int testTypeID, int weeks, int timeZoneOffset, int aggregateFunction)
        {
            TimeSeries ts;
            try
            {
                ts = new TimeSeries();
                if (apiContext.connectToken.isWebServices)
                {
                    
                    Int32 reqType = 1;
                    // There is no first-event parameter, so the path sends a fixed "0" and "NA" in
                    // the slots the days call uses for 1 and firstEvent.
                    string ApiCall = "api/timeseries/recentseriesbyweeks/asset/" + UUID + '/' + belmemexMlocTypeId + '/' + belmemexAsSectId + '/' + testTypeID + '/' + weeks + '/'
                                + "0" + '/' + "NA" + '/' + timeZoneOffset + '/' + aggregateFunction;
                    webAPIInterfaces myapi = new webAPIInterfaces();
                    var myResults = myapi.runAPICall(ref apiContext, reqType, ApiCall);

                    ts = JsonConvert.DeserializeObject<TimeSeries>(myResults);
                }
                else
                {
                    // The last argument here is false, while the segment days method passes true.
                    ts = getRecentSeriesByWeeks_local(UUID, belmemexMlocTypeId, belmemexAsSectId, weeks, testTypeID, timeZoneOffset, aggregateFunction, false);

                }

            }
            catch (Exception myerror)
            {
                throw;
            }

            return ts;
        }

    }
}
