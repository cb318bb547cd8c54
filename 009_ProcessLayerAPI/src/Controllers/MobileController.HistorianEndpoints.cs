using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web;
using System.Web.Http;
using belmemex.util;
#region PDL_Components
using PDL;
#endregion

namespace ProcessLayerAPI.Controllers
{
	public partial class MobileController : ApiController
	{
		// --------------------------------------------------------------
		// Historian (the "Conditions" mobile tab) - historian plot support.
		//
		// These three endpoints drive the Trend chart on the mobile Conditions
		// screen. The route prefix is api/Mobile, so:
		//   GET .../api/Mobile/getHistorianSeries/{assetUUID}?range=&aggregate= [&tzOffset=]
		//   GET .../api/Mobile/getHistorianThresholds/{assetUUID}/{mlocId}
		//   GET .../api/Mobile/getHistorianKPIs/{assetUUID}
		//
		// getHistorianSeries calls the TimeSeries component's series getters. A
		// short lookback goes through the tick-window getter and is downsampled
		// here when it has more points than the budget; a long lookback goes
		// through the hour-window getter in day/bucket units and is returned with
		// downsampled:true.
		//
		// getHistorianThresholds reads the warning and alert values from the
		// asset's alarm/action limit table (Asset_AA_Mlocs) for one location,
		// falling back to the asset's template when it has no local limits.
		//
		// getHistorianKPIs resolves an asset's asset type and section and lists
		// the KPIs available for it.
		// --------------------------------------------------------------
		#region Historian

		// GET /api/Mobile/getHistorianSeries/{assetUUID}?range=1W&aggregate=0
		// [&tzOffset=<minutes>]
		// Response:
		//   { assetUUID, scope, kpiId, sectionId, testTypeId, unit, chartType,
		//     displayName, range, rangeHours, downsampled, bucketHours, aggregate,
		//     tzOffset, count, chartPointCount, srcCount, lttbApplied, maxPoints,
		//     xMin, xMax, series: [ { label, value }, ... ] }
		// value = number, or null for a no-data measurement.
		// ?type=asset (default)   -> roll-up across the whole asset (an asset UUID).
		// ?type=segment           -> just this segment's KPIs (a segment UUID).
		// ?tzOffset=<minutes> (optional, default 0, reset to 0 outside -1440..1440)
		// ?aggregate=0..2 (default 0) -> passed on for long ranges only.
		// ?maxPoints=N (optional, default 1500, clamped to 100..5000) -> the chart
		//   point budget.
		[Route("getHistorianSeries/{assetUUID}")]
		[HttpGet]
		public HttpResponseMessage GetHistorianSeries(string assetUUID, int kpiId = 2,
			int sectionId = 1, int testTypeId = 13, string range = HISTORIAN_DEFAULT_RANGE,
			int tzOffset = 0, string type = "asset", int aggregate = 0,
			int maxPoints = 0)
		{
			if (!MobileRequestAuthorized())
				return Request.CreateResponse(HttpStatusCode.InternalServerError, "invalid session");
			if (String.IsNullOrWhiteSpace(assetUUID))
				return Request.CreateResponse(HttpStatusCode.BadRequest, new { message = "Asset UUID is required" });
			if (!IsValidHistorianUUID(assetUUID))
				return Request.CreateResponse(HttpStatusCode.BadRequest, new { message = "Asset UUID is not a valid UUID" });
			bool segment = IsSegmentRequest(type);

			if (String.IsNullOrWhiteSpace(range)) range = HISTORIAN_DEFAULT_RANGE;
			// Offsets beyond a full day either way are treated as absent rather than clamped.
			if (tzOffset < -1440 || tzOffset > 1440) tzOffset = 0;
			if (aggregate < 0 || aggregate > 2) aggregate = 0;
			// 0 or a negative value means "use the default"; the result is then clamped to
			// 100..HISTORIAN_MAX_POINTS_CEILING.
			int maxPointsEffective = (maxPoints > 0) ? maxPoints : HISTORIAN_MAX_POINTS_DEFAULT;
			if (maxPointsEffective < 100) maxPointsEffective = 100;
			if (maxPointsEffective > HISTORIAN_MAX_POINTS_CEILING) maxPointsEffective = HISTORIAN_MAX_POINTS_CEILING;

			try {
				dynamic objPL = webUI.getComponentRef("processlayer");
				if (objPL == null) {
					return Request.CreateResponse(HttpStatusCode.InternalServerError,
						new { message = "ProcessLayer component unavailable" });
				}
				object iTS = objPL.TimeSeries_interface;

				bool rangeIsAll = false;
				int rangeHours;
				if (!TryResolveHistorianRangeHours(range, out rangeHours, out rangeIsAll)) {
					return Request.CreateResponse(HttpStatusCode.BadRequest,
						new { message = "Unknown range '" + range + "'",
							validRanges = HistorianRangeHours.Keys.Concat(new[] { "YTD", "All" }).ToArray() });
				}
				// "All" has no fixed length, so its hours come from the asset's or segment's own
				// data, and that value decides between the tick and hour getters.
				if (rangeIsAll) {
					rangeHours = ResolveHistorianAllRangeHours(iTS, assetUUID, segment);
				}

				// Ranges up to HISTORIAN_RAW_HOURS_MAX use the raw tick-window getter;
				// longer ranges use the hour-window getter with a whole-day count and
				// a bucket width.
				bool longRange = rangeHours > HISTORIAN_RAW_HOURS_MAX;
				int numDays = 0;
				int bucketHours = 0;
				if (longRange) {
					// Whole days are rounded up, so a 30-hour range asks for 2 days and the window
					// always covers the full requested span.
					numDays = (int)Math.Ceiling(rangeHours / 24.0);
					if (numDays < 1) numDays = 1;
					// Bucket width in hours that aims the returned series at
					// maxPointsEffective points.
					bucketHours = (int)Math.Ceiling((numDays * 24.0) / maxPointsEffective);
					if (bucketHours < 1) bucketHours = 1;
				}

				// The tick getters get 0 for the bucket and aggregate arguments, so aggregate only
				// affects long ranges, and the response reports it as 0 otherwise.
				object results = longRange
					? (segment ? ((dynamic)iTS).getRecentSeriesByHoursOnSegment(assetUUID, kpiId, sectionId, testTypeId, numDays, bucketHours, tzOffset, aggregate)
					           : ((dynamic)iTS).getRecentSeriesByHours(assetUUID, kpiId, sectionId, testTypeId, numDays, bucketHours, tzOffset, aggregate))
					: (segment
						? ((dynamic)iTS).getRecentSeriesByTicksOnSegment(assetUUID, kpiId, sectionId, testTypeId, rangeHours, 0, tzOffset, 0)
						: ((dynamic)iTS).getRecentSeriesByTicks(assetUUID, kpiId, sectionId, testTypeId, rangeHours, 0, tzOffset, 0));

				List<HistorianPoint> rawPoints = DecodeHistorianSeries(results, longRange);
				// Taken before LTTB so the response can report both the source size and the
				// charted size.
				int srcCount = rawPoints.Count;

				bool lttbApplied = false;
				// LTTB only runs on short ranges; long ranges are already thinned by hour buckets
				// in the getter, so they are never downsampled twice.
				if (!longRange && rawPoints.Count > maxPointsEffective) {
					rawPoints = DownsampleLttb(rawPoints, maxPointsEffective);
					lttbApplied = true;
				}

				// Unit, chart type and name fall back to "", "Line" and "" when the KPI/section
				// pair is not known.
				HistorianKpi kpi = FindHistorianKpi(kpiId, sectionId);
				var series = rawPoints.Select(p => new { label = p.Label, value = p.Value }).ToList();
				// Only points with a value are counted; null no-data points still appear in series
				// and in chartPointCount.
				int valueCount = rawPoints.Count(p => p.Value.HasValue);
				var response = new {
					assetUUID = assetUUID,
					scope = segment ? "segment" : "asset",
					kpiId = kpiId,
					sectionId = sectionId,
					testTypeId = testTypeId,
					unit = kpi != null ? kpi.Unit : "",
					chartType = kpi != null ? kpi.ChartType : "Line",
					displayName = kpi != null ? kpi.DisplayName : "",
					range = range,
					rangeHours = rangeHours,
					downsampled = longRange,
					bucketHours = bucketHours,
					aggregate = longRange ? aggregate : 0,
					tzOffset = tzOffset,
					count = valueCount,
					chartPointCount = series.Count,
					srcCount = srcCount,
					lttbApplied = lttbApplied,
					maxPoints = maxPointsEffective,
					xMin = rawPoints.Count > 0 ? rawPoints[0].Label : null,
					xMax = rawPoints.Count > 0 ? rawPoints[rawPoints.Count - 1].Label : null,
					series = series
				};
				return Request.CreateResponse(HttpStatusCode.OK, response);
			} catch (Exception ex) {
				// The full exception goes to the log; the client only gets the message.
				LogToFile("Error in GetHistorianSeries: " + ex.ToString());
				return Request.CreateResponse(HttpStatusCode.InternalServerError,
					new { message = "Error getting historian series", error = ex.Message });
			}
		}

	// GET /api/Mobile/getHistorianKPIs/{assetUUID}?type=asset|segment
	//   KPIs available for an asset UUID or segment UUID.
	//   type=asset (default) resolves the asset's segment for the asset type;
	//          type=segment resolves the segment's owning asset for the name
	//          and tag. Each KPI carries its mlocId and mlocCount.
	[Route("getHistorianKPIs/{assetUUID}")]
	[HttpGet]
	public HttpResponseMessage GetHistorianKPIs(string assetUUID, string type = "asset")
	{
		if (!MobileRequestAuthorized())
			return Request.CreateResponse(HttpStatusCode.InternalServerError, "invalid session");
		if (String.IsNullOrWhiteSpace(assetUUID))
			return Request.CreateResponse(HttpStatusCode.BadRequest, new { message = "Asset UUID is required" });
		if (!IsValidHistorianUUID(assetUUID))
			return Request.CreateResponse(HttpStatusCode.BadRequest, new { message = "Asset UUID is not a valid UUID" });
		bool segment = IsSegmentRequest(type);

		try {
			PDL.belmemex.pdl.PDL objPL = (PDL.belmemex.pdl.PDL)webUI.getComponentRef("pdo");
			if (objPL == null)
				return Request.CreateResponse(HttpStatusCode.InternalServerError,
					new { message = "PDO component unavailable" });

			string errorMsg = "";
			// A segment request needs its owning asset for the name and tag; an asset request
			// needs its segment for the asset type.
			string assetQueryUUID = segment ? ResolveAssetUUIDForSegment(objPL, assetUUID) : assetUUID;
			string segmentQueryUUID = segment ? assetUUID : ResolveSegmentUUIDForAsset(objPL, assetUUID);
			int assetTypeId = ResolveHistorianAssetTypeId(objPL, segmentQueryUUID);
			int sectionId = ResolveHistorianSectionId(assetTypeId);

			string assetName = "";
			string userTag = "";
			// With no resolvable asset the name and tag stay empty while the KPI list is still
			// returned.
			if (!String.IsNullOrWhiteSpace(assetQueryUUID)) {
				DataSet assetsList = objPL.getAssetsList("", assetQueryUUID, false, ref errorMsg);
				if (HasRows(assetsList)) {
					DataRow row = assetsList.Tables[0].Rows[0];
					assetName = ColumnText(row, "asset_name");
					userTag = ColumnText(row, "user_tag_ident");
				}
			}

			List<HistorianKpi> kpis = GetHistorianKpisForAssetType(assetTypeId, sectionId);
			// KPI 2 is preferred when offered, matching the series endpoint's default; an empty
			// list still reports 2.
			int defaultKpiId = kpis.Any(k => k.KpiId == 2) ? 2 : (kpis.Count > 0 ? kpis[0].KpiId : 2);
			var response = new {
				assetUUID = assetUUID,
				assetQueryUUID = assetQueryUUID,
				segmentQueryUUID = segmentQueryUUID,
				scope = segment ? "segment" : "asset",
				assetName = assetName,
				userTag = userTag,
				assetTypeId = assetTypeId,
				sectionId = sectionId,
				defaultKpiId = defaultKpiId,
				defaultRange = HISTORIAN_DEFAULT_RANGE,
				ranges = HistorianRangeHours.Keys.Concat(new[] { "All" }).ToArray(),
				kpis = kpis.Select(k => new { kpiId = k.KpiId, displayName = k.DisplayName, unit = k.Unit, chartType = k.ChartType,
				                              testTypeId = k.TestTypeId, sectionId = sectionId, mlocId = k.MlocId, mlocCount = k.MlocCount })
				           .ToList()
			};
			return Request.CreateResponse(HttpStatusCode.OK, response);
		} catch (Exception ex) {
			LogToFile("Error in GetHistorianKPIs: " + ex.ToString());
			return Request.CreateResponse(HttpStatusCode.InternalServerError,
				new { message = "Error getting historian KPIs", error = ex.Message });
		}
	}

	// GET /api/Mobile/getHistorianThresholds/{assetUUID}/{mlocId}?type=asset|segment
	//   type=asset (default): assetUUID is the asset whose limits are read.
	//   type=segment: assetUUID is a segment; its owning asset is resolved first.
	//   Severe = calc types 5/6 (alert limits); Caution = calc types 1/2
	//   (warning limits).
	[Route("getHistorianThresholds/{assetUUID}/{mlocId}")]
	[HttpGet]
	public HttpResponseMessage GetHistorianThresholds(string assetUUID, int mlocId, string type = "asset")
	{
		if (!MobileRequestAuthorized())
			return Request.CreateResponse(HttpStatusCode.InternalServerError, "invalid session");
		if (String.IsNullOrWhiteSpace(assetUUID))
			return Request.CreateResponse(HttpStatusCode.BadRequest, new { message = "Asset UUID is required" });
		if (!IsValidHistorianUUID(assetUUID))
			return Request.CreateResponse(HttpStatusCode.BadRequest, new { message = "Asset UUID is not a valid UUID" });
		bool segment = IsSegmentRequest(type);

		try {
			PDL.belmemex.pdl.PDL objPL = (PDL.belmemex.pdl.PDL)webUI.getComponentRef("pdo");
			if (objPL == null)
				return Request.CreateResponse(HttpStatusCode.InternalServerError,
					new { message = "PDO component unavailable" });

			string errorMsg = "";

			// The alarm/action lookups (getAssetsList/getAssetAA) are keyed by
			// asset UUID, so a segment request resolves its owning asset first.
			string queryUUID = segment ? ResolveAssetUUIDForSegment(objPL, assetUUID) : assetUUID;
			// A segment with no resolvable owner returns 200 with an empty payload, not an error,
			// so the chart still renders without limit lines.
			if (String.IsNullOrWhiteSpace(queryUUID))
				return Request.CreateResponse(HttpStatusCode.OK, EmptyThresholdPayload(assetUUID, mlocId, "no-asset"));

			DataSet assetsList = objPL.getAssetsList("", queryUUID, false, ref errorMsg);
			if (!HasRows(assetsList))
				return Request.CreateResponse(HttpStatusCode.OK, EmptyThresholdPayload(queryUUID, mlocId, "no-asset"));

			DataRow row = assetsList.Tables[0].Rows[0];

			// getAssetAA takes a multi-asset dataset; it is filled with a single row for the
			// resolved asset.
			DataSet mdata = BelmemexDataset.GetMultiAssetDataset();
			DataRow mrow = mdata.Tables["MultiAssetDataset"].NewRow();
			mrow["asset_org_site"] = ColumnText(row, "asset_org_site");
			mrow["asset_UUID"] = queryUUID;
			mdata.Tables["MultiAssetDataset"].Rows.Add(mrow);

			DataSet alarmDsx = objPL.getAssetAA(mdata, false, ref errorMsg);
			DataSet alarmDs = General.GetInnerDataSet(alarmDsx, "data_value");
			string source = "asset";
			// The template and asset getters can name the limit table user_aa_mlocs; renaming it
			// lets the check below and the select treat both sources alike. DataSet table lookup
			// by name ignores case when only one table matches.
			if (alarmDs != null && alarmDs.Tables.Contains("user_aa_mlocs"))
				alarmDs.Tables["user_aa_mlocs"].TableName = "asset_aa_mlocs";

			if (alarmDs == null || alarmDs.Tables["Asset_AA_Mlocs"] == null) {
				string localAs = ColumnText(row, "lc_aa_local_as");
				// The template is only consulted when the asset is flagged as not holding local
				// limits ("0"); any other flag leaves alarmDs as returned and the request ends
				// with source "none".
				if (localAs == "0") {
					DataSet tempDS = new DataSet();
					tempDS.Tables.Add(new DataTable("q_belmemex_aa_user_by_tmp_id"));
					tempDS.Tables["q_belmemex_aa_user_by_tmp_id"].Columns.Add("user_g_aa_id", typeof(string));
					DataRow tmpRow = tempDS.Tables[0].NewRow();
					tmpRow["user_g_aa_id"] = ColumnText(row, "lc_aa_tmp_id");
					tempDS.Tables[0].Rows.Add(tmpRow);

					DataSet alarmDsx2 = objPL.getUserAAByTmpID(tempDS, false, ref errorMsg);
					alarmDs = General.GetInnerDataSet(alarmDsx2, "data_value");
					// Marks the payload as template-derived so the client can tell inherited
					// limits from the asset's own.
					source = "template";
					if (alarmDs != null && alarmDs.Tables.Contains("user_aa_mlocs"))
						alarmDs.Tables["user_aa_mlocs"].TableName = "asset_aa_mlocs";
				}
			}

			DataTable aaTable = alarmDs != null ? alarmDs.Tables["Asset_AA_Mlocs"] : null;
			if (aaTable == null || aaTable.Rows.Count == 0)
				return Request.CreateResponse(HttpStatusCode.OK, EmptyThresholdPayload(queryUUID, mlocId, "none"));

			// Only the four limit calc types are kept for the one measurement location; other calc
			// types in the table are ignored.
			string selectExpr = String.Format(
				"(belmemex_mloc_id = {0}) AND (calc_type_id = 1 OR calc_type_id = 2 OR calc_type_id = 5 OR calc_type_id = 6)",
				mlocId);
			DataRow[] alarmRows = aaTable.Select(selectExpr);

			var thresholds = new List<object>();
			foreach (DataRow ra in alarmRows) {
				double vAa;
				// Rows whose value or calc type does not parse are skipped, not failed, so one bad
				// row does not hide the other limits.
				if (!TryParseHistorianDouble(ColumnText(ra, "value"), out vAa)) continue;
				int calcType;
				if (!int.TryParse(ColumnText(ra, "calc_type_id"), out calcType)) continue;
				// calc types 5/6 are the severe limits, 1/2 the caution limits;
				// 1 and 5 are reported as 'Above', 2 and 6 as 'Below'.
				bool severe = calcType == 5 || calcType == 6;
				bool above = calcType == 1 || calcType == 5;
				thresholds.Add(new { kind = severe ? "Severe" : "Caution", sortIndex = above ? "Above" : "Below", value = vAa, level = calcType });
			}

			var response = new {
				assetUUID = queryUUID,
				mlocId = mlocId,
				source = thresholds.Count > 0 ? source : "none",
				thresholds = thresholds
			};
			return Request.CreateResponse(HttpStatusCode.OK, response);
		} catch (Exception ex) {
			LogToFile("Error in GetHistorianThresholds: " + ex.ToString());
			return Request.CreateResponse(HttpStatusCode.InternalServerError,
				new { message = "Error getting historian thresholds", error = ex.Message });
		}
	}
	#endregion
	}
}
