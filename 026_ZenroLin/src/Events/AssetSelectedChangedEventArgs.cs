/*
 * Delegate for handlers told that the selected asset has changed.
 */
using System;
using ZenroLin;

namespace ZenroLin.Events
{
    public delegate void AssetSelectedEventHandler(Object sender, AssetSelectedChangedEventArgs e);
}
