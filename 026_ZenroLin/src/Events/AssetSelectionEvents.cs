using System;

using ZenroLin;
using ZenroLin.AssetManager;

namespace ZenroLin.Events
{
    public delegate void AssetSelectedEventHandler(object sender, AssetSelectedChangedEventArgs e);

    /// <summary>
    /// Read-only wrapper; the asset is fixed at construction.
    /// </summary>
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
        /// No null check and no catch, so raising with no subscribers throws a
        /// NullReferenceException to the caller.
        /// </summary>
        public static void RaiseAssetSelectedEvent(object sender, Asset asset)
        {
            Changed(sender, new AssetSelectedChangedEventArgs(asset));
        }
    }
}
