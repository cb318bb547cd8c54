/*
 * Builds time-series results for the partial TimeSeries_interface class. The segment query asks
 * apiContext for newer series rows, copies them into a three-column table, serialises that table
 * to schema-less XML and stores it Base64-encoded in the returned TimeSeries.data. The two
 * installation lookups choose their path from apiContext.connectToken.isWebServices. When it is
 * set, they call a web API route ending in the time zone offset and deserialise the JSON reply
 * into a TimeSeries; otherwise they delegate to the matching _local method.
 */
using System;
using System.Data;
using System.IO;
using ProcessLayerDef.TimeSeries;
using Newtonsoft.Json;
using belmemex.util;


namespace belmemex.processlayer.timeseries
{
    public partial class TimeSeries_interface
    {
        #region Time Series Functions

        /// <summary>
        /// Returns a LIVELINDEX series whose data field holds the rows as encoded XML. A null or
        /// empty query result still yields a payload, holding the empty table.
        /// </summary>
        public TimeSeries getNewerSeriesByTicksOnSegment_local(string UUID,
                                                               string belmemexMlocTypeId,
                                                               string belmemexAsSectId,
                                                               int testtypeid,
                                                               int hours,
                                                               string firstEvent,
                                                               string timeZoneOffset)
        {
            TimeSeries ans = new TimeSeries();

            try
            {
                ans.UUID = UUID;
                ans.type = TimeSeriesType.LIVELINDEX;
                ans.belmemexMlocTypeId = 0;
                ans.belmemexAsSectId = 0;
                ans.testTypeId = testtypeid;

                DataSet ds,
                        dsw;
                DataTable dt;
                string moretemps;

                ds = new DataSet();
                dsw = new DataSet();
                // The table name becomes each row's element name in the written XML, and the
                // column names become its child element names, so anything parsing data depends on
                // them.
                dt = new DataTable("q_belmemex_time_series_data");
                dt.Columns.Add("interval");
                dt.Columns.Add("Value");
                dt.Columns.Add("og_interval");
                dsw.Tables.Add(dt);

                ans.data = "";
                moretemps = "";
                // Arguments follow the context call's order, not this method's: the section id
                // comes before the test type id, which is passed as text, and the mloc type id
                // comes after it.
                ds =
                    apiContext.getNewerSeriesByTicks("",
                                                UUID,
                                                belmemexAsSectId, 
                                                testtypeid.ToString(),
                                                belmemexMlocTypeId, 
                                                hours, 
                                                firstEvent, 
                                                timeZoneOffset, 
                                                false,
                                                ref moretemps);

                // copy data rows to the output table
                if (ds != null)
                {
                    // Only the first table of the result is read. A null set or a set with no
                    // tables leaves the output table without rows.
                    if (ds.Tables.Count > 0)
                    {
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            // Each row's interval fills both interval and og_interval, so the two
                            // columns start equal, and Value is copied unchanged.
                            dsw.Tables[0].Rows.Add(new object[] { dr["interval"], dr["Value"], dr["interval"] });
                        }
                    }
                }

                StringWriter sw = new StringWriter();

                // IgnoreSchema writes only the data with no inline XSD, so a reader must already
                // know the three column names.
                dsw.WriteXml(sw, XmlWriteMode.IgnoreSchema);
                string recvdXml = sw.ToString();
                // Only the encoded form of the XML is kept in data.
                ans.data = Base64Encode(recvdXml);
            }
            catch (Exception)
            {
                throw;
            }
            return ans;
        }

        #endregion


        #region ---- installation ----

        /// <summary>
        /// Gets series installation by asset id
        /// </summary>
        public TimeSeries getInstallationByAsset(string timeZoneOffset)
        {
            TimeSeries ans;
            try
            {
                // This instance is replaced on either branch below.
                ans = new TimeSeries();

                // The connection token picks the transport: web services go through runAPICall,
                // and anything else is handled in process by the _local method.
                if (apiContext.connectToken.isWebServices) {

                    int transType = 1;
                    // The offset is appended unescaped as the last path segment, so an offset of
                    // "+05:00" gives api/timeseries/installationbyasset/asset/+05:00.
                    string strAPPEND = "api/timeseries/installationbyasset/asset/"+ timeZoneOffset;
                    webAPIInterfaces _WAPI = new webAPIInterfaces();
                    // apiContext is passed by ref, so the call may replace the context this
                    // instance holds.
                    string response = _WAPI.runAPICall(ref apiContext, transType, strAPPEND);
                    // The deserialised object replaces the TimeSeries created above, so nothing
                    // set on it earlier survives.
                    ans = JsonConvert.DeserializeObject<TimeSeries>(response);
                }
                else {
                    ans = getInstallationByAsset_local(timeZoneOffset);
                }

            }
            catch (Exception)
            {
                throw;
            }

            return ans;
        }


        ///<summary>
        ///  local implement for getInstallationByAsset
        ///</summary>
        public TimeSeries getInstallationByAsset_local(string timeZoneOffset)
        {
            TimeSeries ans = new TimeSeries();
            try
            {
            }
            catch (Exception)
            {
                throw;
            }

            return ans;
        }

        /// <summary>
        /// Gets Series Installation by Segment index and zoneOffset
        /// </summary>
		public TimeSeries getInstallationBySegment(string timeZoneOffset)
		{
			TimeSeries ans;
			try
			{
				ans = new TimeSeries();
                if (apiContext.connectToken.isWebServices) {
                    int transType = 1;
                    // The same pattern as the asset lookup, with the raw offset appended after the
                    // segment route.
                    string strAPPEND = "api/timeseries/installationbysegment/segment/" + timeZoneOffset;
                    webAPIInterfaces _WAPI = new webAPIInterfaces();
                    string response = _WAPI.runAPICall(ref apiContext, transType, strAPPEND);
                    // push to the ans variable
                    ans = JsonConvert.DeserializeObject<TimeSeries>(response);
                }
                else {
                    // The local path receives the same offset string unchanged.
                    ans = getInstallationBySegment_local(timeZoneOffset);
                }
            }
			catch (Exception)
			{
				throw;
			}

			return ans;
		}

        /// <summary>
        ///     local implement for getInstallationBySegment
        /// </summary>
		public TimeSeries getInstallationBySegment_local(string timeZoneOffset)
		{
			TimeSeries ans = new TimeSeries();
			try
			{
			}
			catch (Exception)
			{
				throw;
			}

			return ans;
		}

        #endregion // ------ Installation --------

    }
}
