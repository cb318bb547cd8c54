/*
 * Groups three DataSets of settings: per asset, global and template data.
 */
using System.Data;

namespace ProcessLayerDef
{
    public class FaulZoneAASettings
    {
        public DataSet DsAASettingsByAsset { get; set; }
        public DataSet DsAASettingsGlobal { get; set; }
        public DataSet DsAATemplateData { get; set; }
    }
}
