/*
 * Produces graph time-series results for an ID over a span of hours. The local method fetches rows
 * through apiContext, copies their interval and Value into a three-column table, writes that table
 * as schema-less XML and stores it Base64-encoded in the result's data field. For type "999" it
 * fetches three series and merges them through getPeakInrush before the copy. The segment method
 * either calls a web API route built from its arguments and deserializes the JSON reply, or falls
 * back to getRecentSeriesByTicksOnSegment_local.
 */
using System;
using System.IO;
using belmemex.util;
namespace belmemex.processlayer.timeseries
    {
    public partial class TimeSeries_interface
        {
        public ProcessLayerDef.TimeSeries.TimeSeries getRecentSeriesByTicks_local(string UUID,
            string belmemexMlocTypeId, string belmemexAsSectId, int testtypeid,
            int hours, String timeZoneOffset)
            {
            ProcessLayerDef.TimeSeries.TimeSeries tSeries = new ProcessLayerDef.TimeSeries.TimeSeries();
            try
                {
                tSeries.UUID = UUID;
                tSeries.type = ProcessLayerDef.TimeSeries.TimeSeriesType.TimeSeriesTypeGraph;
                // Both ids on the result are set to 0 whatever the arguments hold; only UUID, type
                // and testTypeId carry input values.
                tSeries.belmemexMlocTypeId = 0;
                tSeries.belmemexAsSectId = 0;
                tSeries.testTypeId = testtypeid;
                //GET DATA-----------------------------------------------------------------------------------------------------
                System.Data.DataSet ds = new System.Data.DataSet();

                System.Data.DataSet dSet = new System.Data.DataSet();
                System.Data.DataTable dTable = new System.Data.DataTable("q_belmemex_time_series_data");
                tSeries.data = "";
                // og_interval gets no data of its own: the copy loop fills it with the same
                // interval value as the first column.
                dTable.Columns.Add("interval");
                dTable.Columns.Add("Value");
                dTable.Columns.Add("og_interval");
                dSet.Tables.Add(dTable);
                string workingfactor = "";
                StringWriter theXMLResponse;
                string theXMLData;
                if (belmemexMlocTypeId == "999")//for PD Activity the three series are combined
                    {
                    System.Data.DataSet ds2 = new System.Data.DataSet();
                    System.Data.DataSet ds3 = new System.Data.DataSet();
                    System.Data.DataSet ds4 = new System.Data.DataSet();
                    // The three calls differ only in the fixed type id (210, 211, 212);
                    // belmemexMlocTypeId itself is not sent, and workingfactor keeps the value
                    // from the last call.
                    ds2 = apiContext.getRecentSeriesByTicks(UUID, "", belmemexAsSectId, testtypeid.ToString(), Convert.ToString(210), hours, timeZoneOffset, false, out workingfactor);
                    ds3 = apiContext.getRecentSeriesByTicks(UUID, "", belmemexAsSectId, testtypeid.ToString(), Convert.ToString(211), hours, timeZoneOffset, false, out workingfactor);
                    ds4 = apiContext.getRecentSeriesByTicks(UUID, "", belmemexAsSectId, testtypeid.ToString(), Convert.ToString(212), hours, timeZoneOffset, false, out workingfactor);

                    // The merged table becomes ds's only table, so it must expose interval and
                    // Value columns for the copy loop below.
                    System.Data.DataTable dt2 = getPeakInrush(ds2, ds3, ds4);
                    ds.Tables.Add(dt2);
                    }
                else
                    {//get the data
                    ds = apiContext.getRecentSeriesByTicks(UUID, "", belmemexAsSectId, testtypeid.ToString(), belmemexMlocTypeId, hours, timeZoneOffset, false, out workingfactor);
                    }

                // When the query returns no DataSet or no tables, nothing is copied, and the XML
                // written below is just the empty q_belmemex_time_series_data shell.
                if (ds != null && ds.Tables.Count > 0)
                    {
                    // Only the first table is read. A row without an interval or Value column
                    // makes the indexer throw, which ends the method through the catch. For
                    // example, a row (interval "10:00", Value 5) becomes ("10:00", 5, "10:00").
                    foreach (System.Data.DataRow dr in ds.Tables[0].Rows)
                        {
                        dSet.Tables[0].Rows.Add(new object[] {
                        dr["interval"],
                        dr["Value"],
                        dr["interval"] });
                        }
                    }
                theXMLResponse = new StringWriter();
                // IgnoreSchema keeps the XML to the data rows alone. The element names come from
                // the DataSet and from the table name q_belmemex_time_series_data, so renaming
                // either changes what consumers receive.
                dSet.WriteXml(theXMLResponse, System.Data.XmlWriteMode.IgnoreSchema);
                theXMLData = theXMLResponse.ToString();
                // Encode the XML data string to Base64 string
                tSeries.data = Base64Encode(theXMLData);
                }
            catch (Exception)
                {
                // A bare throw rethrows with the original stack trace, so callers see the failure
                // and never receive a partly filled result.
                throw;
                }
            return tSeries;
            }

        /// <summary>
        /// Returns a segment series either from the web API or from the local query, depending on
        /// the connection token.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getRecentSeriesByTicksOnSegment(string UUID, Int32 belmemexMlocTypeId, Int32 belmemexAsSectId, Int32 testTypeID, Int32 hours, Int32 interval,
            Int32 timeZoneOffset, Int32 aggregateFunction)
            {
         
                ProcessLayerDef.TimeSeries.TimeSeries tSeries;
                try
                    {
                    tSeries = new ProcessLayerDef.TimeSeries.TimeSeries();

                    if (apiContext.connectToken.isWebServices)
                    {
                        int inputId = 1; // input type: UUID
                        // For example, UUID "abc", ids 3, 4 and 5, hours 24, interval 60, offset
                        // -5 and function 1 give
                        // "api/timeseries/recentseriesbyticks/segment/abc/3/4/5/24/60/NA/-5/1".
                        // The literal NA sits between interval and offset, so segment order must
                        // match the route.
                        string apiURL = "api/timeseries/recentseriesbyticks/segment/" +
                            UUID + "/" +
                            belmemexMlocTypeId.ToString() + "/" +
                            belmemexAsSectId.ToString() + "/" +
                            testTypeID.ToString() + "/" +
                            hours.ToString() + "/" +
                            interval.ToString() + "/" +
                            "NA/" +
                            timeZoneOffset.ToString() + "/" +
                            aggregateFunction.ToString();
                        webAPIInterfaces apiCall = new webAPIInterfaces();
                        string apiResponse = apiCall.runAPICall(ref apiContext, inputId, apiURL);
                        tSeries = Newtonsoft.Json.JsonConvert.DeserializeObject<ProcessLayerDef.TimeSeries.TimeSeries>(apiResponse);
                    }
                    else { 
                        // This path receives no interval or aggregateFunction, so those two
                        // arguments only affect the web API call.
                        tSeries = getRecentSeriesByTicksOnSegment_local(UUID, belmemexMlocTypeId.ToString(), belmemexAsSectId.ToString(), testTypeID, hours, timeZoneOffset.ToString());
                        }
                    

                    }
                catch (Exception)
                    {

                    throw;
                    }

                return tSeries;
            }


        }
    }
