/*
 * Combines a watchlist header, its assets and the API message for one call, under its own Guid
 * UUID; the asset list starts null.
 */
using System;
using System.Collections.Generic;

namespace ProcessLayerDef.AssetSpace.Watchlist
{
    public class WatchlistFill
    {
        public Guid UUID;

        public WatchlistBase oWatchlistBase;
        public List<Asset> oAssets;
        public APIMessage oMessage;

        public WatchlistFill() { }
    }
}
