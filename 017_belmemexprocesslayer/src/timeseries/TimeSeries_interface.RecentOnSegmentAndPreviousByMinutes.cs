/*
 * Fetches minute-level time series for an asset or a segment, either from a web API or from the
 * local data layer, and returns them as a TimeSeries object. Each public entry point checks
 * apiContext.connectToken.isWebServices. When it is set, the method builds a slash-separated
 * route, sends it through webAPIInterfaces.runAPICall with method 1 and deserializes the JSON
 * reply. Otherwise it calls a _local method, which fills the TimeSeries header fields, queries
 * apiContext.getPreviousSeriesByMinutes, writes the resulting DataSet as schema-less XML and
 * stores it Base64-encoded in data. All methods share apiContext, which runAPICall receives by
 * ref.
 */
using Newtonsoft.Json;
using ProcessLayerDef.TimeSeries;
using System;
using System.Data;



namespace belmemex.processlayer.timeseries
{
    public partial class TimeSeries_interface
    {
        #region services
        /// <summary>
        /// Returns the recent series for a segment; the caller supplies the test type here, unlike
        /// the previous-series segment route, which fixes it at 13.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getRecentSeriesByMinutesOnSegment(string UUID, Int32 belmemexMlocTypeId, Int32 belmemexAsSectId, Int32 testTypeID, Int32 hours, Int32 minutes, Int32 timeZoneOffset, Int32 aggregateFunction)
        {
            TimeSeries rr = new TimeSeries();
            try
            {
                if (apiContext.connectToken.isWebServices)
                {
                    int method = 1;
                    // Route values are joined in a fixed order: for UUID "abc", mloc type 2,
                    // section 5, test type 7, 1 hour, 30 minutes, offset -5 and aggregate 0 the
                    // route is
                    // "api/timeseries/recentseriesbyminutes/segment/abc/2/5/7/1/30/NA/-5/0", with
                    // the literal NA in the slot the previous-series routes use for the event
                    // date.
                    string url = "api/timeseries/recentseriesbyminutes/segment/" + UUID + "/" + belmemexMlocTypeId.ToString() + "/" + belmemexAsSectId.ToString()
                        + "/" + testTypeID.ToString() + "/" + hours.ToString() + "/" + minutes.ToString() + "/NA/" + timeZoneOffset.ToString() + "/" + aggregateFunction.ToString();
                    belmemex.util.webAPIInterfaces wai = new util.webAPIInterfaces();
                    // apiContext is passed by ref, so runAPICall may update the context shared by
                    // every method here.
                    string result = wai.runAPICall(ref apiContext, method, url);

                    rr = JsonConvert.DeserializeObject<TimeSeries>(result);
                }
                else
                {
                    // The local call takes hours and minutes before testTypeID, an order different
                    // from this method's own parameters, and passes true as its last argument.
                    rr = getRecentSeriesByMinutes_local(UUID, belmemexMlocTypeId, belmemexAsSectId, hours, minutes, testTypeID, timeZoneOffset, aggregateFunction, true);
                }

            }
            catch (System.Exception)
            {
                // Any failure, including a network or JSON error, is rethrown with its original
                // stack, so the caller gets no partial result.
                throw;
            }

            return rr;
        }

        /// <summary>
        /// Previous-series lookup for an asset, anchored at lastevent.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getPreviousSeriesByMinutes(string UUID, Int32 belmemexMlocTypeId, Int32 belmemexAsSectId, Int32 hours, Int32 minutes, Int32 testTypeID, string lastevent, Int32 timeZoneOffset, Int32 aggregateFunction)
        {
            TimeSeries rr = new TimeSeries();
            try
            {
                if (apiContext.connectToken.isWebServices)
                {
                    int method = 1;
                    // lastevent enters the route only after urlEventDate turns it into a path
                    // segment.
                    string url = "api/timeseries/previousseriesbyminutes/asset/" + UUID + "/" + belmemexMlocTypeId.ToString() + "/" + belmemexAsSectId.ToString()
                        + "/" + testTypeID.ToString() + "/" + hours.ToString() + "/" + minutes.ToString() + "/" + urlEventDate(lastevent) + "/" + timeZoneOffset.ToString() + "/" + aggregateFunction.ToString();
                    belmemex.util.webAPIInterfaces wai = new util.webAPIInterfaces();
                    string result = wai.runAPICall(ref apiContext, method, url);

                    rr = JsonConvert.DeserializeObject<TimeSeries>(result);
                }
                else
                {
                    rr = getPreviousSeriesByMinutes_local(UUID, belmemexMlocTypeId, belmemexAsSectId, hours, minutes, testTypeID, lastevent, timeZoneOffset, aggregateFunction);
                }
            }
            catch (System.Exception)
            {
                throw;
            }

            return rr;
        }

        /// <summary>
        /// Builds the asset series locally; unlike the segment variant it fills gaps and reshapes
        /// each row before encoding.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getPreviousSeriesByMinutes_local(string UUID, Int32 belmemexMlocTypeId, Int32 belmemexAsSectId, Int32 hours, Int32 minutes, Int32 testTypeID, string lastevent, Int32 timeZoneOffset, Int32 aggregateFunction)
        {
            TimeSeries rr = new TimeSeries();
            try
            {
                rr.UUID = UUID;
                rr.type = TimeSeriesType.MlocAsset;
                // The local result reports the requested mloc type, section and test type.
                rr.belmemexMlocTypeId = belmemexMlocTypeId;
                rr.belmemexAsSectId = belmemexAsSectId;
                rr.testTypeId = testTypeID;

                DataSet dd = new DataSet();
                DataSet tt = new DataSet();
                // Output table with three columns: interval gets the short date, Value the reading
                // and og_interval the interval value exactly as returned.
                DataTable ds = new DataTable("q_belmemex_time_series_data");
                ds.Columns.Add("interval");
                ds.Columns.Add("Value");
                ds.Columns.Add("og_interval");
                tt.Tables.Add(ds);

                rr.data = "";
                string err = "";

                // For an asset the UUID goes in the first identifier slot and an empty string in
                // the second; the segment variant swaps these.
                dd = apiContext.getPreviousSeriesByMinutes(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), belmemexMlocTypeId.ToString(), hours, minutes, lastevent, aggregateFunction, timeZoneOffset.ToString(), false, ref err);

                // setGapsInDataSetMinutes gets the same hours and minutes window, and only its
                // first table is read below.
                DataSet aa = setGapsInDataSetMinutes(dd, hours, minutes);

                DateTime dts;
                foreach (DataRow mm in aa.Tables[0].Rows)
                {
                    // When interval does not parse, TryParse sets dts to DateTime.MinValue, so
                    // that row gets the short date of that value.
                    DateTime.TryParse(mm["interval"].ToString(), out dts);

                    // ToShortDateString uses the current culture, so the text depends on machine
                    // settings and the time of day is dropped.
                    String dty = dts.ToShortDateString();

                    tt.Tables[0].Rows.Add(new object[] {dty,
                    mm["Value"],mm["interval"]});
                }

                System.IO.StringWriter swr = new System.IO.StringWriter();
                // IgnoreSchema writes only the rows, so the table and column names are the only
                // structure a reader of the XML gets.
                tt.WriteXml(swr, XmlWriteMode.IgnoreSchema);

                String r = swr.ToString();

                // Consumers must Base64-decode data before parsing the XML.
                rr.data = Base64Encode(r);
            }
            catch (System.Exception)
            {
                throw;
            }

            return rr;

        }

        /// <summary>
        /// Segment counterpart of getPreviousSeriesByMinutes; it takes no test type and always uses
        /// 13.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getPreviousSeriesByMinutesOnSegment(string UUID, Int32 belmemexMlocTypeId, Int32 belmemexAsSectId, Int32 hours, Int32 minutes, string lastevent, Int32 timeZoneOffset, Int32 aggregateFunction)
        {
            TimeSeries rr = new TimeSeries();
            try
            {
                if (apiContext.connectToken.isWebServices)
                {
                    int method = 1;
                    // Same route layout as the asset form, but with the segment path and the test
                    // type fixed at 13.
                    string url = "api/timeseries/previousseriesbyminutes/segment/" + UUID + "/" + belmemexMlocTypeId.ToString() + "/" + belmemexAsSectId.ToString()
                        + "/13/" + hours.ToString() + "/" + minutes.ToString() + "/" + urlEventDate(lastevent) + "/" + timeZoneOffset.ToString() + "/" + aggregateFunction.ToString();
                    belmemex.util.webAPIInterfaces wai = new util.webAPIInterfaces();
                    string result = wai.runAPICall(ref apiContext, method, url);

                    rr = JsonConvert.DeserializeObject<TimeSeries>(result);
                }
                else
                {
                    rr = getPreviousSeriesByMinutesOnSegment_local(UUID, belmemexMlocTypeId, belmemexAsSectId, hours, minutes, lastevent, timeZoneOffset, aggregateFunction);
                }
            }
            catch (System.Exception)
            {
                throw;
            }

            return rr;
        }

        /// <summary>
        /// Builds the segment series locally without gap filling or date reformatting, serializing
        /// the DataSet as returned.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getPreviousSeriesByMinutesOnSegment_local(string UUID, Int32 belmemexMlocTypeId, Int32 belmemexAsSectId, Int32 hours, Int32 minutes, string lastevent, Int32 timeZoneOffset, Int32 aggregateFunction)
        {
            TimeSeries rr = new TimeSeries();
            try
            {
                rr.UUID = UUID;
                rr.type = TimeSeriesType.MlocSegment;
                rr.belmemexMlocTypeId = belmemexMlocTypeId;
                rr.belmemexAsSectId = belmemexAsSectId;
                rr.testTypeId = 13;

                DataSet dd = new DataSet();

                rr.data = "";
                string err = "";

                // Here UUID goes in the second identifier slot with an empty first one, and the
                // test type is passed as the string "13".
                dd = apiContext.getPreviousSeriesByMinutes("", UUID, belmemexAsSectId.ToString(), "13", belmemexMlocTypeId.ToString(), hours, minutes, lastevent, aggregateFunction, timeZoneOffset.ToString(), false, ref err);

                System.IO.StringWriter swr = new System.IO.StringWriter();
                // Every table in the returned DataSet is written, not only the first, so the XML
                // shape follows whatever the data layer returns.
                dd.WriteXml(swr, XmlWriteMode.IgnoreSchema);

                String r = swr.ToString();

                rr.data = Base64Encode(r);
            }
            catch (System.Exception)
            {
                throw;
            }

            return rr;

        }
        #endregion

    }
}
