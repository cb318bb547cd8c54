/*
 * Builds a numeric TimeSeries for a recent window of hours and minutes. Rows come from apiContext,
 * or, when the type id is 999, from three queries whose results getPeakInrush merges into one
 * table. setGapsInDataSetMinutes then fills gaps in that data, and each row is reshaped into a
 * three-column table. That table is written as XML without a schema and passed through
 * Base64Encode into the series' data string.
 */
using System;
using System.Data;
using System.IO;
using System.IO.Compression;

using ProcessLayerDef;
using ProcessLayerDef.TimeSeries;
using Microsoft.CSharp.RuntimeBinder;


namespace belmemex.processlayer.timeseries
{
    public partial class TimeSeries_interface
    {        
        /// <summary>
        /// hours and minutes set both the query window and the gap filling. aggregateFunction is
        /// passed through unchanged, and timeZoneOffset is passed as a string.
        /// </summary>
        public TimeSeries getRecentSeriesByMinutes_local(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int hours, int minutes, int testTypeID, int timeZoneOffset, int aggregateFunction, bool isSegment)
        {
                        
            TimeSeries aa = new TimeSeries();


            try
            {
                aa.UUID = UUID;
                aa.type = TimeSeriesType.Numeric;
                aa.belmemexMlocTypeId = belmemexMlocTypeId;
                aa.belmemexAsSectId = belmemexAsSectId;
                aa.testTypeId = testTypeID;
               
               DataSet ds = new DataSet();
               DataSet dsReturn = new DataSet();

                // WriteXml names each row element after this table. og_interval keeps the raw
                // interval text beside the formatted time.
                DataTable tempTable = new DataTable("q_belmemex_time_series_data");
                tempTable.Columns.Add("interval");
                tempTable.Columns.Add("Value");
                tempTable.Columns.Add("og_interval");

                dsReturn.Tables.Add(tempTable);   

                // data stays empty until serialization finishes. Any exception is rethrown, so the
                // caller gets either a finished series or an exception.
                aa.data = "";
                string errorXml = "";

                // isSegment picks which argument slot receives UUID: the second slot for segments,
                // the first otherwise, with the other slot left empty.
                if (isSegment)
                {
                    // For 999, three queries for ids 210, 211 and 212 run over the same window.
                    // getPeakInrush merges their results, and that merged table becomes the only
                    // table in ds.
                    if (belmemexMlocTypeId == 999) 
                    {
                        DataSet ds_290ds = new DataSet();
                        DataSet ds_300ds = new DataSet();
                        DataSet ds_310ds = new DataSet();

                        ds_290ds = apiContext.getRecentSeriesByMinutes("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), "210",hours, minutes, aggregateFunction, timeZoneOffset.ToString(), false, ref errorXml);
                        ds_300ds = apiContext.getRecentSeriesByMinutes("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), "211", hours, minutes, aggregateFunction, timeZoneOffset.ToString(),false, ref errorXml);
                        ds_310ds = apiContext.getRecentSeriesByMinutes("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), "212", hours, minutes, aggregateFunction, timeZoneOffset.ToString(), false, ref errorXml);

                        DataTable tempTable1 = getPeakInrush(ds_290ds, ds_300ds, ds_310ds);
                        ds.Tables.Add(tempTable1);
                    }
                    else
                    {
                        ds = apiContext.getRecentSeriesByMinutes("", UUID, belmemexAsSectId.ToString(), testTypeID.ToString(), belmemexMlocTypeId.ToString(), hours, minutes, aggregateFunction, timeZoneOffset.ToString(), false, ref errorXml);
                    }
                }
                else 
                {
                    if (belmemexMlocTypeId == 999)
                    {
                        DataSet ds_290ds = new DataSet();
                        DataSet ds_300ds = new DataSet();
                        DataSet ds_310ds = new DataSet();

                        ds_290ds = apiContext.getRecentSeriesByMinutes(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), "210", hours, minutes, aggregateFunction, timeZoneOffset.ToString(), false, ref errorXml);
                        ds_300ds = apiContext.getRecentSeriesByMinutes(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), "211", hours, minutes, aggregateFunction, timeZoneOffset.ToString(), false, ref errorXml);
                        ds_310ds = apiContext.getRecentSeriesByMinutes(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), "212", hours, minutes, aggregateFunction, timeZoneOffset.ToString(), false, ref errorXml);

                        DataTable tempTable1 = getPeakInrush(ds_290ds, ds_300ds, ds_310ds);
                        ds.Tables.Add(tempTable1);
                        
                    }
                    else
                    {
                        ds = apiContext.getRecentSeriesByMinutes(UUID, "", belmemexAsSectId.ToString(), testTypeID.ToString(), belmemexMlocTypeId.ToString(), hours, minutes, aggregateFunction, timeZoneOffset.ToString(), false, ref errorXml);
                    }
                }
                
                // Only the first table of the gap-filled set is read below, for both the 999 path
                // and the single-query path.
                DataSet ds2 = setGapsInDataSetMinutes(ds,hours,minutes);
                
                int i = 0;
                foreach (DataRow row in ds2.Tables[0].Rows)
                {
                    DateTime dt;
                    // A failed parse leaves dt at DateTime.MinValue, so the row is still added,
                    // labelled with a midnight time, instead of being skipped.
                    DateTime.TryParse(row["interval"].ToString(), out dt);

                    // ToShortTimeString follows the current culture, so 14:05 may appear as 2:05
                    // PM. The unformatted value is kept in og_interval.
                    string interval = dt.ToShortTimeString();

                    dsReturn.Tables[0].Rows.Add(new object[] { interval, row["Value"], row["interval"] });
                    i++;
                }
                
                StringWriter sw = new StringWriter();
                // IgnoreSchema writes only the rows with no inline XSD. Base64Encode then turns
                // the resulting string into data.
                dsReturn.WriteXml(sw, XmlWriteMode.IgnoreSchema);
                string str = sw.ToString();
                aa.data = Base64Encode(str);
                
            }
            catch (Exception)
            {
                throw;
            }

            return aa;
        }
    }

    
}
