namespace ProcessLayerDef.TimeSeries
{
    /// <summary>
    /// Enum values run from zero, SEGMENT = 0 and ASSET = 1, so reordering them changes any stored
    /// or sent numbers.
    /// </summary>
    public enum TimeSeriesType
    {
        SEGMENT,
        ASSET,
        // The labels the process layer (017) gives its series, one per kind of call.
        DATE_RANGED, GENERIC, measurement, computed, TimeSeriesTypeGraph, REFERENCE, TYPE_NONE,
        previousseriesbyticks, newerseriesbyticks, LIVELINDEX, MlocSegment, MlocAsset, Tag, TIME,
        TimeSeriesSummaryByDateInterval, TimeSeriesRaw, ByInterval, AssetSeries, Segment, RECENT, Numeric,
        NEWER_SERIES_BY_DAYS,
    }
}
