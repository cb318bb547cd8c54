using System;
using belmemex.util;

namespace ZenroLin.Events
{
    public delegate void ScheduleCreationEventHandler(object sender, ScheduleCreationEventArgs e);

    public class ScheduleCreationEventArgs : EventArgs
    {
        public ScheduleCreationEventArgs(SelectionIdentifier asset)
        {
            this.SelectedAsset = asset;
        }

        public SelectionIdentifier SelectedAsset { get; set; }
    }

    public class ScheduleCreationEvents
    {
        public static event ScheduleCreationEventHandler Changed;

        /// <summary>
        /// With no subscribers Changed is null and the call throws; the catch logs it, so raising
        /// is always silent.
        /// </summary>
        public static void RaiseScheduleCreationEvent(object sender, SelectionIdentifier asset)
        {
            try
            {
                Changed(sender, new ScheduleCreationEventArgs(asset));
            }
            catch 
            {
                // Every failure, including one from a handler, is logged with the same message and
                // the exception is discarded.
                Debug.Info("ScheduleCreation Event was caught");
            }
        }
    }
}
