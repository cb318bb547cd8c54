/*
 * Builds a date-ranged time series for one UUID over its most recent days and returns it with the
 * data as Base64-encoded XML. Rows are fetched through apiContext, either for one measurement area
 * or, for area 999, as three series (210, 211, 212) merged by getPeakInrush. setGapsInDataSetDays
 * then fills the fetched set to the requested day span. Each row is copied into an output table
 * with a short-date label and the raw timestamp, and that table is serialized.
 */
using System;
using System.Data;
using System.IO;
using ProcessLayerDef.TimeSeries;

namespace belmemex.processlayer.timeseries
{
    public partial class TimeSeries_interface
    {
        /// <summary>
        /// Get the time series of the most recent days for one UUID
        /// </summary>
        /// <param name="UUID"></param>
        /// <param name="belmemexMlocTypeId">Measurement area. 999 combines 210, 211 and 212 into the peak inrush</param>
        /// <param name="days">Number of recent days</param>
        /// <returns></returns>
        public TimeSeries getRecentSeriesByDays_local(String UUID, int belmemexMlocTypeId, int belmemexAsSectId, int days, int testTypeID, int timeZoneOffset, int aggregateFunction, Boolean isSegment)
        {
            TimeSeries _series = new TimeSeries();

            try
            {

                _series.UUID = UUID;
                _series.type = TimeSeriesType.DATE_RANGED;
                // The series metadata records the requested area, section and test type.
                _series.belmemexMlocTypeId = belmemexMlocTypeId;
                _series.belmemexAsSectId = belmemexAsSectId;
                _series.testTypeId = testTypeID;

                DataSet ds = new DataSet();
                DataSet dsOut = new DataSet();
                // Column order here must match the object arrays added below. The table and column
                // names become the element names in the serialized XML.
                DataTable dt = new DataTable("q_belmemex_time_series_data");
                dt.Columns.Add("interval");
                dt.Columns.Add("Value");
                dt.Columns.Add("og_interval"); //this will be the original time stamp before the "bucketing" with standard intervals
                dsOut.Tables.Add(dt);
                _series.data = "";

                // The same errorString is passed by ref to every apiContext call in this method,
                // so the three area fetches share it.
                string errorString = "";
                #region Build Dataset

                // isSegment picks the argument slot for UUID. A segment passes it second with an
                // empty first argument; otherwise it goes first with an empty second argument.
                if (isSegment)
                {
                    // Area 999 triggers three fetches with identical section, test type, days,
                    // aggregate and offset, differing only in area 210, 211 or 212. getPeakInrush
                    // reduces them to one table, which becomes the only table in ds.
                    if (belmemexMlocTypeId == 999)
                    {
                        DataSet ts1 = new DataSet();
                        DataSet ts2 = new DataSet();
                        DataSet ts3 = new DataSet();
                        ts1 = apiContext.getRecentSeriesByDays("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), "210", days, aggregateFunction, timeZoneOffset.ToString(), false, ref errorString);
                        ts2 = apiContext.getRecentSeriesByDays("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), "211", days, aggregateFunction, timeZoneOffset.ToString(), false, ref errorString);
                        ts3 = apiContext.getRecentSeriesByDays("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), "212", days, aggregateFunction, timeZoneOffset.ToString(), false, ref errorString);
                        DataTable dtPeakInrush = getPeakInrush(ts1, ts2, ts3);
                        ds.Tables.Add(dtPeakInrush);
                    }
                    else
                    {
                        // Any other area id is sent as its string form, so 210 becomes "210", and
                        // ds is replaced by the returned set.
                        ds = apiContext.getRecentSeriesByDays("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), belmemexMlocTypeId.ToString(), days, aggregateFunction, timeZoneOffset.ToString(), false, ref errorString);
                    }
                }
                else
                {
                    if (belmemexMlocTypeId == 999)
                    {
                        DataSet ts1 = new DataSet();
                        DataSet ts2 = new DataSet();
                        DataSet ts3 = new DataSet();
                        ts1 = apiContext.getRecentSeriesByDays(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), "210", days, aggregateFunction, timeZoneOffset.ToString(), false, ref errorString);
                        ts2 = apiContext.getRecentSeriesByDays(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), "211", days, aggregateFunction, timeZoneOffset.ToString(), false, ref errorString);
                        ts3 = apiContext.getRecentSeriesByDays(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), "212", days, aggregateFunction, timeZoneOffset.ToString(), false, ref errorString);
                        DataTable dtPeakInrush = getPeakInrush(ts1, ts2, ts3);
                        ds.Tables.Add(dtPeakInrush);
                    }
                    else
                    {
                        ds = apiContext.getRecentSeriesByDays(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(),
                            belmemexMlocTypeId.ToString(), days, aggregateFunction, timeZoneOffset.ToString(), false, ref errorString);
                    }                
                }

                #endregion
                #region Set Gaps in the data set

                // Only Tables[0] of the result is read below, and it must carry "interval" and
                // "Value" columns.
                DataSet dsWithGaps = setGapsInDataSetDays(ds, days);

                #endregion
                #region Append Data

                int rowIdx = 0;

                foreach (DataRow row in dsWithGaps.Tables[0].Rows)
                {
                    DateTime ctInterval;
                    // The TryParse result is not checked. An unparsable interval leaves ctInterval
                    // at DateTime.MinValue, so its label is that date while og_interval keeps the
                    // raw text.
                    DateTime.TryParse(row["interval"].ToString(), out ctInterval);
                    // ToShortDateString uses the current culture, so the label format follows the
                    // server's culture settings.
                    string formattedtDate = ctInterval.ToShortDateString();
                    // Values go in as formatted label, value, raw interval, matching interval,
                    // Value and og_interval.
                    dsOut.Tables[0].Rows.Add(new object[] { formattedtDate, row["Value"], row["interval"] });

                    rowIdx++;
                }


                #endregion
                #region Build the dataset
                StringWriter sw = new StringWriter();
                dsOut.WriteXml(sw, System.Data.XmlWriteMode.IgnoreSchema); // don't include schema in the output so it doesn't break in javascript
                string theResult = sw.ToString();
                // The XML text is Base64-encoded before being stored in the series data field.
                _series.data = Base64Encode(theResult);
                #endregion
            }
            catch (Exception)
            {
                // A bare throw rethrows with the original stack. Any failure propagates to the
                // caller, and no series is returned.
                throw;
            }

            return _series;
        }


    }
}
