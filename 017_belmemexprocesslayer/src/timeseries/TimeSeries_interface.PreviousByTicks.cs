/*
 * Builds TimeSeries results whose data field is the Base64 text of XML for a three-column table
 * (interval, Value, og_interval), filled from DataSets returned by apiContext queries.
 * getPreviousSeriesByTicks picks one of two paths from apiContext.connectToken.isWebServices: a
 * web API call whose JSON reply becomes the result, or getPreviousSeriesByTicks_local. The local
 * methods copy the rows of the first source table, putting interval into both interval and
 * og_interval. For mloc type "999" the recent-series method first merges three query results
 * through getPeakInrush. Each method rethrows any exception unchanged.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.IO;
using ProcessLayerDef.TimeSeries;
using Newtonsoft.Json;

namespace belmemex.processlayer.timeseries
{ 
    public partial class TimeSeries_interface
    {
        /// <summary>
        /// The result gets type TYPE_NONE, zeroed mloc and section ids, and the given test type;
        /// the string ids are used only for the queries.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getRecentSeriesByTicksOnSegment_local(string UUID, string belmemexMlocTypeId, string belmemexAsSectId, int testtypeid, int hours, string timeZoneOffset)
        {
            ProcessLayerDef.TimeSeries.TimeSeries _result = new ProcessLayerDef.TimeSeries.TimeSeries();
            try
            {
                _result.UUID = UUID;
                _result.type = ProcessLayerDef.TimeSeries.TimeSeriesType.TYPE_NONE;
                _result.belmemexMlocTypeId = 0;
                _result.belmemexAsSectId = 0;
                _result.testTypeId = testtypeid;
                /*timeseries data*/
                //{3 CHECKSUM RATIO PERCENT NOT_LINEAR}
                DataSet ds1 = new DataSet();
                // ds holds the output table, and ds1 holds the source, which is either a query
                // result or a one-table set built by getPeakInrush.
                DataSet ds = new DataSet();
                DataTable table = new DataTable("q_belmemex_time_series_data");
                table.Columns.Add("interval");
                table.Columns.Add("Value");
                table.Columns.Add("og_interval");
                ds.Tables.Add(table);
                _result.data = "";

                string errm = "";
                // Only the exact string "999" takes the combined path; any other value goes to the
                // query unchanged as the mloc type.
                if (belmemexMlocTypeId == "999") {
                    /*3 CHECKSUM Ratio*/
                    DataSet _ds = apiContext.getRecentSeriesByTicks("", UUID, belmemexAsSectId, testtypeid.ToString(), "210", hours, timeZoneOffset, false, out errm);
                    /*3 CHECKSUM Percent*/
                    DataSet _ds2 = apiContext.getRecentSeriesByTicks("", UUID, belmemexAsSectId, testtypeid.ToString(), "211", hours, timeZoneOffset, false, out errm);
                    /*3 CHECKSUM Delta*/
                    DataSet _ds3 = apiContext.getRecentSeriesByTicks("", UUID, belmemexAsSectId, testtypeid.ToString(), "212", hours, timeZoneOffset, false, out errm);
                    // getPeakInrush receives the three series in the order 210, 211, 212, and its
                    // table becomes the only table of ds1.
                    DataTable inrush_data = getPeakInrush(_ds, _ds2, _ds3);
                    ds1.Tables.Add(inrush_data);
                }
                else {
                    ds1 = apiContext.getRecentSeriesByTicks("", UUID, belmemexAsSectId, testtypeid.ToString(), belmemexMlocTypeId, hours, timeZoneOffset, false, out errm);
                }
                // A null or empty source leaves the output table with no rows, but data is still
                // set to the encoded XML.
                if (ds1 != null && ds1.Tables.Count > 0)
                {
                    foreach (DataRow _row in ds1.Tables[0].Rows)
                    {
                        // Only Tables[0] is read, and it needs interval and Value columns,
                        // otherwise the indexer throws and the catch rethrows.
                        ds.Tables[0].Rows.Add(new object[] { _row["interval"], _row["Value"], _row["interval"] });
                    }
                }

                System.IO.StringWriter sWriter = new System.IO.StringWriter();
                // With IgnoreSchema only the data is written, with no schema, so each row appears
                // as an element named q_belmemex_time_series_data.
                ds.WriteXml(sWriter, System.Data.XmlWriteMode.IgnoreSchema);
                string _xmlContent = sWriter.ToString();
                _result.data = Base64Encode(_xmlContent); //base64encode it for .net > java 
            }
            catch (Exception)
            {
                throw;
            }
            return _result;
        }

        /// <summary>
        /// interval and aggregateFunction reach only the web URL; the local path never receives
        /// them.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getPreviousSeriesByTicks(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int testTypeID,
                                                                        int hours, int interval, string lastEvent, int timeZoneOffset, int aggregateFunction)
        {
            ProcessLayerDef.TimeSeries.TimeSeries _result;
            try
            {
                _result = new ProcessLayerDef.TimeSeries.TimeSeries();
                if (apiContext.connectToken.isWebServices)
                {
                    // A null lastEvent becomes "NA" so the URL path segment is never empty.
                    if (lastEvent == null) {
                        lastEvent = "NA";
                    }
                    // For "yyyy-MM-ddTHH:mm:ss" the four removals give "yyyyMMddTHHmmss", because
                    // each index already allows for the characters removed before it, so the calls
                    // must run in this order.
                    if (lastEvent.Contains("T") && lastEvent.Length == 19) {
                        lastEvent = lastEvent.Remove(4, 1);
                        lastEvent = lastEvent.Remove(6, 1);
                        lastEvent = lastEvent.Remove(11, 1);
                        lastEvent = lastEvent.Remove(13, 1);
                    }

                    int _p_uuid = 1;
                    string feq_str = "api/timeseries/previousseriesbyticks/asset/" + UUID +
                        "/" + belmemexMlocTypeId.ToString() + "/" + belmemexAsSectId.ToString() + "/" + testTypeID.ToString() + "/" + hours.ToString() + "/" + interval.ToString() +
                        "/" + lastEvent + "/" + timeZoneOffset.ToString() + "/" + aggregateFunction.ToString();
                    belmemex.util.webAPIInterfaces api = new belmemex.util.webAPIInterfaces();
                    // _p_uuid is always 1 here.
                    string jdata = api.runAPICall(ref apiContext, _p_uuid, feq_str);
                    // A JSON reply of null gives a null result, which is returned as it is.
                    _result = JsonConvert.DeserializeObject<ProcessLayerDef.TimeSeries.TimeSeries>(jdata);
                }
                else if (!apiContext.connectToken.isWebServices)
                {
                    // On this path lastEvent is passed unchanged, with no "NA" substitution and no
                    // reformatting.
                    _result = getPreviousSeriesByTicks_local(UUID, belmemexMlocTypeId.ToString(), belmemexAsSectId.ToString(), testTypeID, hours, lastEvent, timeZoneOffset.ToString());
                }
            }
            catch (Exception)
            {
                throw;
            }
            return _result;
        }

        /// <summary>
        /// This method returns type REFERENCE and passes UUID as the second query argument with an
        /// empty first argument, the reverse of the recent-series call.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getPreviousSeriesByTicks_local(string UUID, string belmemexMlocTypeId, string belmemexAsSectId, int testtypeid, int hours, string lastEvent, string timeZoneOffset)
        {
            ProcessLayerDef.TimeSeries.TimeSeries _result = new ProcessLayerDef.TimeSeries.TimeSeries();
            try
            {
                _result.UUID = UUID;
                _result.type = ProcessLayerDef.TimeSeries.TimeSeriesType.REFERENCE;
                _result.belmemexMlocTypeId = 0;
                _result.belmemexAsSectId = 0;
                _result.testTypeId = testtypeid;
                /*timeseries data*/
                DataSet ds = new DataSet();
                DataTable table = new DataTable("q_belmemex_time_series_data");
                table.Columns.Add("interval");
                table.Columns.Add("Value");
                table.Columns.Add("og_interval");
                ds.Tables.Add(table);
                _result.data = "";

                string errm = "";

                // hours, lastEvent and timeZoneOffset go to the query as given; errm is filled by
                // the call.
                DataSet _ds = apiContext.getPreviousSeriesByTicks(UUID, "", belmemexAsSectId, testtypeid.ToString(), belmemexMlocTypeId, hours, lastEvent, timeZoneOffset, false, out errm);
                if (_ds != null && _ds.Tables.Count > 0)
                {
                    foreach (DataRow _row in _ds.Tables[0].Rows)
                    {
                        // As in the recent-series method, og_interval starts as a copy of
                        // interval.
                        ds.Tables[0].Rows.Add(new object[] { _row["interval"], _row["Value"], _row["interval"] });
                    }

                }

                System.IO.StringWriter sWriter = new System.IO.StringWriter();
                ds.WriteXml(sWriter, System.Data.XmlWriteMode.IgnoreSchema);
                string xmlContent = sWriter.ToString();
                // Base64Encode is applied to the whole XML string, so callers must decode it
                // before they can parse the rows.
                _result.data = Base64Encode(xmlContent); //base64encode it for .net > java 
            }
            catch (Exception)
            {
                throw;
            }
            return _result;
        }
    }
}
