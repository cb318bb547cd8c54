/*
 * References either an asset or a site: the constructor creates exactly one of the two, and the
 * other stays null, so its key is omitted from JSON.
 */
using Newtonsoft.Json;
using System;

namespace ProcessLayerDef.DTOs
{
    public class Entity
    {
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public CCOMAssetDTO asset = null;
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public CCOMSiteDTO site = null;
        public Entity(Boolean isAsset)
        {
            if (isAsset)
            {
                this.asset = new CCOMAssetDTO();
            }
            else
            {
                this.site = new CCOMSiteDTO();
            }
        }
    }
}
