/*
 * Runs time-series and event queries against a dynamic data context supplied by the caller, and
 * converts tables to and from XML bytes. Setters store the context, UI and report references; the
 * GMT event and series queries read apiContext, so setPDoRef must come before them. When the
 * context's connect token reports web services, getRecentSeriesByMinutes builds a REST route and
 * deserializes the JSON reply; otherwise it hands off to a local variant. getPeakInrush merges
 * three result sets and keeps the largest value for each interval.
 */
using System;
using System.Linq;
using System.Data;
using System.IO;
using Newtonsoft.Json;
using belmemex.util;

namespace belmemex.processlayer.timeseries
{
    public partial class TimeSeries_interface
    {
        /// <summary>
        /// Resolved at runtime through dynamic, so a member the supplied object lacks fails only
        /// when called; it stays null until setPDoRef is called.
        /// </summary>
        private dynamic apiContext;
        private dynamic ui;
        private dynamic report;

        private string assemblyLocation;

        private string ip;
        private string user;
        private string pass;
        /// <summary>
        /// Encodes the UTF-8 bytes of the text, so "ab" becomes "YWI="; a null argument throws from
        /// GetBytes.
        /// </summary>
        public static string Base64Encode(string plainText)
        {
            var plainTextBytes = System.Text.Encoding.UTF8.GetBytes(plainText);
            return System.Convert.ToBase64String(plainTextBytes);
        }


        /// <summary>
        /// Throws FormatException when the input is not valid Base64, before any UTF-8 decoding
        /// happens.
        /// </summary>
        public static string Base64Decode(string base64EncodedData)
        {
            var base64EncodedBytes = System.Convert.FromBase64String(base64EncodedData);
            return System.Text.Encoding.UTF8.GetString(base64EncodedBytes);
        }

        // A previous-series route's last event: without its '-' and ':' (yyyyMMddTHHmmss) it fits one path segment; "NA" when none.
        private static string urlEventDate(string lastevent)
        {
            return lastevent?.Replace("-", "").Replace(":", "") ?? "NA";
        }

        /// <summary>
        /// Reads the XML form produced by ConvertDataSetToByteArray, whose inline schema lets
        /// DataTable.ReadXml build the columns, then wraps the table in a new DataSet; a row
        /// without one of the five printed columns throws ArgumentException.
        /// </summary>
        private DataSet DeserailizeByteArrayToDataSet(byte[] byteArrayData)
        {
            DataSet tempDs = new DataSet();

            DataTable tempDataTable;

            using (MemoryStream stmData = new MemoryStream(byteArrayData))
            {
                tempDataTable = new DataTable();
                tempDataTable.ReadXml(stmData);

                if (tempDataTable != null)
                {

                    // display contents of the new table
                    foreach (DataRow drNew in tempDataTable.Rows)
                    {
                        System.Console.WriteLine("----------------------");
                        System.Console.WriteLine("PostalCode:" + drNew["POSTAL_CODE"]);
                        System.Console.WriteLine("CountryCode:" + drNew["COUNTRY_CODE"]);
                        System.Console.WriteLine("ProcessNumber:" + drNew["PROCESS_NUMBER"]);
                        System.Console.WriteLine("ProcessStatus:" + drNew["PROCESS_STATUS"]);
                        System.Console.WriteLine("TimeStamp:" + drNew["TIMESTAMP"]);

                        System.Console.WriteLine("----------------------");
                    }

                }
            }

            // The table lives in memory on its own, so it remains usable after the stream is
            // disposed.
            tempDs.Tables.Add(tempDataTable);

            return tempDs;
        }

        public byte[] ConvertDataSetToByteArray(DataTable dataTable)
        {
            System.IO.MemoryStream MyStream = new System.IO.MemoryStream();

            // WriteSchema stores column names and types beside the rows, so the reverse conversion
            // restores typed columns rather than strings.
            dataTable.WriteXml(MyStream, XmlWriteMode.WriteSchema);

            return MyStream.ToArray();
        }

        public dynamic setReportRef
        {
            set { report = value; }
        }

        public string setLocation
        {
            set { assemblyLocation = value; }
        }

        /// <summary>
        /// Only the current object reference is copied into the field; assigning the caller's
        /// variable later does not change this.ui.
        /// </summary>
        public void setUIRef(ref dynamic ui)
        {
            this.ui = ui;
        }

        public void setPDoRef(ref dynamic pdl)
        {
            apiContext = pdl;
        }

        /// <summary>
        /// The UUID goes in the second argument when isSegment is true and in the first otherwise;
        /// the project number returned through out is discarded.
        /// </summary>
        public string getLastGMTEvent(string UUID, bool isSegment)
        {
            try
            {

                string projectNumber = "";
                DataSet importTypes;

                if (isSegment)
                    importTypes = apiContext.getLastGMTEvent("", UUID, out projectNumber);
                else
                    importTypes = apiContext.getLastGMTEvent(UUID, "", out projectNumber);

                // An empty string stands for no event, whether the context returned null, no
                // tables or no rows.
                if (importTypes != null && importTypes.Tables.Count > 0 && importTypes.Tables[0].Rows.Count > 0)
                    return importTypes.Tables[0].Rows[0]["gmt_event"].ToString();
                else
                    return "";
            }
            catch
            {
                throw;
            }
        }

        public string getFirstGMTEvent(string UUID, bool isSegment)
        {
            try
            {
                string projectNumber = "";

                DataSet firstGMTEvent;

                if (isSegment)
                    firstGMTEvent = apiContext.getFirstGMTEvent("", UUID, out projectNumber);
                else
                    firstGMTEvent = apiContext.getFirstGMTEvent(UUID, "", out projectNumber);

                if (firstGMTEvent != null && firstGMTEvent.Tables.Count > 0 && firstGMTEvent.Tables[0].Rows.Count > 0)
                    return firstGMTEvent.Tables[0].Rows[0]["gmt_event"].ToString();
                else
                    return "";
            }
            catch
            {
                throw;
            }
        }

        public ProcessLayerDef.TimeSeries.TimeSeries getRecentSeriesByMinutes(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int testTypeID, int hours, int minutes, int timeZoneOffset, int aggregateFunction)
        {
            ProcessLayerDef.TimeSeries.TimeSeries returnTimeSeriesObject;

            try
            {
                returnTimeSeriesObject = new ProcessLayerDef.TimeSeries.TimeSeries();

                // The web-service branch and the local branch each replace the object created just
                // above.
                if (apiContext.connectToken.isWebServices)
                {
                    int type = 1;
                    // With UUID "u1", ids 2, 3 and 4, hours 1, minutes 30, offset -5 and function
                    // 0 this yields
                    // "api/timeseries/recentseriesbyminutes/asset/u1/2/3/4/1/30/NA/-5/0"; "NA"
                    // fills a fixed segment.
                    string endpoint = "api/timeseries/recentseriesbyminutes/asset/" + UUID + "/" + belmemexMlocTypeId + "/" +
                        belmemexAsSectId + "/" + testTypeID + "/" +
                        hours + "/" + minutes + "/NA/" + timeZoneOffset + "/" + aggregateFunction;

                    webAPIInterfaces apiCaller = new webAPIInterfaces();
                    var apiReturnData = apiCaller.runAPICall(ref apiContext, type, endpoint);

                    // A JSON body of "null" deserializes to null, which is returned as is.
                    returnTimeSeriesObject = Newtonsoft.Json.JsonConvert.DeserializeObject<ProcessLayerDef.TimeSeries.TimeSeries>(apiReturnData);

                }
                else
                    returnTimeSeriesObject = getRecentSeriesByMinutes_local(UUID, belmemexMlocTypeId, belmemexAsSectId, hours, minutes, testTypeID, timeZoneOffset, aggregateFunction, false);


            }
            catch (Exception)
            {
                throw;
            }

            return returnTimeSeriesObject;

        }

        public DataTable getPeakInrush(DataSet ds210, DataSet ds211, DataSet ds212)
        {
            DataSet combinedSet = new DataSet();

            //The Merge method copies DataRow objects from one DataSet into another DataSet,
            //matching rows through comparison of primary keys. If no primary key is defined, 
            //Merge uses the position of the original DataRow in the source DataTableCollection collection.

            combinedSet.Merge(ds210);
            // Tables with the same name in the three sets are merged into one table; tables with
            // different names stay separate, and the query below reads every table either way.
            combinedSet.Merge(ds211);
            combinedSet.Merge(ds212);

            DataTable distinctSet = new DataTable();
            distinctSet.Columns.Add("interval", typeof(DateTime));
            distinctSet.Columns.Add("value", typeof(double));

            // Rows are grouped by their interval; a DBNull interval throws when Field<DateTime>
            // reads it.
            var distinctValues = combinedSet.Tables.Cast<DataTable>()
                .SelectMany(table => table.AsEnumerable())
                .GroupBy(row => row.Field<DateTime>("interval"));

            foreach (var val in distinctValues)
            {
                // If interval T holds 5, 9 and 7 across the sets, the row with 9 is kept. On ties
                // the first row found wins, because OrderByDescending is stable. A DBNull value
                // throws InvalidCastException.
                var maxValue = val.OrderByDescending(row => Convert.ToDouble(row["value"])).First();
                // ItemArray is copied by position, so the source rows must hold interval then
                // value; a row with more columns throws.
                distinctSet.Rows.Add(maxValue.ItemArray);
            }

            return distinctSet;
        }
    }
}
