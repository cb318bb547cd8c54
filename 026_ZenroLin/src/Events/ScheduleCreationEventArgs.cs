using ZenroLin;

namespace ZenroLin.Events
{
    /// <summary>
    /// Handler signature taking a sender and a ScheduleCreationEventArgs.
    /// </summary>
    public delegate void ScheduleCreationEventHandler(object sender, ScheduleCreationEventArgs e);
}
