/*
 * Builds a time-based series for one id over a window of days and hours, fetched through
 * apiContext and returned as Base64-encoded XML in the data field. isSegment decides whether UUID
 * is passed as the first or the second argument of each fetch. For type id 999, three fetches are
 * merged by getPeakInrush; any other type id is fetched once. The result then goes through
 * setGapsInDataSetHours before its rows are copied into a fixed three-column table and serialized.
 */
using System;
using Newtonsoft.Json;
using System.IO;
using System.Data;

namespace belmemex.processlayer.timeseries
{
    public partial class TimeSeries_interface
    {
      


        public ProcessLayerDef.TimeSeries.TimeSeries getRecentSeriesByHours_local(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int days, int hours, int testTypeID, int timeZoneOffset, int aggregateFunction, bool isSegment)
        {
            ProcessLayerDef.TimeSeries.TimeSeries PDMATS = new ProcessLayerDef.TimeSeries.TimeSeries();

            try
            {

                PDMATS.UUID = UUID;
                PDMATS.type = ProcessLayerDef.TimeSeries.TimeSeriesType.TIME;
                // The returned header carries the ids and test type passed in.
                PDMATS.belmemexMlocTypeId = belmemexMlocTypeId;
                PDMATS.belmemexAsSectId = belmemexAsSectId;
                PDMATS.testTypeId = testTypeID;

                DataSet ds = new DataSet();
                DataSet dsTableForWriteXML = new DataSet();
                // The table and column names become the XML element names, so changing them
                // changes the shape of the serialized data.
                DataTable tableForWriteXML = new DataTable("q_belmemex_time_series_data");
                tableForWriteXML.Columns.Add("interval");
                tableForWriteXML.Columns.Add("Value");
                tableForWriteXML.Columns.Add("og_interval");
                dsTableForWriteXML.Tables.Add(tableForWriteXML);


                PDMATS.data = "";

                // Each fetch fills this by reference, so in the 999 branches each later call
                // receives the value left by the one before it.
                string timeSeriesMin = "";

                if (isSegment)
                {
                    // For 999, one table is built from the results for type ids 210, 211 and 212
                    // and added to the empty ds created above, so the code below still reads
                    // ds.Tables[0].
                    if (belmemexMlocTypeId == 999)
                    {
                        DataSet dsPeak;
                        DataSet dsInrush;
                        DataSet dsOverall;
                        dsPeak = apiContext.getRecentSeriesByHours("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), "210", days, hours, aggregateFunction, timeZoneOffset.ToString(), false, ref timeSeriesMin);
                        dsInrush = apiContext.getRecentSeriesByHours("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), "211", days, hours, aggregateFunction, timeZoneOffset.ToString(), false, ref timeSeriesMin);
                        dsOverall = apiContext.getRecentSeriesByHours("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), "212", days, hours, aggregateFunction, timeZoneOffset.ToString(), false, ref timeSeriesMin);
                        DataTable dPeakInrush = getPeakInrush(dsPeak, dsInrush, dsOverall);
                        ds.Tables.Add(dPeakInrush);
                    }
                    else
                    {
                        // Here the fetch replaces ds with the DataSet it returns instead of adding
                        // a table to it.
                        ds = apiContext.getRecentSeriesByHours("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), belmemexMlocTypeId.ToString(), days, hours, aggregateFunction, timeZoneOffset.ToString(), false, ref timeSeriesMin);
                    }


                }
                else
                {
                    if (belmemexMlocTypeId == 999)
                    {
                        DataSet dsPeak;
                        DataSet dsInrush;
                        DataSet dsOverall;
                        dsPeak = apiContext.getRecentSeriesByHours(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), "210", days, hours, aggregateFunction, timeZoneOffset.ToString(), false, ref timeSeriesMin);
                        dsInrush = apiContext.getRecentSeriesByHours(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), "211", days, hours, aggregateFunction, timeZoneOffset.ToString(), false, ref timeSeriesMin);
                        dsOverall = apiContext.getRecentSeriesByHours(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), "212", days, hours, aggregateFunction, timeZoneOffset.ToString(), false, ref timeSeriesMin);
                        DataTable dPeakInrush = getPeakInrush(dsPeak, dsInrush, dsOverall);
                        ds.Tables.Add(dPeakInrush);
                    }
                    else
                    {
                        ds = apiContext.getRecentSeriesByHours(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), belmemexMlocTypeId.ToString(), days, hours, aggregateFunction, timeZoneOffset.ToString(), false, ref timeSeriesMin);
                    }
                }

                // Only the first table of the gap-filled result is read below.
                DataSet dsFillGaps = setGapsInDataSetHours(ds,days,hours);

                int _i = 0;
                foreach (DataRow dR in dsFillGaps.Tables[0].Rows)
                {
                    DateTime dateTime;
                    // The TryParse result is not checked; on failure dateTime stays
                    // DateTime.MinValue, and that date is what gets written.
                    var d1 = DateTime.TryParse(dR["interval"].ToString(), out dateTime);
                    // ToShortDateString uses the current culture, so the interval column holds
                    // only a culture-formatted date, while og_interval keeps the raw interval
                    // value.
                    var s1 = dateTime.ToShortDateString();

                    dsTableForWriteXML.Tables[0].Rows.Add(s1, dR["Value"], dR["interval"]);
                    _i++;
                }

                StringWriter sw = new StringWriter();
                // IgnoreSchema writes rows only, with no inline XSD, so every column is read back
                // as plain text.
                dsTableForWriteXML.WriteXml(sw, XmlWriteMode.IgnoreSchema);
                string TimeSeriesDataForWriteXML = sw.ToString();

                // The XML string is passed through Base64Encode before it is stored, so callers
                // must decode data before parsing it as XML.
                PDMATS.data = Base64Encode(TimeSeriesDataForWriteXML); 




            }
            catch (Exception ex)
            {
                throw;
            }

            return PDMATS;

        }
    }
}
