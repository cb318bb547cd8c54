using System.Collections.Generic;
using ZenroLin.AssetManager;

namespace BelteDor
{
    /// <summary>
    /// Read access to watchlists: one by id, or all sites with their watchlist headers.
    /// </summary>
    public interface IWatchlistRepository
    {
        /// <summary>
        /// Gets the watchlist.
        /// </summary>
        /// <param name="watchlistID">The identifier for the watchlist.</param>
        /// <returns>A specific watchlist's header information</returns>
        WatchList GetWatchlist(int watchlistID);

        /// <summary>
        /// Gets the sites watch lists.
        /// </summary>
        /// <returns>All of the Sites and their respective watchlists.</returns>
        IList<Site> GetSitesWatchLists();
    }
}
