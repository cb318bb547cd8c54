using BelteDor.Messaging;
using ZenroLin;

namespace MCEGoldGUI.Mce.Simplified.TestSetup
{
    /// <summary>
    /// The RIC setup form. Like the bar-to-bar setup, the RIC setup has no low limit (RICTestSetup turns
    /// it off): only the test location and the pre-test note are bound, so it is the bar-to-bar form
    /// under its own name and title.
    /// </summary>
    public class RICTestSetupForm : BarToBarTestSetupForm
    {
        public RICTestSetupForm(ITestSetup _testSetup, MessagesBL _messaging) : base(_testSetup, _messaging)
        {
            Name = "RICTestSetupForm";
            Text = "RIC Test Setup Form";
        }

        protected override BarToBarTestSetupForm CreateCopy(ITestSetup _testSetup, MessagesBL _messaging)
        {
            return new RICTestSetupForm(_testSetup, _messaging);
        }
    }
}
