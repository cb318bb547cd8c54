/*
 * A single checkbox that, at setup time, reflects whether the tester reports a connection to the
 * Mtap. It then pushes its state to the UseMtap2Voltage flag of the supported test setup types
 * whenever it changes.
 */
using MCEGoldGUI.Simplified;
using ZenroLin.Emax.Test;
using System;
using System.Windows.Forms;

namespace MCEGoldGUI.Simplified.TestSetup.BelmemexControls
{
    public partial class SimpleMtap2Voltage : UserControl
    {
        #region Private variables
        private ZenroLin.ITestSetup testSetup;
        private ReferenceObjects references;
        #endregion

        #region Constructor
        public SimpleMtap2Voltage()
        {
            InitializeComponent();
        }
        #endregion

        #region Public methods
        public void InitializeControl(ref ZenroLin.ITestSetup testSetup)
        {
            this.testSetup = testSetup;
            this.references = GLOBALS.References;
            try
            {
                // The method is run by name through DynamicLoad and its result is cast to bool.
                // Any failure of the call or the cast is shown through Debug.DisplayError, and the
                // box is left unchanged.
                bool isConnected = (bool)DynamicLoad.RunMethod("2", "IsTesterConnectedToMtap", references);
                // CheckedChanged fires only when this actually changes the value, so a false
                // result leaves the setup's flag untouched.
                cboxUseMtap2Voltage.Checked = isConnected;
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex);
            }

            
        }
        #endregion

        #region Private methods
        private void checkBox1_CheckedChanged(object sender, EventArgs e)
        {
            // Only the three setup types tested here receive the flag; any other setup type is
            // ignored.
            if (this.testSetup is ZenroLin.Emax.Test.EmaxAutoTestSetup)
            {
                ((ZenroLin.Emax.Test.EmaxAutoTestSetup)testSetup).UseMtap2Voltage = cboxUseMtap2Voltage.Checked;
            }

            if (this.testSetup is ZenroLin.Emax.Test.PowerTestSetup)
            {
                ((ZenroLin.Emax.Test.PowerTestSetup)testSetup).UseMtap2Voltage = cboxUseMtap2Voltage.Checked;
            }

            if (this.testSetup is ZenroLin.Emax.Test.InRushTestSetup)
            {
                ((ZenroLin.Emax.Test.InRushTestSetup)testSetup).UseMtap2Voltage = cboxUseMtap2Voltage.Checked;
            }
        }
        #endregion
    }
}
