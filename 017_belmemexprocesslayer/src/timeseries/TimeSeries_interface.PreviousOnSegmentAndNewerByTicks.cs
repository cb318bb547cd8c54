/*
 * Fetches a time series before or after a given event, for an asset or a segment, either from a
 * web API or from apiContext directly. Each public method checks
 * apiContext.connectToken.isWebServices. In web mode it normalises the event timestamp, builds a
 * slash-separated route, calls runAPICall and deserializes the JSON reply into a TimeSeries.
 * Otherwise it passes the request to a _local variant. The local variant queries apiContext,
 * copies the rows into a fixed three-column table, writes that table as schema-less XML and stores
 * the encoded text in ts.data.
 */
using Newtonsoft.Json;
using ProcessLayerDef.TimeSeries;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace belmemex.processlayer.timeseries
{
    public partial class TimeSeries_interface
    {
        //API call for  segment getPreviousSeriesByTicks
        public TimeSeries getPreviousSeriesByTicksOnSegment(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int testTypeID, int hours, int interval, string lastEvent, int timeZoneOffset, int aggregateFunction) // request parameters are "belmemexMlocTypeId,belmemexAsSectId,testTypeID,hours,lastEvent,timeZoneOffset"
        {
            /********** Purpose: To get the previous series on a segment, either through the web API 
            //            or by passing the request onto getPreviousSeriesByTicksOnSegment_local.
            //            The client app configures the way it wants to call the backend services.
			********/
            TimeSeries ts = new TimeSeries();

            try
            {
                // The connection mode comes from the shared apiContext token, so one instance uses
                // the same path for every call.
                if (apiContext.connectToken.isWebServices)
                {
                    // A null event becomes "NA" so the route keeps a value in that position; the
                    // local path below still receives the original null.
                    if (lastEvent == null)
                    {
                        lastEvent = "NA";
                    }
                    else
                    {
                        // Only a 19-character value containing 'T' is trimmed, and any other
                        // string is sent unchanged. The indexes shrink because each Remove shifts
                        // the rest left. For "YYYY-MM-DDThh:mm:ss", removing at 4, 6, 11 and 13
                        // drops both dashes and both colons, giving "YYYYMMDDThhmmss".
                        if (lastEvent.Contains("T") & lastEvent.Length == 19)
                        {
                            // time type string with - and :
                            lastEvent = lastEvent.Remove(4, 1);
                            lastEvent = lastEvent.Remove(6, 1);
                            lastEvent = lastEvent.Remove(11, 1);
                            lastEvent = lastEvent.Remove(13, 1);
                        }
                    }
                    // parm is passed to runAPICall unchanged as its integer argument.
                    int parm = 1;
                    // The order of the route segments must match the server route. Interval and
                    // aggregateFunction are sent only on this web path, because the local call
                    // does not take them.
                    string apiName = "api/timeseries/previousseriesbyticks/segment/" + UUID + "/" + belmemexMlocTypeId + "/" + belmemexAsSectId + "/" + testTypeID + "/" + hours + "/" + interval + "/" + lastEvent + "/" + timeZoneOffset + "/" + aggregateFunction;
                    belmemex.util.webAPIInterfaces webInterface = new belmemex.util.webAPIInterfaces();
                    string ret = webInterface.runAPICall(ref apiContext, (int)parm, apiName);
                    // The web reply is taken as an already-built TimeSeries, so ts.data arrives in
                    // whatever form the server produced.
                    ts = JsonConvert.DeserializeObject<TimeSeries>(ret);
                }
                else //will call getPreviousSeriesByTicksOnSegment_local here
                {
                    // The ids and time-zone offset are converted to strings because the local
                    // method passes them to apiContext as strings.
                    ts = getPreviousSeriesByTicksOnSegment_local(UUID, belmemexMlocTypeId.ToString(), belmemexAsSectId.ToString(), testTypeID, hours, lastEvent, timeZoneOffset.ToString());
                }
            }
            catch (Exception e)
            {
                // The catch rethrows with the original stack, so a failure in either path reaches
                // the caller unchanged.
                throw;
            }
            return ts;
        }

        /// <summary>
        /// Builds the TimeSeries locally. The requested ids only filter the query; the returned
        /// object reports them as 0 and carries only UUID, type, test type and encoded data.
        /// </summary>
        public TimeSeries getPreviousSeriesByTicksOnSegment_local(string UUID, string belmemexMlocTypeId, string belmemexAsSectId, int testtypeid, int hours, string lastEvent, string timeZoneOffset) // request parameters are "belmemexMlocTypeId,belmemexAsSectId,testTypeID,hours,lastEvent,timeZoneOffset"
        {
            TimeSeries ts = new TimeSeries();
            try
            {
                ts.UUID = UUID;
                ts.type = TimeSeriesType.previousseriesbyticks;
                ts.belmemexMlocTypeId = 0;
                ts.belmemexAsSectId = 0;
                ts.testTypeId = testtypeid;

                //needed as temp object for data below
                System.Data.DataSet retds = new System.Data.DataSet();

                string temparraystring = "";

                System.Data.DataSet operands = new System.Data.DataSet();
                // The table name and its three columns fix the element names in the XML written to
                // ts.data, so renaming them changes what readers of ts.data must expect.
                System.Data.DataTable t = new System.Data.DataTable("q_belmemex_time_series_data");
                t.Columns.Add("interval");
                t.Columns.Add("Value");
                t.Columns.Add("og_interval");
                operands.Tables.Add(t);

                ts.data = "";

                // In this call UUID is the second argument and an empty string the first; the
                // newer-series query below uses the opposite order.
                retds = apiContext.getPreviousSeriesByTicks("", UUID, belmemexAsSectId, testtypeid.ToString(), belmemexMlocTypeId, hours, lastEvent, timeZoneOffset, false, ref temparraystring);

                //clean-up close out activities and send back to webappclient

                if (retds != null)
                {
                    // A null result, or one with no tables, leaves the operands table empty, so an
                    // empty XML document is still encoded and returned.
                    if (retds.Tables.Count > 0)
                    {
                        foreach (System.Data.DataRow r in retds.Tables[0].Rows)
                        {
                            // Only the first table is read. Each row's interval is stored twice,
                            // once as interval and once as og_interval, and the other source
                            // columns are dropped.
                            operands.Tables[0].Rows.Add(new Object[] { r["interval"], r["Value"], r["interval"] });
                        }
                    }
                }
                System.IO.StringWriter sw = new System.IO.StringWriter();
                // IgnoreSchema writes the rows only, with no inline schema, and the DataSet's
                // default name becomes the root element.
                operands.WriteXml(sw, XmlWriteMode.IgnoreSchema);
                string theresult = (string)sw.ToString();

                // ts.data holds the Base64Encode output of the XML text rather than the raw XML.
                ts.data = Base64Encode(theresult);
            }
            catch (Exception e)
            {
                throw;
            }
            return ts;
        }

        //API call for  getNewerSeriesByTicks
        public TimeSeries getNewerSeriesByTicks(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int testTypeID, int hours, int interval, string firstEvent, int timeZoneOffset, int aggregateFunction) // request parameters are "belmemexMlocTypeId,belmemexAsSectId,testTypeID,hours,lastEvent,timeZoneOffset"
        {
            // default service call getNewerSeriesByTicks
            TimeSeries ts = new TimeSeries();
            try
            {
                // Follows the same web-or-local choice as the segment method above, but uses the
                // asset route.
                if (apiContext.connectToken.isWebServices)
                {
                    if (firstEvent == null)
                    {
                        firstEvent = "NA";
                    }
                    else
                    {
                        // Applies the same trimming as the previous-series method, so
                        // "YYYY-MM-DDThh:mm:ss" becomes "YYYYMMDDThhmmss" before it enters the
                        // route.
                        if (firstEvent.Contains("T") & firstEvent.Length == 19)
                        {
                            // time type string with - and :
                            firstEvent = firstEvent.Remove(4, 1);
                            firstEvent = firstEvent.Remove(6, 1);
                            firstEvent = firstEvent.Remove(11, 1);
                            firstEvent = firstEvent.Remove(13, 1);
                        }
                    }
                    int parm = 1;

                    // The route uses "newerseriesbyticks/asset" with the same segment order as the
                    // segment routes.
                    string apiName = "api/timeseries/newerseriesbyticks/asset/" + UUID + "/" + belmemexMlocTypeId + "/" + belmemexAsSectId + "/" + testTypeID + "/" + hours + "/" + interval + "/" + firstEvent + "/" + timeZoneOffset + "/" + aggregateFunction;
                    belmemex.util.webAPIInterfaces webInterface = new belmemex.util.webAPIInterfaces();

                    string ret = webInterface.runAPICall(ref apiContext, (int)parm, apiName);

                    ts = JsonConvert.DeserializeObject<TimeSeries>(ret);
                }
                else //will call getNewerSeriesByTicks_local here
                {
                    // Interval and aggregateFunction are not passed to the local path.
                    ts = getNewerSeriesByTicks_local(UUID, belmemexMlocTypeId.ToString(), belmemexAsSectId.ToString(), testTypeID, hours, firstEvent, timeZoneOffset.ToString());
                }
            }
            catch (Exception e)
            {
                throw;
            }
            return ts;
        }

        /// <summary>
        /// This method mirrors the previous-series local builder; only the series type and the
        /// apiContext query differ.
        /// </summary>
        public TimeSeries getNewerSeriesByTicks_local(string UUID, string belmemexMlocTypeId, string belmemexAsSectId, int testtypeid, int hours, string firstEvent, string timeZoneOffset) // request parameters are "belmemexMlocTypeId,belmemexAsSectId,testTypeID,hours,lastEvent,timeZoneOffset"
        {
            TimeSeries ts = new TimeSeries();

            try
            {
                ts.UUID = UUID;
                ts.type = TimeSeriesType.newerseriesbyticks;
                ts.belmemexMlocTypeId = 0;
                ts.belmemexAsSectId = 0;
                ts.testTypeId = testtypeid;

                //needed as temp object for data below
                System.Data.DataSet retds = new System.Data.DataSet();

                string temparraystring = "";

                System.Data.DataSet operands = new System.Data.DataSet();
                System.Data.DataTable t = new System.Data.DataTable("q_belmemex_time_series_data");
                t.Columns.Add("interval");
                t.Columns.Add("Value");
                t.Columns.Add("og_interval");
                operands.Tables.Add(t);

                ts.data = "";

                // Here UUID is the first argument and the second is empty, the reverse of the
                // previous-series query.
                retds = apiContext.getNewerSeriesByTicks(UUID, "", belmemexAsSectId, testtypeid.ToString(), belmemexMlocTypeId, hours, firstEvent, timeZoneOffset, false, ref temparraystring);

                //clean-up close out activities and send back to webappclient

                if (retds != null)
                {
                    if (retds.Tables.Count > 0)
                    {
                        foreach (System.Data.DataRow r in retds.Tables[0].Rows)
                        {
                            // As in the previous-series builder, og_interval receives a copy of
                            // interval.
                            operands.Tables[0].Rows.Add(new Object[] { r["interval"], r["Value"], r["interval"] });
                        }
                    }
                }
                System.IO.StringWriter sw = new System.IO.StringWriter();
                operands.WriteXml(sw, XmlWriteMode.IgnoreSchema);
                string theresult = (string)sw.ToString();

                // The result goes through Base64Encode in the same way as the previous-series
                // builder.
                ts.data = Base64Encode(theresult);
            }
            catch (Exception e)
            {
                throw;
            }
            return ts;
        }

        //for specific segment
        //API call for  getNewerSeriesByTicksOnSegment
        public TimeSeries getNewerSeriesByTicksOnSegment(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int testTypeID, int hours, int interval, string firstEvent, int timeZoneOffset, int aggregateFunction) // request parameters are "belmemexMlocTypeId,belmemexAsSectId,testTypeID,hours,lastEvent,timeZoneOffset"
        {
            // default service call getNewerSeriesByTicksOnSegment
            TimeSeries ts = new TimeSeries();
            try
            {
                // Chooses between the web route and getNewerSeriesByTicksOnSegment_local,
                // following the same pattern as the other public methods.
                if (apiContext.connectToken.isWebServices)
                {
                    if (firstEvent == null)
                    {
                        firstEvent = "NA";
                    }
                    else
                    {
                        // A null event has already become "NA" above; other values are only
                        // reformatted when they are 19 characters long and contain 'T'.
                        if (firstEvent.Contains("T") & firstEvent.Length == 19)
                        {
                            // time type string with - and :
                            firstEvent = firstEvent.Remove(4, 1);
                            firstEvent = firstEvent.Remove(6, 1);
                            firstEvent = firstEvent.Remove(11, 1);
                            firstEvent = firstEvent.Remove(13, 1);
                        }
                    }
                    int parm = 1;

                    // This route differs from the asset route only by its "segment" path part.
                    string apiName = "api/timeseries/newerseriesbyticks/segment/" + UUID + "/" + belmemexMlocTypeId + "/" + belmemexAsSectId + "/" + testTypeID + "/" + hours + "/" + interval + "/" + firstEvent + "/" + timeZoneOffset + "/" + aggregateFunction;
                    belmemex.util.webAPIInterfaces webInterface = new belmemex.util.webAPIInterfaces();

                    string ret = webInterface.runAPICall(ref apiContext, (int)parm, apiName);

                    ts = JsonConvert.DeserializeObject<TimeSeries>(ret);
                }
                else //will call getNewerSeriesByTicksOnSegment_local here
                {
                    // Interval and aggregateFunction are not passed to the local call, so the
                    // local result cannot depend on them.
                    ts = getNewerSeriesByTicksOnSegment_local(UUID, belmemexMlocTypeId.ToString(), belmemexAsSectId.ToString(), testTypeID, hours, firstEvent, timeZoneOffset.ToString());
                }
            }
            catch (Exception e)
            {
                throw;
            }
            // In web mode the reply is returned as deserialized, without the id or type fields
            // that the local builders set.
            return ts;
        }

    }
}
