/*
 * Static event hub that announces a newly selected asset to any subscriber, wrapping the asset in
 * event args.
 */
using System;

using ZenroLin;
using ZenroLin.AssetManager;

namespace ZenroLin.Events
{
    public delegate void AssetSelectedEventHandler(object sender, AssetSelectedChangedEventArgs e);

    public class AssetSelectedChangedEventArgs : EventArgs
    {
        Asset asset;

        public AssetSelectedChangedEventArgs(Asset asset)
        {
            this.asset = asset;
        }

        public Asset Asset
        {
            get { return asset; }
        }
    }

    public class AssetSelectionEvents
    {
        public static event AssetSelectedEventHandler Changed;

        /// <summary>
        /// No catch; raising with no subscribers does nothing.
        /// </summary>
        public static void RaiseAssetSelectedEvent(object sender, Asset asset)
        {
            // Copying the event into a local before the null check means an unsubscribe between
            // the check and the call cannot leave a null delegate to invoke.
            AssetSelectedEventHandler handler = Changed;
            if (handler != null)
                handler(sender, new AssetSelectedChangedEventArgs(asset));
        }
    }
}
