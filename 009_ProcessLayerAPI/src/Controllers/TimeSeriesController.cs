/*
 * Serves one Web API GET endpoint that fetches a time series and returns it as a JSON string. The
 * route's apiroute segment picks the window unit (ticks, weeks, days, hours or minutes) and
 * direction (recent, previous or newer), and the type segment picks the asset or segment variant.
 * Before dispatch, the eventDate segment is normalised: the "NA" placeholder becomes empty, and a
 * compact timestamp gets dashes and colons. The processlayer component is looked up by name on
 * every request, and all calls on it are dynamic. Whatever object the chosen method returns is
 * serialised with Json.NET.
 */
using System;
using System.Linq;
using System.Web;
using System.Web.Http;

using Newtonsoft.Json;
using ProcessLayerAPI.Models;
using System.Net.Http;
using System.Web.Http.Controllers;

namespace ProcessLayerAPI.Controllers
{
    /// <summary>
    /// Combined with the Route template below, a request path reads
    /// api/timeseries/{apiroute}/{type}/{uuid}/ followed by eight numeric or date segments, in the
    /// same order as Get's parameters.
    /// </summary>
    [System.Web.Http.RoutePrefix("api/timeseries")]

    public class TimeSeriesController : ApiController
    {
        /// <summary>
        /// Set once per controller instance from PdlClassSingleton.GetPdl(). Because it is typed
        /// dynamic, any member used on it is bound at run time.
        /// </summary>
        private dynamic Pdl = PdlClassSingleton.GetPdl();

        /// <summary>
        /// All eleven segments are required by this template. A caller with no event date must
        /// still send a segment, which is why the literal "NA" is accepted and mapped to an empty
        /// string below.
        /// </summary>
        [System.Web.Http.Route("{apiroute}/{type}/{uuid}/{pdmamloctypeid}/{pdmaassectid}/{testtypeid}/{duration}/{interval}/{eventDate}/{timezoneoffset}/{aggregatefunction}")]
        public string Get(string apiroute, string type, string uuid, int pdmamloctypeid, int pdmaassectid, int testtypeid, int duration, int interval, string eventDate, int timezoneoffset, int aggregatefunction)
        {
            string jsonstring = string.Empty;
            // The component is fetched by name on each call. Being dynamic, every method name and
            // argument list used on it below is checked only at run time.
            dynamic processlayer = webUI.getComponentRef("processlayer");
            // This is the fallback result. When type is neither "asset" nor "segment", no branch
            // reassigns it, so this TimeSeries member is what gets serialised and returned.
            dynamic resultopbject = processlayer.TimeSeries;

            try
            {
                // "NA" stands in for an absent date because a route segment cannot be empty. The
                // resulting empty string fails the length test below and is passed to the data
                // layer as "".
                if (eventDate == "NA")
                {
                    eventDate = "";
                }

            
                // A 15-character value with a T is taken as the compact form YYYYMMDDTHHMMSS. Each
                // insert index counts the characters added before it. Inserting at 4 gives
                // YYYY-MMDDTHHMMSS, at 7 gives YYYY-MM-DDTHHMMSS, at 13 gives YYYY-MM-DDTHH:MMSS,
                // and at 16 gives YYYY-MM-DDTHH:MM:SS (19 characters). The T may be anywhere in
                // the string, and values of any other length pass through unchanged.
                if (eventDate.Contains("T") && eventDate.Length == 15)
                {
                    eventDate = eventDate.Insert(4, "-");
                    eventDate = eventDate.Insert(7, "-");
                    eventDate = eventDate.Insert(13, ":");
                    eventDate = eventDate.Insert(16, ":");
                }

                // apiroute and type are compared as exact, case-sensitive strings, so
                // "RecentSeriesByTicks" or "Asset" match nothing.
                switch (apiroute) // Different APIRoute will call different datalayer method
                {

                    #region Last/First method

                    // The recent variants take no eventDate and work back from the latest data,
                    // while the previous and newer variants are anchored on the normalised
                    // eventDate.
                    case "recentseriesbyticks":
                        // Get the last certain ticks of events
                        if (type == "asset")
                        {
                            // The dynamic call binds by position and runtime argument types.
                            // Reordering these arguments or changing an int to a string selects a
                            // different method, or fails with a runtime binder error inside the
                            // try.
                            resultopbject = processlayer.TimeSeries_interface.getRecentSeriesByTicks(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, interval, timezoneoffset, aggregatefunction);
                        }
                        else if (type == "segment")
                        {
                            resultopbject = processlayer.TimeSeries_interface.getRecentSeriesByTicksOnSegment(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, interval, timezoneoffset, aggregatefunction);
                        }
                        break;

                    case "previousseriesbyticks":
                        // Get the previous certain ticks of event backwards
                        if (type == "asset")
                        {
                            resultopbject = processlayer.TimeSeries_interface.getPreviousSeriesByTicks(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, interval, eventDate, timezoneoffset, aggregatefunction);
                        }
                        else if (type == "segment")
                        {
                            resultopbject = processlayer.TimeSeries_interface.getPreviousSeriesByTicksOnSegment(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, interval, eventDate,  timezoneoffset, aggregatefunction);
                        }
                        break;

                    case "newerseriesbyticks":
                        // Get the potential new data forwards
                        if (type == "asset")
                        {
                            resultopbject = processlayer.TimeSeries_interface.getNewerSeriesByTicks(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, interval, eventDate, timezoneoffset, aggregatefunction);
                        }
                        else if (type == "segment")
                        {
                            resultopbject = processlayer.TimeSeries_interface.getNewerSeriesByTicksOnSegment(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration,interval,  eventDate,  timezoneoffset, aggregatefunction);
                        }
                        break;

                    #endregion

                    #region Weeks/Days/Hours


                    // Unlike the tick, hour and minute cases, the week and day cases pass no
                    // interval argument.
                    case "recentseriesbyweeks":
                        // Get the last certain weeks of events
                        if (type == "asset")
                        {
                            resultopbject = processlayer.TimeSeries_interface.getRecentSeriesByWeeks(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, timezoneoffset, aggregatefunction);
                        }
                        else if (type == "segment")
                        {
                            resultopbject = processlayer.TimeSeries_interface.getRecentSeriesByWeeksOnSegment(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, timezoneoffset, aggregatefunction);
                        }
                        break;

                    case "previousseriesbyweeks":
                        // Get the previous certain weeks of event backwards
                        if (type == "asset")
                        {
                            // The previous-by-weeks methods take eventDate but no test type or
                            // interval.
                            resultopbject = processlayer.TimeSeries_interface.getPreviousSeriesByWeeks(uuid, pdmamloctypeid, pdmaassectid, duration, eventDate, timezoneoffset, aggregatefunction);
                        }
                        else if (type == "segment")
                        {
                            // The segment variant matches the asset call above: it has eventDate
                            // but no testtypeid or interval.
                            resultopbject = processlayer.TimeSeries_interface.getPreviousSeriesByWeeksOnSegment(uuid, pdmamloctypeid, pdmaassectid, duration, eventDate, timezoneoffset, aggregatefunction);
                        }
                        break;

                    case "newerseriesbyweeks":
                        // Get the potential new data forwards
                        if (type == "asset")
                        {
                            // Newer-by-weeks passes testtypeid, which previous-by-weeks leaves
                            // out, so the two directions are not symmetric.
                            resultopbject = processlayer.TimeSeries_interface.getNewerSeriesByWeeks(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, eventDate, timezoneoffset, aggregatefunction);
                        }
                        else if (type == "segment")
                        {
                            resultopbject = processlayer.TimeSeries_interface.getNewerSeriesByWeeksOnSegment(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, eventDate,  timezoneoffset, aggregatefunction);
                        }
                        break;

                    case "recentseriesbydays":
                        // Get the last certain days of events
                        if (type == "asset")
                        {
                            resultopbject = processlayer.TimeSeries_interface.getRecentSeriesByDays(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, timezoneoffset, aggregatefunction);
                        }
                        else if (type == "segment")
                        {
                            resultopbject = processlayer.TimeSeries_interface.getRecentSeriesByDaysOnSegment(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, timezoneoffset, aggregatefunction);
                        }
                        break;

                    case "previousseriesbydays":
                        // Get the previous certain days of event backwards
                        if (type == "asset")
                        {
                            // Previous-by-days passes eventDate, and its ids as text.
                            resultopbject = processlayer.TimeSeries_interface.getPreviousSeriesByDays(uuid, pdmamloctypeid.ToString(), pdmaassectid.ToString(), duration, eventDate, timezoneoffset.ToString(), aggregatefunction.ToString());
                        }
                        else if (type == "segment")
                        {
                            // The segment variant also turns duration into a string, while the
                            // asset call above passes duration as an int. Because of dynamic
                            // binding, these runtime types decide which overload is used.
                            resultopbject = processlayer.TimeSeries_interface.getPreviousSeriesByDaysOnSegment(uuid, pdmamloctypeid.ToString(), pdmaassectid.ToString(), duration.ToString(), eventDate, timezoneoffset.ToString(), aggregatefunction.ToString());
                        }
                        break;

                    case "newerseriesbydays":
                        // Get the potential new data forwards
                        if (type == "asset")
                        {
                            resultopbject = processlayer.TimeSeries_interface.getNewerSeriesByDays(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration,  eventDate, timezoneoffset, aggregatefunction);
                        }
                        else if (type == "segment")
                        {
                            resultopbject = processlayer.TimeSeries_interface.getNewerSeriesByDaysOnSegment(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, eventDate, timezoneoffset, aggregatefunction);
                        }
                        break;

                    case "recentseriesbyhours":
                        // Get the last certain hours of events
                        if (type == "asset")
                        {
                            // Hour and minute windows pass interval in addition to duration, the
                            // same as ticks.
                            resultopbject = processlayer.TimeSeries_interface.getRecentSeriesByHours(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, interval, timezoneoffset, aggregatefunction);
                        }
                        else if (type == "segment")
                        {
                            resultopbject = processlayer.TimeSeries_interface.getRecentSeriesByHoursOnSegment(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, interval, timezoneoffset, aggregatefunction);
                        }
                        break;

                    case "previousseriesbyhours":
                        // Get the previous certain hours of event backwards
                        if (type == "asset")
                        {
                            // Previous-by-hours passes interval and eventDate, the same as newer.
                            resultopbject = processlayer.TimeSeries_interface.getPreviousSeriesByHours(uuid, pdmamloctypeid, pdmaassectid, duration, interval, eventDate, timezoneoffset, aggregatefunction);
                        }
                        else if (type == "segment")
                        {
                            // This argument list matches the asset call above: duration, interval
                            // and eventDate, with no testtypeid.
                            resultopbject = processlayer.TimeSeries_interface.getPreviousSeriesByHoursOnSegment(uuid, pdmamloctypeid, pdmaassectid, duration, interval, eventDate, timezoneoffset, aggregatefunction);
                        }
                        break;

                    case "newerseriesbyhours":
                        // Get the potential new data forwards
                        if (type == "asset")
                        {
                            resultopbject = processlayer.TimeSeries_interface.getNewerSeriesByHours(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, interval, eventDate, timezoneoffset, aggregatefunction);
                        }
                        else if (type == "segment")
                        {
                            resultopbject = processlayer.TimeSeries_interface.getNewerSeriesByHoursOnSegment(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, interval, eventDate, timezoneoffset, aggregatefunction);
                        }
                        break;

                    case "recentseriesbyminutes":
                        // Get the last certain minutes of events
                        if (type == "asset")
                        {
                            // Recent-by-minutes has the same argument list as recent-by-hours,
                            // with the unit implied only by the method name.
                            resultopbject = processlayer.TimeSeries_interface.getRecentSeriesByMinutes(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, interval, timezoneoffset, aggregatefunction);
                        }
                        else if (type == "segment")
                        {
                            resultopbject = processlayer.TimeSeries_interface.getRecentSeriesByMinutesOnSegment(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, interval, timezoneoffset, aggregatefunction);
                        }
                        break;

                    case "previousseriesbyminutes":
                        // Get the previous certain minutes of event backwards
                        if (type == "asset")
                        {
                            // Previous-by-minutes takes the test type after hours and minutes.
                            resultopbject = processlayer.TimeSeries_interface.getPreviousSeriesByMinutes(uuid, pdmamloctypeid, pdmaassectid, duration, interval, testtypeid, eventDate, timezoneoffset, aggregatefunction);
                        }
                        else if (type == "segment")
                        {
                            // Unlike the asset call above, the segment variant passes no
                            // testtypeid.
                            resultopbject = processlayer.TimeSeries_interface.getPreviousSeriesByMinutesOnSegment(uuid, pdmamloctypeid, pdmaassectid, duration, interval, eventDate, timezoneoffset, aggregatefunction);
                        }
                        break;

                    case "newerseriesbyminutes":
                        // Get the potential new data forwards
                        if (type == "asset")
                        {
                            resultopbject = processlayer.TimeSeries_interface.getNewerSeriesByMinutes(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, interval, eventDate, timezoneoffset, aggregatefunction);
                        }
                        else if (type == "segment")
                        {
                            // Newer-by-minutes on a segment keeps testtypeid, like every newer
                            // variant.
                            resultopbject = processlayer.TimeSeries_interface.getNewerSeriesByMinutesOnSegment(uuid, pdmamloctypeid, pdmaassectid, testtypeid, duration, interval, eventDate,  timezoneoffset, aggregatefunction);
                        }
                        break;
                    #endregion

                    default:
                        // An unrecognised apiroute returns an empty string straight away, without
                        // calling the data layer or serialising anything.
                        return "";

                }

                // Json.NET serialises the dynamic result by its runtime type. A null result
                // becomes the text "null", and the fallback TimeSeries member is serialised when
                // type matched nothing.
                jsonstring = JsonConvert.SerializeObject(resultopbject);

            }
            catch (Exception ex)
            {
                // A bare throw rethrows with the original stack trace, so data-layer and runtime
                // binder errors reach the Web API pipeline unchanged. ex itself is not used.
                throw;

            }
            
            // Only reached after a successful serialisation, so this holds the JSON produced
            // above.
            return jsonstring;

        }

    }
}
