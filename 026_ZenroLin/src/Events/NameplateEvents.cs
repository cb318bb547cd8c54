/*
 * Static event hub announcing that a selection's nameplate name changed. The handler receives only
 * the args, without a sender.
 */
using System;

namespace ZenroLin.Events
{
    public delegate void NameplateUpdatedEventHandler(NameplateUpdatedEventArgs e);
    public class NameplateEvents : EventArgs
    {
        public static event NameplateUpdatedEventHandler Updated;

        public static void RaiseAssetSelectedEvent(NameplateUpdatedEventArgs e)
        {
            // When nobody is subscribed, raising does nothing. Handler exceptions reach the caller
            // uncaught.
            if (Updated != null)
            {
                Updated(e);
            }
        }

    }

    public class NameplateUpdatedEventArgs
    {
        public NameplateUpdatedEventArgs(SelectionIdentifier selection, String name)
        {
            this.Selection = selection;
            this.SelectionName = name;
        }

        public SelectionIdentifier Selection { get; set; }
        public String SelectionName { get; set; }
    }
}
