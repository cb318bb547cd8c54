/*
 * Helpers behind the mobile historian endpoints: they work out which asset, segment, asset type,
 * section and KPIs a request refers to, turn a range code into hours, and convert a process-layer
 * time-series result into chart points. Series data arrives as a base64 string holding XML, is
 * read into a DataSet and decoded into HistorianPoint rows, which callers can then edge-trim with
 * TrimHistorianEdgeGaps and reduce with the LTTB downsampler. KPI definitions come from a JSON
 * catalog that GetHistorianCatalog loads once under a lock, preferring a file in bin\files over
 * the embedded resource, and the section, KPI and asset-type lookups all read from it. Most
 * lookups against the PDL object or the catalog log failures and fall back to defaults such as
 * asset type 1, section 1, null or an empty UUID. Request authorization and small parsing helpers
 * for cells, JSON tokens, numbers and dates support the rest.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Web;
using System.Web.Hosting;
using System.Web.Http;
using System.Web.Http.Description;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using PDL.belmemex.pdl;

namespace ProcessLayerAPI.Controllers
{
    public partial class MobileController : ApiController
    {


        /// <summary>
        /// Set once when the type is initialised, from ResolveLogFilePath, and shared by every
        /// controller instance.
        /// </summary>
        public static readonly string logFilePath = ResolveLogFilePath();

        private static readonly object _logLock = new object();


        // Minimum mobile app version that understands the extended historian payload.
        public static readonly string HISTORIAN_MIN_APP_VERSION = "1.3.0";
        // =====================================================
        // HELPER: Check if feature is compatible with app version
        // =====================================================

        private bool CheckFeatureCompatibility(string feature, string appVersion)
        {
            // The version gate runs before the feature name is looked at, so an incompatible app
            // version turns off every feature, including the listed ones.
            if (!IsVersionCompatible(appVersion))
                return false;
                
            // Define feature requirements
            switch (feature.ToLower())
            {
                // Matching is case-insensitive through ToLower, so "Historian" and "HISTORIAN"
                // both reach this switch arm; every listed feature is enabled once the version
                // passes, and any other name returns false.
                case "push_notifications":
                    return true;
                case "alerts":
                    return true;
                case "site_condition":
                    return true;
                case "historian":
                    return true;
                default:
                    return false;
            }
        }


        private class AssetRow
        {
            public string UUID;
            public string UserTag;
        }

        // =====================================================
        // ASSET HISTORIAN
        // =====================================================

        /// <summary>
        /// Historian range codes mapped to hours. "All" and "YTD" are resolved separately.
        /// </summary>
        private static readonly Dictionary<string, int> HistorianRangeHours =
            new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase)
            {
                { "1D", 24 },    // 1 day
                { "5D", 120 },   // 5 days
                { "1M", 720 },   // 1 month
                { "3M", 2160 },  // 3 months
                { "6M", 4320 },  // 6 months
                { "1Y", 8760 },  // 1 year
                { "5Y", 43800 }, // 5 years
            };

        private static readonly object _historianCatalogLock = new object();

        /// <summary>
        /// One point of a decoded historian time series.
        /// </summary>
        private class HistorianPoint
        {
            /// <summary>
            /// Either an invariant "yyyy-MM-ddTHH:mm:ss" timestamp or the raw interval text when
            /// that text is not a date.
            /// </summary>
            public string Label;
            /// <summary>
            /// Null marks a gap, either a missing value or the gap sentinel; only aggregated series
            /// keep such points.
            /// </summary>
            public double? Value;
            /// <summary>
            /// OLE Automation date of the label when it parses as a date, otherwise the row's
            /// position in the source table, counting skipped rows too.
            /// </summary>
            public double X;
        }

        /// <summary>
        /// One KPI row from the historian catalog, resolved for a section.
        /// </summary>
        private class HistorianKpi
        {
            public int KpiId;
            public string DisplayName;
            public string Unit;
            public string ChartType;
            public int TestTypeId;
            public string AssetType;
            /// <summary>
            /// First measurement location listed for the requested section, or null when none is
            /// listed or it does not parse as an int.
            /// </summary>
            public int? MlocId;
            /// <summary>
            /// Number of measurement locations listed for the section; 1 when only a single MLOC_ID
            /// is given, 0 when none.
            /// </summary>
            public int MlocCount;
        }

        /// <summary>
        /// Decode base64-wrapped og_interval/Value pairs into points.
        /// Gaps are kept as null points in aggregated series so that every later point
        /// keeps its own x position.
        /// </summary>
        private List<HistorianPoint> DecodeHistorianSeries(object plResult, bool isAggregated)
        {
            // Every early exit returns this empty list, so callers never get null.
            List<HistorianPoint> points = new List<HistorianPoint>();
            if (plResult == null)
                return points;

            string base64Data = null;
            // plResult is read dynamically; if it has no readable data member the error is logged
            // and an empty series returned instead of throwing.
            try { base64Data = (string)((dynamic)plResult).data; }
            catch (Exception ex) { LogToFile("Historian: plResult.data unreadable: " + ex.Message); return points; }
            if (String.IsNullOrEmpty(base64Data))
                return points;

            DataSet dataSet = new DataSet();
            // Invalid base64 or malformed XML is not caught here, so those exceptions leave this
            // method for the caller to handle.
            string decodedText = Encoding.UTF8.GetString(Convert.FromBase64String(base64Data));
            using (StringReader reader = new StringReader(decodedText))
            {
                dataSet.ReadXml(reader);
            }
            if (dataSet.Tables.Count == 0)
                return points;

            // Only the first table is read; the og_interval column is preferred for labels and
            // interval is the fallback when it is absent or blank.
            DataTable dataTable = dataSet.Tables[0];
            bool hasOgInterval = dataTable.Columns.Contains("og_interval");
            bool hasInterval = dataTable.Columns.Contains("interval");
            int index = 0;
            foreach (DataRow dataRow in dataTable.Rows)
            {
                string label = hasOgInterval ? ColumnText(dataRow, "og_interval") : null;
                if (String.IsNullOrWhiteSpace(label) && hasInterval)
                    label = ColumnText(dataRow, "interval");

                DateTime when;
                string displayLabel;
                double xPosition;
                // When a label parses as a date, its OLE date becomes X so points spread by time;
                // otherwise X is the row index, so a row with label "Q1" at index 3 gets X = 3.
                if (TryParseHistorianDate(label, out when))
                {
                    displayLabel = when.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture);
                    xPosition = when.ToOADate();
                }
                else
                {
                    displayLabel = label ?? "";
                    xPosition = index;
                }

                double rawValue;
                double? value = null;
                if (TryParseHistorianDouble(ColumnText(dataRow, "Value"), out rawValue))
                {
                    // Values within 0.001 of HISTORIAN_GAP_SENTINEL are treated as gaps and stay
                    // null; an unparseable Value also stays null.
                    bool isGap = Math.Abs(rawValue - HISTORIAN_GAP_SENTINEL) < 0.001;
                    if (!isGap)
                        value = rawValue;
                }

                // Raw rows without a value are skipped; aggregated rows keep nulls
                // because those are trend gaps that need their x position to survive.
                if (!isAggregated && !value.HasValue)
                {
                    // The index still advances for skipped rows so that index-based X positions
                    // match the row's place in the source table.
                    ++index;
                    continue;
                }

                points.Add(new HistorianPoint { Label = displayLabel, Value = value, X = xPosition });
                ++index;
            }

            return points;
        }

        /// <summary>
        /// Remove leading or trailing gaps from an auto-aggregated series.
        /// Extending the range request past the real data boundary can yield boundary-only
        /// placeholder buckets; stripping them preserves inner gaps while hiding empty edges.
        /// </summary>
        private static List<HistorianPoint> TrimHistorianEdgeGaps(List<HistorianPoint> points)
        {
            // Scans forward past null values; when every point is null the whole series is
            // returned as an empty list.
            int first = 0;
            while (first < points.Count && !points[first].Value.HasValue)
                ++first;
            if (first >= points.Count)
                return new List<HistorianPoint>();

            int last = points.Count - 1;
            // The loop stops at first, so at least the first valued point survives; for values
            // [null, 5, null, 7, null] the result is [5, null, 7].
            while (last > first && !points[last].Value.HasValue)
                --last;

            // A new list is returned; the input list is not modified.
            return points.GetRange(first, last - first + 1);
        }

        /// <summary>
        /// Largest-triangle-three-buckets downsampler.
        /// Keeps exactly `threshold` points while preserving the visual shape,
        /// spikes, and gap gutters that differ most from their neighbors.
        /// </summary>
        private static List<HistorianPoint> DownsampleLttb(List<HistorianPoint> data, int threshold)
        {
            int count = data.Count;
            // Series already at or below the threshold, or a threshold under 3 (no room for first,
            // middle and last points), come back as the same list instance.
            if (threshold >= count || threshold < 3)
                return data;

            List<HistorianPoint> sampled = new List<HistorianPoint>(threshold);
            // Points other than the first and last are split into threshold - 2 equal buckets; for
            // 12 points and threshold 7 the size is 10 / 5 = 2.
            double bucketSize = (double)(count - 2) / (threshold - 2);
            // Index of the point chosen in the previous step; it is the fixed corner A of each
            // triangle.
            int a = 0;

            // Always keep the first point.
            sampled.Add(data[0]);

            for (int i = 0; i < threshold - 2; ++i)
            {
                // The following bucket, whose average acts as triangle corner C; with bucket size
                // 2 and i = 0 this is indices 3 to 4.
                int rangeStart = (int)Math.Floor((i + 1) * bucketSize) + 1;
                int rangeEnd = (int)Math.Floor((i + 2) * bucketSize) + 1;
                // On the last step this range reaches count and is clamped; for 12 points and i =
                // 4 it is just index 11, the final point.
                if (rangeEnd > count)
                    rangeEnd = count;
                // When flooring makes the range empty, it is widened to the one index before
                // rangeEnd, never below 1, so the average has at least one point.
                if (rangeStart >= rangeEnd)
                    rangeStart = Math.Max(1, rangeEnd - 1);

                double avgX = 0;
                double avgY = 0;
                int avgCount = 0;
                for (int j = rangeStart; j < rangeEnd; ++j)
                {
                    avgX += data[j].X;
                    // Null values count as zero here and in the area sums below, so a gap pulls
                    // its bucket's average towards zero and tends to form a large triangle that
                    // keeps the gap visible.
                    avgY += data[j].Value.GetValueOrDefault();
                    ++avgCount;
                }
                if (avgCount > 0)
                {
                    avgX /= avgCount;
                    avgY /= avgCount;
                }

                // The bucket the current point is chosen from; with bucket size 2 and i = 0 this
                // is indices 1 to 2, one step behind the averaging range.
                int currentRangeStart = (int)Math.Floor(i * bucketSize) + 1;
                int currentRangeEnd = (int)Math.Floor((i + 1) * bucketSize) + 1;
                if (currentRangeEnd > count)
                    currentRangeEnd = count;
                if (currentRangeStart >= currentRangeEnd)
                    currentRangeStart = Math.Max(1, currentRangeEnd - 1);

                double pointAX = data[a].X;
                double pointAY = data[a].Value.GetValueOrDefault();
                double maxArea = -1;
                int nextA = currentRangeStart;

                for (int j = currentRangeStart; j < currentRangeEnd; ++j)
                {
                    double pointBY = data[j].Value.GetValueOrDefault();
                    // Twice the triangle area between A, candidate B and the next bucket's average
                    // C, halved; the candidate with the largest area is kept.
                    double area = Math.Abs(
                        (pointAX - avgX) * (pointBY - pointAY) -
                        (pointAX - data[j].X) * (avgY - pointAY)) * 0.5;
                    if (area > maxArea)
                    {
                        maxArea = area;
                        nextA = j;
                    }
                }

                // Guards the final index against the end of the data before the chosen point is
                // added.
                if (nextA >= count)
                    nextA = count - 1;

                sampled.Add(data[nextA]);
                // The chosen point becomes A for the next bucket, which is why buckets are
                // processed strictly in order.
                a = nextA;
            }

            // The last point is always kept, so the result has exactly threshold points: one
            // first, threshold - 2 chosen, one last.
            sampled.Add(data[count - 1]);
            return sampled;
        }

        /// <summary>
        /// Resolve a historian range code to hours including the open-ended "All" markers.
        /// "All" is the bounded constant; "YTD" measures from Jan 1 of the current UTC year forward
        /// so calendar-year flips immediately capture the new year without redeploy.
        /// </summary>
        private static bool TryResolveHistorianRangeHours(string range, out int hours, out bool isAll)
        {
            // Outputs are reset first, so on a false return hours is 0 and isAll is false.
            hours = 0;
            isAll = false;
            if (String.IsNullOrWhiteSpace(range))
                return false;

            string rangeText = range.Trim();
            if (String.Equals(rangeText, "All", StringComparison.OrdinalIgnoreCase))
            {
                // isAll tells the caller the value is only the default and may be replaced by
                // ResolveHistorianAllRangeHours from the data's real boundaries.
                isAll = true;
                hours = HISTORIAN_ALL_HOURS_DEFAULT;
                return true;
            }

            if (String.Equals(rangeText, "YTD", StringComparison.OrdinalIgnoreCase))
            {
                // Midnight on January 1 of the current UTC year, compared against UtcNow each
                // call, so the span follows the calendar without a cached value.
                DateTime startOfYear = new DateTime(DateTime.UtcNow.Year, 1, 1);
                // Only whole elapsed days count; with 40 days and some hours elapsed, ytdHours is
                // 40 and the result is 960 hours.
                int ytdHours = (int)(DateTime.UtcNow - startOfYear).TotalDays;
                // On January 1 no whole day has passed yet, so the count is raised to 1 day,
                // giving 24 hours.
                if (ytdHours <= 0)
                    ytdHours = 1;
                hours = ytdHours * 24;
                return true;
            }

            // Fixed codes are looked up case-insensitively after trimming, so " 1m " yields 720;
            // an unknown code returns false.
            return HistorianRangeHours.TryGetValue(rangeText, out hours);
        }

        /// <summary>
        /// "All" range: the span between the first and last data events of the asset or segment,
        /// plus one day, capped; the default when the events are unavailable.
        /// </summary>
        private int ResolveHistorianAllRangeHours(object tsInterfaceRef, string uuid, bool isSegment)
        {
            try
            {
                dynamic tsInterface = tsInterfaceRef;
                // Both boundaries come from the time-series object through dynamic calls, so a
                // missing method or a failing call lands in the catch and the default is used.
                string firstEvent = tsInterface.getFirstGMTEvent(uuid, isSegment);
                string lastEvent = tsInterface.getLastGMTEvent(uuid, isSegment);
                DateTime firstDate;
                DateTime lastDate;
                if (TryParseHistorianDate(firstEvent, out firstDate) &&
                    TryParseHistorianDate(lastEvent, out lastDate))
                {
                    // Span between first and last event; if the last is not after the first, the
                    // default is returned.
                    double spanHours = (lastDate - firstDate).TotalHours;
                    if (spanHours > 0)
                    {
                        // One day of margin is added and the total capped at 175200 hours; events
                        // 100 hours apart give 124.
                        int allHours = (int)Math.Min(spanHours + 24, 175200);
                        if (allHours > 0)
                            return allHours;
                    }
                }
            }
            catch (Exception ex)
            {
                LogToFile("Historian: All-range boundary lookup failed: " + ex.Message);
            }

            return HISTORIAN_ALL_HOURS_DEFAULT;
        }

        /// <summary>
        /// Load the historian catalog (formHistorian_KPIRelation, AssetSectionIDMappings).
        /// Prefers a deployment override at bin\files\historian_kpis.json for production refreshes.
        /// </summary>
        private JObject GetHistorianCatalog()
        {
            // Fast path without the lock once the catalog has been parsed.
            JObject catalog = _historianCatalog;
            if (catalog != null)
                return catalog;

            lock (_historianCatalogLock)
            {
                // Checked again inside the lock so that two threads that both missed the fast path
                // parse the catalog only once.
                if (_historianCatalog != null)
                    return _historianCatalog;

                string catalogText = null;
                try
                {
                    // A file in bin\files wins over the embedded copy; any failure while reading
                    // it is logged and the embedded resource is used.
                    catalogText = TryReadHistorianCatalogOverride();
                }
                catch (Exception ex)
                {
                    LogToFile("Historian: KPI catalog override unavailable: " + ex.Message);
                }

                if (String.IsNullOrWhiteSpace(catalogText))
                {
                    Assembly assembly = Assembly.GetExecutingAssembly();
                    // The embedded resource is found by name suffix, ignoring case, so the
                    // assembly's namespace prefix on the resource name does not matter.
                    string resourceName = assembly.GetManifestResourceNames()
                        .FirstOrDefault(name => name.EndsWith(HISTORIAN_KPI_RESOURCE_SUFFIX,
                            StringComparison.OrdinalIgnoreCase));
                    // A missing resource with no override is the one failure that throws, since no
                    // catalog can be built at all.
                    if (resourceName == null)
                        throw new InvalidOperationException("Embedded resource " +
                            HISTORIAN_KPI_RESOURCE_SUFFIX + " is missing from " +
                            assembly.GetName().Name +
                            ". Check the EmbeddedResource item in ProcessLayerAPI.Host.csproj.");

                    using (Stream resource = assembly.GetManifestResourceStream(resourceName))
                    using (StreamReader reader = new StreamReader(resource))
                    {
                        catalogText = reader.ReadToEnd();
                    }
                }

                // Invalid JSON throws here and leaves _historianCatalog unset, so the next call
                // tries the load again.
                _historianCatalog = JObject.Parse(catalogText);
                return _historianCatalog;
            }
        }

        /// <summary>
        /// Optional production refresh: drop historian_kpis.json into bin\files
        /// and recycle the pool; no redeploy required.
        /// </summary>
        private string TryReadHistorianCatalogOverride()
        {
            try
            {
                // MapPath resolves the application's bin folder; outside a hosted application it
                // can give null, and then no override is used.
                string binPath = HostingEnvironment.MapPath("~/bin");
                if (String.IsNullOrEmpty(binPath))
                    return null;

                // The override file uses the same name as the embedded resource suffix, placed in
                // a files folder under bin.
                string overridePath = Path.Combine(binPath, "files", HISTORIAN_KPI_RESOURCE_SUFFIX);
                if (!File.Exists(overridePath))
                    return null;

                LogToFile("Historian: KPI catalog loaded from override " + overridePath);
                // Once the catalog is cached this file is not read again, so a changed override
                // takes effect only after the cache is gone, such as on a pool recycle.
                return File.ReadAllText(overridePath);
            }
            catch (Exception ex)
            {
                LogToFile("Historian: KPI catalog override read failed: " + ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Resolve formHistorian_AssetSectionIDMappings BELMEMEX_AS_SECT_ID for an asset type.
        /// </summary>
        private int ResolveHistorianSectionId(int belmemexAsTypeId)
        {
            try
            {
                JObject catalog = GetHistorianCatalog();
                JArray mappings = catalog["formHistorian_AssetSectionIDMappings"] as JArray;
                if (mappings != null)
                {
                    foreach (JObject mapping in mappings.OfType<JObject>())
                    {
                        if (mapping["BELMEMEX_AS_TYPE_ID"] == null)
                            continue;
                        // IDs are compared as text, so a mapping stored as the number 5 or the
                        // string "5" both match asset type 5.
                        if (mapping["BELMEMEX_AS_TYPE_ID"].ToString() != belmemexAsTypeId.ToString())
                            continue;

                        int sectionId;
                        // A matching row whose section ID does not parse is skipped and the search
                        // continues with later rows.
                        if (Int32.TryParse(ToTextOrEmpty(mapping["BELMEMEX_AS_SECT_ID"]), out sectionId))
                            return sectionId;
                    }
                }
            }
            catch (Exception ex)
            {
                LogToFile("Historian: section resolve failed for asset type " +
                    belmemexAsTypeId + ": " + ex.Message);
            }

            // Default section when the catalog has no explicit mapping row.
            return 1;
        }

        /// <summary>
        /// KPIs from the catalog whose asset type covers the given type,
        /// with their measurement locations for the section.
        /// </summary>
        private List<HistorianKpi> GetHistorianKpisForAssetType(int belmemexAsTypeId, int sectionId)
        {
            List<HistorianKpi> kpis = new List<HistorianKpi>();
            JObject catalog = GetHistorianCatalog();
            // formHistorian_AssetTypes maps an asset-type name to the list of numeric type IDs it
            // covers; each KPI row names one such asset type.
            JObject assetTypes = catalog["formHistorian_AssetTypes"] as JObject;
            JArray relation = catalog["formHistorian_KPIRelation"] as JArray;
            // A catalog without a KPI relation array yields no KPIs; catalog load failures are not
            // caught here and reach the caller.
            if (relation == null)
                return kpis;

            foreach (JObject kpi in relation.OfType<JObject>())
            {
                string assetType = ToTextOrEmpty(kpi["ASSET_TYPE"]);
                if (!HistorianAssetTypeCovers(assetTypes, assetType, belmemexAsTypeId))
                    continue;

                // Rows whose KPI_ID is not an integer come back null and are dropped.
                HistorianKpi entry = ParseHistorianKpi(kpi, sectionId);
                if (entry != null)
                    kpis.Add(entry);
            }

            return kpis;
        }

        /// <summary>
        /// Look up a single KPI row from the catalog.
        /// </summary>
        private HistorianKpi FindHistorianKpi(int kpiId, int sectionId)
        {
            try
            {
                JObject catalog = GetHistorianCatalog();
                JArray relation = catalog["formHistorian_KPIRelation"] as JArray;
                if (relation == null)
                    return null;

                foreach (JObject kpi in relation.OfType<JObject>())
                {
                    // The first row with a matching KPI_ID wins; failures are logged and reported
                    // as null, the same as not found.
                    if (ToTextOrEmpty(kpi["KPI_ID"]) == kpiId.ToString())
                        return ParseHistorianKpi(kpi, sectionId);
                }
            }
            catch (Exception ex)
            {
                LogToFile("Historian: KPI lookup failed for " + kpiId + ": " + ex.Message);
            }
            return null;
        }

        private static bool HistorianAssetTypeCovers(JObject assetTypes, string assetType, int belmemexAsTypeId)
        {
            if (assetTypes == null || String.IsNullOrEmpty(assetType))
                return false;

            // An asset-type name missing from the map, or mapped to something other than an array,
            // covers nothing.
            JArray covered = assetTypes[assetType] as JArray;
            if (covered == null)
                return false;

            // IDs are compared as text, so numbers and numeric strings in the array both match.
            return covered.Any(id => ToTextOrEmpty(id) == belmemexAsTypeId.ToString());
        }

        private static HistorianKpi ParseHistorianKpi(JObject kpi, int sectionId)
        {
            int kpiId;
            if (!Int32.TryParse(ToTextOrEmpty(kpi["KPI_ID"]), out kpiId))
                return null;

            int testTypeId;
            // A missing or non-numeric TEST_TYPE_ID leaves testTypeId at 0 rather than rejecting
            // the row.
            Int32.TryParse(ToTextOrEmpty(kpi["TEST_TYPE_ID"]), out testTypeId);

            HistorianKpi entry = new HistorianKpi
            {
                KpiId = kpiId,
                DisplayName = ToTextOrEmpty(kpi["KPI_DISPLAY_NAME"]),
                Unit = ToTextOrEmpty(kpi["MEASUREMENT_LABEL"]),
                ChartType = ToTextOrEmpty(kpi["CHART_TYPE"]),
                TestTypeId = testTypeId,
                AssetType = ToTextOrEmpty(kpi["ASSET_TYPE"])
            };

            // Per-section lists take priority; with {"2": [101, 102]} and section 2, MlocId is 101
            // and MlocCount is 2.
            JObject mlocBySection = kpi["MLOC_IDS_BY_SECTION"] as JObject;
            if (mlocBySection != null)
            {
                // If the section has no entry, MlocId stays null and MlocCount 0; MLOC_ID is not
                // consulted in that case because the else branch is skipped.
                JArray mlocIds = mlocBySection[sectionId.ToString()] as JArray;
                if (mlocIds != null && mlocIds.Count > 0)
                {
                    entry.MlocCount = mlocIds.Count;
                    int firstMlocId;
                    if (Int32.TryParse(ToTextOrEmpty(mlocIds[0]), out firstMlocId))
                        entry.MlocId = firstMlocId;
                }
            }
            else if (kpi["MLOC_ID"] != null)
            {
                int singleMlocId;
                if (Int32.TryParse(ToTextOrEmpty(kpi["MLOC_ID"]), out singleMlocId))
                {
                    entry.MlocId = singleMlocId;
                    entry.MlocCount = 1;
                }
            }

            return entry;
        }

        /// <summary>
        /// Asset type of a segment via getAssetTypeIdOnSegment, falling back to
        /// getChannelInfoOnSegment; 1 when unknown.
        /// </summary>
        private int ResolveHistorianAssetTypeId(PDL.belmemex.pdl.PDL pdo, string segmentUUID)
        {
            if (String.IsNullOrWhiteSpace(segmentUUID))
                return 1;

            try
            {
                string error = "";
                // The direct asset-type query is tried first; the channel-info query is used only
                // when it returns no rows.
                DataSet typeData = pdo.getAssetTypeIdOnSegment(segmentUUID, false, ref error);
                if (!HasRows(typeData))
                    typeData = pdo.getChannelInfoOnSegment(segmentUUID, false, ref error);

                if (HasRows(typeData) && typeData.Tables[0].Columns.Contains("belmemex_as_type_id"))
                {
                    int assetTypeId;
                    // Only the first row is read; a missing column, unparseable value or value of
                    // 0 or less falls through to the default of 1.
                    if (Int32.TryParse(ColumnText(typeData.Tables[0].Rows[0], "belmemex_as_type_id"), out assetTypeId)
                        && assetTypeId > 0)
                        return assetTypeId;
                }
            }
            catch (Exception ex)
            {
                LogToFile("Historian: asset-type lookup failed for segment " + segmentUUID +
                    ": " + ex.Message);
            }

            return 1;
        }

        /// <summary>
        /// First segment linked to an asset.
        /// </summary>
        private string ResolveSegmentUUIDForAsset(PDL.belmemex.pdl.PDL pdo, string assetUUID)
        {
            if (String.IsNullOrWhiteSpace(assetUUID))
                return "";

            try
            {
                string error = "";
                // Filters by asset UUID only, passing empty strings for the other two arguments,
                // and takes the segment_uuid of the first row.
                DataSet segmentData = pdo.getAssetOnSegmentTableList("", "", assetUUID, ref error);
                if (HasRows(segmentData))
                    return ColumnText(segmentData.Tables[0].Rows[0], "segment_uuid");
            }
            catch (Exception ex)
            {
                LogToFile("Historian: segment lookup failed for asset " + assetUUID + ": " + ex.Message);
            }
            // Empty string means no segment was found or the lookup failed; callers cannot tell
            // these apart.
            return "";
        }

        /// <summary>
        /// First asset on a segment.
        /// </summary>
        private string ResolveAssetUUIDForSegment(PDL.belmemex.pdl.PDL pdo, string segmentUUID)
        {
            if (String.IsNullOrWhiteSpace(segmentUUID))
                return "";

            try
            {
                string error = "";
                // Same query as the segment lookup, filtered by segment UUID in the second
                // argument; the first row's asset_UUID is returned.
                DataSet assetData = pdo.getAssetOnSegmentTableList("", segmentUUID, "", ref error);
                if (HasRows(assetData))
                    return ColumnText(assetData.Tables[0].Rows[0], "asset_UUID");
            }
            catch (Exception ex)
            {
                LogToFile("Historian: asset lookup failed for segment " + segmentUUID + ": " + ex.Message);
            }
            return "";
        }

        /// <summary>
        /// A valid session in Authorization or a valid X-API key authorizes the request.
        /// </summary>
        private bool MobileRequestAuthorized()
        {
            // Reads headers from HttpContext.Current, so this works only while an ASP.NET request
            // is being handled.
            string authHeader = HttpContext.Current.Request.Headers["Authorization"];
            string apiHeader = HttpContext.Current.Request.Headers["X-API"];

            // The session in Authorization is checked first; a valid X-API key alone is also
            // enough, and neither header being valid refuses the request.
            if (!String.IsNullOrEmpty(authHeader) && sessionValid(authHeader))
                return true;
            if (!String.IsNullOrEmpty(apiHeader) && apiKeyValid(apiHeader))
                return true;

            return false;
        }

        private static bool IsSegmentRequest(string type)
        {
            // Case-insensitive; null or any other value means an asset request.
            return String.Equals(type, "segment", StringComparison.OrdinalIgnoreCase);
        }

        private static bool IsValidHistorianUUID(string uuid)
        {
            Guid parsed;
            // Accepts any format Guid.TryParse understands, with or without braces or hyphens.
            return Guid.TryParse(uuid, out parsed);
        }

        private static object EmptyThresholdPayload(string assetUUID, int mlocId, string source)
        {
            // Anonymous object whose property names become the snake_case JSON keys; thresholds is
            // an empty list rather than null.
            return new
            {
                asset_uuid = assetUUID,
                mloc_id = mlocId,
                source = source,
                thresholds = new List<object>()
            };
        }

        private static bool HasRows(DataSet ds)
        {
            // True only when a first table exists and has at least one row; a null DataSet gives
            // false.
            return ds != null && ds.Tables.Count > 0 && ds.Tables[0].Rows.Count > 0;
        }

/// <summary>
/// Missing columns, null and DBNull all give an empty string; other values are converted to text
/// and trimmed.
/// </summary>
private static string ColumnText(DataRow row, string columnName)
        {
            if (row == null || !row.Table.Columns.Contains(columnName))
                return "";
            object value = row[columnName];
            if (value == null || value == DBNull.Value)
                return "";
            return value.ToString().Trim();
        }

        private static string ToTextOrEmpty(JToken token)
        {
            // A null token gives an empty string; for a string token JToken.ToString returns the
            // raw text without quotes.
            return token == null ? "" : token.ToString();
        }

        /// <summary>
        /// Parse a numeric cell that may arrive in invariant form from ODBC/xml/json.
        /// </summary>
        private static bool TryParseHistorianDouble(string text, out double value)
        {
            value = 0;
            if (String.IsNullOrWhiteSpace(text))
                return false;
            // Invariant form is tried first so "1.5" means one and a half even under a culture
            // that uses a comma as decimal separator.
            if (Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out value))
                return true;
            // Current culture with NumberStyles.Any is the fallback, which also accepts thousands
            // separators and currency symbols.
            return Double.TryParse(text, NumberStyles.Any, CultureInfo.CurrentCulture, out value);
        }

        /// <summary>
        /// DataSet.ReadXml exposes og_interval as a string; keep parsing tolerant of both
        /// current-culture and invariant dates.
        /// </summary>
        private static bool TryParseHistorianDate(string text, out DateTime value)
        {
            // DateTime.MinValue is returned with false for blank or unparseable text.
            value = DateTime.MinValue;
            if (String.IsNullOrWhiteSpace(text))
                return false;
            // Current culture is tried before invariant, so an ambiguous text such as "03/04/2024"
            // follows the server's culture; DateTimeStyles.None applies no time-zone conversion.
            if (DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, out value))
                return true;
            return DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, out value);
        }
    }
}
