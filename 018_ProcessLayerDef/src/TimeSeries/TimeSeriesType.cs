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
    }
}
