/*
 * A series record whose data is carried as one string, keyed by type and ids.
 */
namespace ProcessLayerDef.TimeSeries
{
    public class TimeSeries
    {
        public string UUID;
        public TimeSeriesType type;
        public int belmemexMlocTypeId;
        public int belmemexAsSectId;
        public int testTypeId;

        public string data;
    }
}
