using System.Collections.Generic;
using ZenroLin.AssetManager;

namespace BelteDor.AssetManager
{
    /// <summary>
    /// Business Logic for the watch lists functions
    /// </summary>
    public class WatchListBL
    {
        /// <summary>
        /// Gets the repository responsible for retrieving data about the watch list.
        /// </summary>
        /// <value>
        /// The watch list repo.
        /// </value>
        public IWatchlistRepository WatchListRepo { get;  set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="WatchListBL"/> class.
        /// </summary>
        /// <param name="watchlistRepository">The watchlist repository.</param>
        public WatchListBL(IWatchlistRepository watchlistRepository)
        {
            // No null check; a null repository fails on first call.
            WatchListRepo = watchlistRepository;
        }
               

        /// <summary>
        /// Gets the sites watch lists.
        /// </summary>
        /// <returns>
        /// A list of Sites and their watchlists. Does not return assets in the watchlist.
        /// </returns>
        public IList<Site> GetSitesWatchLists()
        {
            // Sites come back with watchlist headers only, not the assets in them.
            return WatchListRepo.GetSitesWatchLists();
        }

        /// <summary>
        /// Gets the watchlist.
        /// </summary>
        /// <param name="watchlistId">The watchlist id.</param>
        /// <returns></returns>
        public WatchList GetWatchlist(int watchlistId)
        {
            var watchlist = this.WatchListRepo.GetWatchlist(watchlistId);

            return watchlist;
        }
    }

    
}
