using System;
using System.Collections.Generic;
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
        /// With no subscribers raising is silent; a handler failure is logged, the remaining
        /// handlers still run, and the failures are then thrown together.
        /// </summary>
        public static void RaiseScheduleCreationEvent(object sender, SelectionIdentifier asset)
        {
            ScheduleCreationEventHandler handler = Changed;
            if (handler == null)
            {
                return;
            }
            var args = new ScheduleCreationEventArgs(asset);
            var errors = new List<Exception>();
            foreach (ScheduleCreationEventHandler h in handler.GetInvocationList())
            {
                try
                {
                    h(sender, args);
                }
                catch (Exception ex)
                {
                    // A handler failure is logged and kept so the caller learns of it.
                    Debug.Info("ScheduleCreation Event was caught");
                    errors.Add(ex);
                }
            }
            if (errors.Count > 0)
            {
                throw new AggregateException(errors);
            }
        }
    }
}
