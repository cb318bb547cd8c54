/*
 * Static event hub that asks subscribers to refresh a message list for a selection, reporting
 * failures instead of throwing.
 */
using System;
using belmemex.util;

using ZenroLin.AssetManager;

namespace ZenroLin.Events
{
    public delegate void MessageCotrollerEventHandler(object sender, MessageCotrollerEventArgs e);

    public class MessageCotrollerEventArgs : EventArgs
    {
        public MessageCotrollerEventArgs(SelectionIdentifier asset)
        {
            this.SelectedAsset = asset;
        }

        public SelectionIdentifier SelectedAsset { get; set; }


    }

    public class MessageControllerEvents
    {
        public static event MessageCotrollerEventHandler Refresh;

        public static void RaiseMessageListRefreshEvent(object sender, SelectionIdentifier asset)
        {
            try
            {
                // Invoked without a null check. Any exception, including the one thrown when
                // nobody is subscribed, goes to Debug.DisplayError. A throwing handler also stops
                // the handlers after it.
                Refresh(sender, new MessageCotrollerEventArgs(asset));
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex, "");
            }
        }
    }
}
