/*
 * Carries the TestListItem that became selected to handlers of a selection change.
 */
using ZenroLin.Messaging;

namespace MCEGoldGUI.Simplified.TestSetup
{
    public class SelectionChangedEventArgs
    {
        public TestListItem TestListItem { get; private set; }

        public SelectionChangedEventArgs(TestListItem item)
        {
            this.TestListItem = item;
        }
    }
}
