/*
 * Produces weekly and recent time series for an asset or segment, either by calling a web API and
 * deserializing its JSON reply or by querying through apiContext in process. The public methods
 * choose the path from apiContext.connectToken.isWebServices. The in-process weekly path fetches a
 * DataSet and fills week gaps. It then copies each row into a three-column table with a short-date
 * label beside the raw interval, and stores that table as Base64-encoded XML in the result's data
 * field.
 */
using System;
using System.Data;
using System.IO;
using ProcessLayerDef;
using Newtonsoft.Json;

namespace belmemex.processlayer.timeseries
{

    public partial class TimeSeries_interface
    {
        #region timeseries

        /// <summary>
        /// Builds the weekly result in process; note that weeks comes before testTypeID here, while
        /// the public callers take testTypeID first, so arguments must be reordered when calling
        /// this.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getNewerSeriesByWeeks_local(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int weeks, int testTypeID, string firstevent, int timeZoneOffset, int aggregateFunction, bool isSegment)
        {

            ProcessLayerDef.TimeSeries.TimeSeries rr = new ProcessLayerDef.TimeSeries.TimeSeries(); // test time series
            try
            {
                rr.UUID = UUID;
                rr.type = ProcessLayerDef.TimeSeries.TimeSeriesType.RECENT;
                // The id fields on the result are taken from the request arguments.
                rr.belmemexMlocTypeId = belmemexMlocTypeId;
                rr.belmemexAsSectId = belmemexAsSectId;
                rr.testTypeId = testTypeID;

                // The output table's columns are added by name only, so interval, Value and
                // og_interval all hold strings.
                DataSet assetData = new DataSet();
                DataSet dsRet = new DataSet();
                DataTable dtRet = new DataTable("q_belmemex_time_series_data");
                dtRet.Columns.Add("interval");
                dtRet.Columns.Add("Value");
                dtRet.Columns.Add("og_interval");
                dsRet.Tables.Add(dtRet);

                rr.data = "";
                // errorString receives any message the query writes back through the ref argument.
                String errorString = "";

                if (isSegment)
                {
                    // For a segment the asset argument is empty and UUID goes second; the trailing
                    // false is the same in both branches.
                    assetData = apiContext.getNewerSeriesByWeeks("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), belmemexMlocTypeId.ToString(), weeks, firstevent, aggregateFunction, timeZoneOffset.ToString(), false, ref errorString);
                }
                else
                {
                    // For an asset the UUID takes the first argument; the measurement-location
                    // type is passed through.
                    assetData = apiContext.getNewerSeriesByWeeks(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), belmemexMlocTypeId.ToString(), weeks, firstevent, aggregateFunction, timeZoneOffset.ToString(), false, ref errorString);
                }

                // Gaps are filled before reformatting, so filled rows get a short-date label in
                // the loop below too.
                DataSet gapSetData = setGapsInDataSetWeeks(assetData, weeks);

                DateTime dbTime;

                foreach (DataRow r in gapSetData.Tables[0].Rows)
                {
                    // The TryParse result is ignored; if parsing fails, dbTime is
                    // DateTime.MinValue, so the label becomes that value's short date in the
                    // current culture.
                    DateTime.TryParse(r["interval"].ToString(), out dbTime);
                    string newInterval = dbTime.ToShortDateString();

                    // og_interval keeps the original interval text, so the exact timestamp
                    // survives next to the coarser short-date label.
                    dsRet.Tables[0].Rows.Add(new object[] { newInterval, r["Value"], r["interval"] });
                }

                // DataSet Encoded into a Base64 string
                var sw = new StringWriter();
                // IgnoreSchema writes rows without a schema, so whoever decodes data must already
                // know the three column names.
                dsRet.WriteXml(sw, XmlWriteMode.IgnoreSchema);
                var result = sw.ToString();
                rr.data = Base64Encode(result);


            }
            catch (Exception)
            {
                // A bare throw rethrows with the original stack trace, so this catch does not
                // change behaviour.
                throw;
            }
            return rr;
        }

        public ProcessLayerDef.TimeSeries.TimeSeries getNewerSeriesByWeeksOnSegment(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int testTypeID, int weeks, string firstevent, int timeZoneOffset, int aggregateFunction)
        {
            ProcessLayerDef.TimeSeries.TimeSeries rr = new ProcessLayerDef.TimeSeries.TimeSeries();
                      try
            {
                rr = new ProcessLayerDef.TimeSeries.TimeSeries(); // test time series

                // Web-service mode asks the remote API; otherwise the in-process builder runs with
                // isSegment set to true.
                if (apiContext.connectToken.isWebServices)
                {
                    

                    int i = 1;
                    // Route segments are positional: the literal 1 sits between weeks and
                    // firstevent, and the server reads each value by its place in the path.
                    string sKeyWord = "api/timeseries/newerseriesbyweeks/segment/" +  UUID + "/" + belmemexMlocTypeId.ToString() + "/" + belmemexAsSectId.ToString() + "/" + testTypeID.ToString() + "/" +  weeks.ToString() + "/"+1.ToString()+"/"+firstevent +"/"  +timeZoneOffset.ToString() + "/" + aggregateFunction.ToString() ;
                    
                    belmemex.util.webAPIInterfaces wi = new belmemex.util.webAPIInterfaces();
                    string sTemp = wi.runAPICall(ref apiContext, i, sKeyWord);

                    // The whole TimeSeries comes from the JSON reply and replaces the instance
                    // created above.
                    rr = JsonConvert.DeserializeObject<ProcessLayerDef.TimeSeries.TimeSeries>(sTemp);
                    
                }
                else
                {
                    rr = getNewerSeriesByWeeks_local(UUID, belmemexMlocTypeId, belmemexAsSectId, weeks, testTypeID, firstevent, timeZoneOffset, aggregateFunction, true);
                }
            }
            catch (Exception)
            {
                throw;
            }
            return rr;
        }

        /// <summary>
        /// Recent-series counterpart that takes hours and interval instead of weeks, and builds an
        /// asset route rather than a segment route.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getRecentSeriesByTicks(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int testTypeID, int hours, int interval, int timeZoneOffset, int aggregateFunction)
        {
            ProcessLayerDef.TimeSeries.TimeSeries rr = new ProcessLayerDef.TimeSeries.TimeSeries();

                      try
            {
                rr = new ProcessLayerDef.TimeSeries.TimeSeries(); // test time series

                if (apiContext.connectToken.isWebServices)
                {

                    int i = 1;
                    // NA fills the path slot that firstevent occupies in the weekly route, keeping
                    // the later segments in their positions.
                    string sKeyWord = "api/timeseries/recentseriesbyticks/asset/" + UUID + "/" + belmemexMlocTypeId.ToString() + "/" + belmemexAsSectId.ToString() + "/" + testTypeID.ToString() + "/"
                                      + hours.ToString() + "/" + interval.ToString() + "/NA/" + timeZoneOffset.ToString() + "/" + aggregateFunction.ToString();
                    belmemex.util.webAPIInterfaces wi = new belmemex.util.webAPIInterfaces();
                    string sTemp = wi.runAPICall(ref apiContext, i, sKeyWord);

                    rr = JsonConvert.DeserializeObject<ProcessLayerDef.TimeSeries.TimeSeries>(sTemp);
                }
                else
                {                    
                    // The in-process call takes the ids and timezone offset as strings.
                    rr = getRecentSeriesByTicks_local(UUID, belmemexMlocTypeId.ToString(), belmemexAsSectId.ToString(), testTypeID, hours, timeZoneOffset.ToString());
                }
            }
            catch (Exception)
            {
                throw;
            }
            return rr;
        }
               
        #endregion
    }
}
