/*
 * Fetches week-based time series either from a remote web API or from local data access, chosen
 * per call by apiContext.connectToken.isWebServices. In the web branch each public method builds a
 * slash-separated route from its arguments, sends it through runAPICall and deserializes the JSON
 * reply into a TimeSeries. Otherwise it hands off to a matching _local method. The two _local
 * methods shown fill in the identifying fields, query a DataSet through
 * apiContext.getPreviousSeriesByWeeks, and store that DataSet as Base64-encoded XML in data. All
 * methods share the apiContext field and rethrow any exception unchanged.
 */
using System;
using System.Collections.Generic;
using ProcessLayerDef.TimeSeries;
using Newtonsoft.Json;
using belmemex.util;
using System.Data;
using System.IO;

namespace belmemex.processlayer.timeseries
{
    public partial class TimeSeries_interface
    {
        /// <summary>
        /// Fetches the latest weeks of a series on a segment; unlike the previous and newer routes,
        /// this route sends 0 and the placeholder NA in the flag and event-date slots.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getRecentSeriesByWeeksOnSegment(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int testTypeID, int weeks, int timeZoneOffset, int aggregateFunction)
        {
            ProcessLayerDef.TimeSeries.TimeSeries retTS;
            try
            {

                retTS = new ProcessLayerDef.TimeSeries.TimeSeries();
                if (apiContext.connectToken.isWebServices)
                {
                    int reqType = 1;
                    // For example, UUID "abc", ids 5 and 7, test type 2, 4 weeks, offset 60 and
                    // function 1 give
                    // "api/timeseries/recentseriesbyweeks/segment/abc/5/7/2/4/0/NA/60/1".
                    string uri = "api/timeseries/recentseriesbyweeks/segment/" + UUID + "/" + belmemexMlocTypeId.ToString() + "/" + belmemexAsSectId.ToString() + "/" 
                        + testTypeID.ToString() + "/" + weeks.ToString() + "/" + 0.ToString() + "/NA/" + timeZoneOffset.ToString() + "/" + aggregateFunction.ToString();
                    webAPIInterfaces webAPICall = new webAPIInterfaces();
                    // apiContext is passed by ref, so the call may update the context that every
                    // other method here reads.
                    string ret = webAPICall.runAPICall(ref apiContext, reqType, uri);
                    retTS = JsonConvert.DeserializeObject<ProcessLayerDef.TimeSeries.TimeSeries>(ret);
                }
                else
                {
                    // The local call takes weeks before testTypeID, the reverse of this method's
                    // own parameter order, and ends with true.
                    retTS = getRecentSeriesByWeeks_local(UUID, belmemexMlocTypeId, belmemexAsSectId, weeks, testTypeID, timeZoneOffset, aggregateFunction, true);
                }


            }
            catch (Exception e)
            {
                // The bare throw keeps the original stack trace, so callers see the raw failure
                // from the HTTP call, the JSON parse or the local query.
                throw;
            }

            return retTS;

        }

        /// <summary>
        /// Asset-level fetch of the weeks before lastevent; the test type is not a parameter and is
        /// always sent as 13.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getPreviousSeriesByWeeks(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int weeks, string lastevent, int timeZoneOffset, int aggregateFunction)
        {
            ProcessLayerDef.TimeSeries.TimeSeries retTS;
            try
            {
                retTS = new ProcessLayerDef.TimeSeries.TimeSeries();
                if (apiContext.connectToken.isWebServices)
                {
                    int reqType = 1;
                    // lastevent goes through urlEventDate before it is placed in the path. The
                    // fixed "/13/" is the test type and the "/1/" fills the slot where the recent
                    // route sends 0.
                    string uri = "api/timeseries/previousseriesbyweeks/asset/" + UUID + "/" + belmemexMlocTypeId.ToString() + "/" + belmemexAsSectId.ToString() + "/13/" + weeks.ToString() + "/1/"
                        + urlEventDate(lastevent) + "/" + timeZoneOffset.ToString() + "/" + aggregateFunction.ToString();

                    webAPIInterfaces webAPICall = new webAPIInterfaces();
                    string ret = webAPICall.runAPICall(ref apiContext, reqType, uri);
                    retTS = JsonConvert.DeserializeObject<ProcessLayerDef.TimeSeries.TimeSeries>(ret);
                }
                else
                {
                    retTS = getPreviousSeriesByWeeks_local(UUID, belmemexMlocTypeId, belmemexAsSectId, weeks, lastevent, timeZoneOffset, aggregateFunction);
                }


            }
            catch (Exception e)
            {
                throw;
            }

            return retTS;

        }


        /// <summary>
        /// Builds the series for an asset without a server. It is tagged computed, while the
        /// segment version below is tagged measurement.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getPreviousSeriesByWeeks_local(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int weeks, string lastevent, int timeZoneOffset, int aggregateFunction)
        {
            ProcessLayerDef.TimeSeries.TimeSeries retTS = new ProcessLayerDef.TimeSeries.TimeSeries();
            try
            {
                retTS.UUID = UUID;
                retTS.type = ProcessLayerDef.TimeSeries.TimeSeriesType.computed;
                retTS.belmemexMlocTypeId = belmemexMlocTypeId;
                retTS.belmemexAsSectId = belmemexAsSectId;
                retTS.testTypeId = 13;
                System.Data.DataSet dsPrev = new DataSet();
                retTS.data = "";

                string sDate = "";
                // The UUID goes in the first argument and an empty string in the second; the
                // segment version swaps these two, which is all that separates the asset query
                // from the segment query.
                dsPrev = apiContext.getPreviousSeriesByWeeks(UUID, "", belmemexAsSectId.ToString(), "13", belmemexMlocTypeId.ToString(),
                                                                weeks, lastevent, aggregateFunction, timeZoneOffset.ToString(), false, ref sDate);

                StringWriter sw = new StringWriter();
                // IgnoreSchema writes only the table rows, not column types, so whoever reads data
                // must already know the column layout.
                dsPrev.WriteXml(sw, XmlWriteMode.IgnoreSchema);
                string xmlData = sw.ToString();
                // The XML is stored as Base64 text, so a consumer has to decode it before parsing
                // the rows.
                retTS.data = Base64Encode(xmlData);

            }
            catch (Exception e)
            {
                throw;
            }

            return retTS;
        }


        /// <summary>
        /// Segment-level counterpart of getPreviousSeriesByWeeks; it differs only in the "segment"
        /// route and the local method it delegates to.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getPreviousSeriesByWeeksOnSegment(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int weeks, string lastevent, int timeZoneOffset, int aggregateFunction)
        {
            ProcessLayerDef.TimeSeries.TimeSeries retTS;
            try
            {
                retTS = new ProcessLayerDef.TimeSeries.TimeSeries();
                if (apiContext.connectToken.isWebServices)
                {
                    int reqType = 1;
                    string uri = "api/timeseries/previousseriesbyweeks/segment/" + UUID + "/" + belmemexMlocTypeId.ToString() + "/" + belmemexAsSectId.ToString() + "/13/" + weeks.ToString() + "/1/"
                        + urlEventDate(lastevent) + "/" + timeZoneOffset.ToString() + "/" + aggregateFunction.ToString();

                    webAPIInterfaces webAPICall = new webAPIInterfaces();
                    string ret = webAPICall.runAPICall(ref apiContext, reqType, uri);
                    retTS = JsonConvert.DeserializeObject<ProcessLayerDef.TimeSeries.TimeSeries>(ret);
                }
                else
                {
                    retTS = getPreviousSeriesByWeeksOnSegment_local(UUID, belmemexMlocTypeId, belmemexAsSectId, weeks, lastevent, timeZoneOffset, aggregateFunction);
                }


            }
            catch (Exception e)
            {
                throw;
            }

            return retTS;
        }

        public ProcessLayerDef.TimeSeries.TimeSeries getPreviousSeriesByWeeksOnSegment_local(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int weeks, string lastevent, int timeZoneOffset, int aggregateFunction)
        {
            ProcessLayerDef.TimeSeries.TimeSeries retTS = new ProcessLayerDef.TimeSeries.TimeSeries();
            try
            {
                retTS.UUID = UUID;
                // Tagged measurement here, while the asset version sets computed, even though both
                // run the same query.
                retTS.type = ProcessLayerDef.TimeSeries.TimeSeriesType.measurement;
                retTS.belmemexMlocTypeId = belmemexMlocTypeId;
                retTS.belmemexAsSectId = belmemexAsSectId;
                retTS.testTypeId = 13;
                System.Data.DataSet dsPrev = new DataSet();
                retTS.data = "";

                string sDate = "";
                // An empty first argument and the UUID in the second make this a segment query
                // rather than an asset query.
                dsPrev = apiContext.getPreviousSeriesByWeeks("", UUID, belmemexAsSectId.ToString(), "13", belmemexMlocTypeId.ToString(),
                                                                weeks, lastevent, aggregateFunction, timeZoneOffset.ToString(), false, ref sDate);

                StringWriter sw = new StringWriter();
                dsPrev.WriteXml(sw, XmlWriteMode.IgnoreSchema);
                string xmlData = sw.ToString();
                retTS.data = Base64Encode(xmlData);

            }
            catch (Exception e)
            {
                throw;
            }

            return retTS;
        }

        /// <summary>
        /// Fetches the weeks after firstevent for an asset. Unlike the previous methods, it takes
        /// testTypeID from the caller and formats the event date itself instead of using
        /// urlEventDate.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries getNewerSeriesByWeeks(string UUID, int belmemexMlocTypeId, int belmemexAsSectId, int testTypeID, int weeks, 
                                                                           string firstevent, int timeZoneOffset, int aggregateFunction)
        {
            ProcessLayerDef.TimeSeries.TimeSeries retTS;
            try
            {
                retTS = new ProcessLayerDef.TimeSeries.TimeSeries();
                if (apiContext.connectToken.isWebServices)
                {
                    // A null date becomes NA, the same placeholder the recent route sends when it
                    // has no event.
                    if(firstevent == null) {
                        firstevent = "NA";
                    }
                    // The eventTime may have been passed in in yyyy-MM-ddThh:mm:ss format (ISO 8601), if appropriate convert it
                    if(firstevent.Contains("T") && firstevent.Length == 19) {
                        // Each Remove shifts later characters left, which is why the indexes are
                        // 4, 6, 11 and 13. "yyyy-MM-ddThh:mm:ss" loses both dashes and both colons
                        // and becomes the 15-character "yyyyMMddThhmmss", keeping the T. Any
                        // 19-character string containing a T is cut at these same positions,
                        // whatever its other characters.
                        firstevent = firstevent.Remove(4,1);
                        firstevent = firstevent.Remove(6,1);
                        firstevent = firstevent.Remove(11,1);
                        firstevent = firstevent.Remove(13,1);
                    }

                    int reqType = 1;
                    string uri = "api/timeseries/newerseriesbyweeks/asset/" + UUID + "/" + belmemexMlocTypeId.ToString() + "/" + belmemexAsSectId.ToString() + "/"
                        + testTypeID.ToString()  + "/" + weeks.ToString() + "/" + 1.ToString() + "/" + firstevent + "/" + timeZoneOffset.ToString()
                        + "/" + aggregateFunction.ToString();
                    webAPIInterfaces webAPICall = new webAPIInterfaces();
                    string ret = webAPICall.runAPICall(ref apiContext, reqType, uri);
                    retTS = JsonConvert.DeserializeObject<ProcessLayerDef.TimeSeries.TimeSeries>(ret);
                }
                else
                {
                    // The local branch gets firstevent exactly as passed, including null, because
                    // the NA substitution and reformatting happen only in the web branch. weeks
                    // precedes testTypeID here as well, and the final flag is false.
                    retTS = getNewerSeriesByWeeks_local(UUID, belmemexMlocTypeId, belmemexAsSectId, weeks, testTypeID, firstevent, timeZoneOffset, aggregateFunction,false);
                }


            }
            catch (Exception e)
            {
                throw;
            }

            return retTS;
        }

    }
}
