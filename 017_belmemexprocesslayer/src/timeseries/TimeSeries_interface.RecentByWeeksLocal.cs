/*
 * Fetches a recent span of weekly time-series values for one id, as a segment or not, and packs
 * them into a TimeSeries object. Rows come from apiContext.getRecentSeriesByWeeks or, for type id
 * 999, from three such calls merged by getPeakInrush. They then pass through setGapsInDataSetWeeks
 * and are copied into a fixed three-column table. That table is written as XML and passed through
 * Base64Encode into the data field, so callers must decode it and parse XML to read values.
 */
using System;
using System.Data;
using System.IO;
using static ProcessLayerDef.TimeSeries.TimeSeries;

namespace belmemex.processlayer.timeseries
{
    public partial class TimeSeries_interface
    {
       
        /// <summary>
        /// Sets the header fields from the arguments first, then builds data; any exception reaches
        /// the caller.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getRecentSeriesByWeeks_local(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int weeks, int testTypeID, int timeZoneOffset,int aggregateFunction,bool isSegment)
        {
            ProcessLayerDef.TimeSeries.TimeSeries returningObject = new ProcessLayerDef.TimeSeries.TimeSeries();
            try
            {
                returningObject.UUID = UUID;
                returningObject.type = ProcessLayerDef.TimeSeries.TimeSeriesType.GENERIC;
                // The returned header carries the requested ids and test type.
                returningObject.belmemexMlocTypeId = belmemexMlocTypeId;
                returningObject.belmemexAsSectId = belmemexAsSectId;
                returningObject.testTypeId = testTypeID;

                DataSet inDataSet = new DataSet();
                DataSet inDataSetOriginal = new DataSet();
                // The table name and the column names become element names in the XML written
                // below, so renaming them changes the payload format; columns added by name alone
                // hold strings.
                DataTable  inDataTable = new DataTable("q_belmemex_time_series_data");
                inDataTable.Columns.Add("interval");
                inDataTable.Columns.Add("Value");
                inDataTable.Columns.Add("og_interval");
                inDataSetOriginal.Tables.Add(inDataTable);
                returningObject.data = "";
                string errorMsg1 = "";
                // isSegment only decides whether the UUID goes in the first or the second argument
                // of the fetch; the other is passed empty.
                if (isSegment)
                {
                    // Type id 999 is not queried directly: series for ids 210, 211 and 212 are
                    // fetched separately and getPeakInrush turns them into the single table added
                    // here.
                    if (belmemexMlocTypeId == 999)
                    {
                        DataSet inDataSet1 = new DataSet();
                        DataSet inDataSet2 = new DataSet();
                        DataSet inDataSet3 = new DataSet();
                        // All three calls share errorMsg1 by reference, so each call may overwrite
                        // the message left by the one before.
                        inDataSet1 = apiContext.getRecentSeriesByWeeks("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), "210", weeks, aggregateFunction, timeZoneOffset.ToString(), false, ref errorMsg1);
                        inDataSet2 = apiContext.getRecentSeriesByWeeks("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), "211", weeks, aggregateFunction, timeZoneOffset.ToString(), false, ref errorMsg1);
                        inDataSet3 = apiContext.getRecentSeriesByWeeks("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), "212", weeks, aggregateFunction, timeZoneOffset.ToString(), false, ref errorMsg1);
                        DataTable inDataTable1 = getPeakInrush(inDataSet1, inDataSet2, inDataSet3);
                        inDataSet.Tables.Add(inDataTable1);
                    }
                    else
                    {
                        inDataSet = apiContext.getRecentSeriesByWeeks("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), belmemexMlocTypeId.ToString(), weeks, aggregateFunction, timeZoneOffset.ToString(), false, ref errorMsg1);
                    }
                }
                else
                {
                    if (belmemexMlocTypeId == 999)
                    {
                        DataSet inDataSet1 = new DataSet();
                        DataSet inDataSet2 = new DataSet();
                        DataSet inDataSet3 = new DataSet();
                        inDataSet1 = apiContext.getRecentSeriesByWeeks(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), "210", weeks, aggregateFunction, timeZoneOffset.ToString(), false, ref errorMsg1);
                        inDataSet2 = apiContext.getRecentSeriesByWeeks(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), "211", weeks, aggregateFunction, timeZoneOffset.ToString(), false, ref errorMsg1);
                        inDataSet3 = apiContext.getRecentSeriesByWeeks(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), "212", weeks, aggregateFunction, timeZoneOffset.ToString(), false, ref errorMsg1);
                        DataTable inDataTable1 = getPeakInrush(inDataSet1, inDataSet2, inDataSet3);
                        inDataSet.Tables.Add(inDataTable1);
                    }
                    else
                    {
                        inDataSet = apiContext.getRecentSeriesByWeeks(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), belmemexMlocTypeId.ToString(), weeks, aggregateFunction, timeZoneOffset.ToString(), false, ref errorMsg1);
                    }
                }
                // Only the first table of this result is read below, so it must have interval and
                // Value columns.
                DataSet output1 = setGapsInDataSetWeeks(inDataSet, weeks);
                int datasetRows = 0;
                foreach (DataRow row in output1.Tables[0].Rows)
                {
                    // If the interval text does not parse, dateValue stays DateTime.MinValue and
                    // that date's short form is stored without any error.
                    var dt = DateTime.TryParse(row["interval"].ToString(), out var dateValue);
                    // The short date format follows the current culture, so the stored interval
                    // text can differ between machines.
                    string shortdate = dateValue.ToShortDateString();
                    // interval keeps only the date while og_interval keeps the raw value, so rows
                    // from the same day share an interval and differ only in og_interval.
                    inDataSetOriginal.Tables[0].Rows.Add(shortdate, row["Value"], row["interval"]);
                    datasetRows = datasetRows + 1;

                }
                StringWriter objSW = new StringWriter();
                // WriteXml with a writer and no mode writes the rows without an inline schema.
                inDataSetOriginal.WriteXml(objSW);
                string returndXml = objSW.ToString();
                returningObject.data = Base64Encode(returndXml);
            }
            catch (Exception exc)
            {
                throw ;
            }

            // Reached only when every step above succeeded.
            return returningObject;

        }

    }

}
