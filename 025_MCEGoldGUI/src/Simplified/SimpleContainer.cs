using System;
using System.Drawing;
using System.Windows.Forms;
using BelteDor.AssetManager;
using MCEGoldGUI.UserControls;
using ZenroLin;

namespace MCEGoldGUI.Simplified
{
    /// <summary>
    /// The container window of the simplified GUI: the navigation buttons on the left, the selected
    /// asset's name, condition code and nameplate on top, its test-setup summary, and the main panel in
    /// which SimpleContainerController stacks the category forms.
    /// </summary>
    public partial class SimpleContainer : Form
    {
        private SimpleContainerController controller;
        private ReferenceObjects references;

        public SimpleContainer(SimpleContainerController containerController, ref ReferenceObjects refObjects)
        {
            InitializeComponent();
            controller = containerController;
            references = refObjects;
            // Nothing can be tested or looked up until an asset is selected on the home screen.
            SetAssetButtonsEnabled(false);
        }

        /// <summary>
        /// The controls of the panel the category forms are shown in.
        /// </summary>
        public Control.ControlCollection MainPanel
        {
            get { return mainPanel.Controls; }
        }

        /// <summary>
        /// Removes every form from the main panel.
        /// </summary>
        public void ClearControls()
        {
            mainPanel.Controls.Clear();
        }

        public void DisplayAssetName(string assetName)
        {
            lblAssetName.Text = assetName;
        }

        /// <summary>
        /// Back and Exit share one place: Back while forms are stacked over home, Exit otherwise.
        /// </summary>
        public void DisplayBackButton()
        {
            btnExit.Visible = false;
            btnBack.Visible = true;
        }

        public void DisplayExitButton()
        {
            btnBack.Visible = false;
            btnExit.Visible = true;
        }

        public void EnableHomeButton()
        {
            btnHome.Enabled = true;
        }

        public void DisableHomeButton()
        {
            btnHome.Enabled = false;
        }

        /// <summary>
        /// Called once an asset is selected: the buttons that act on the selected asset come on.
        /// </summary>
        public void enableSimpleContainerButtons()
        {
            SetAssetButtonsEnabled(true);
        }

        private void SetAssetButtonsEnabled(bool enabled)
        {
            btnEmaxTest.Enabled = enabled;
            btnMceTest.Enabled = enabled;
            btnTestHistory.Enabled = enabled;
            btnFaultZone.Enabled = enabled;
            btnMessageCenter.Enabled = enabled;
            btnComposeMessage.Enabled = enabled;
            btnSchedules.Enabled = enabled;
        }

        /// <summary>
        /// Shows the condition code (health level) of the selected asset, in its colour where the
        /// asset carries one.
        /// </summary>
        public void InitializeConditionCodeControl(ref ReferenceObjects refObjects, belmemex.util.selection.Asset asset)
        {
            references = refObjects;
            string healthName = asset.belmemex_health_name;
            string colorCode = asset.lc_color_code;
            // The selection built from the event carries no health; the active asset does when it is
            // the same asset.
            if (string.IsNullOrEmpty(healthName) && refObjects != null && refObjects.ActiveAsset != null
                && refObjects.ActiveAsset.asset_UUID == asset.asset_UUID)
            {
                healthName = refObjects.ActiveAsset.belmemex_health_name;
                colorCode = refObjects.ActiveAsset.lc_color_code;
            }
            lblConditionCode.Text = healthName;
            lblConditionCode.BackColor = SystemColors.Control;
            if (!string.IsNullOrEmpty(colorCode))
            {
                try
                {
                    lblConditionCode.BackColor = ColorTranslator.FromHtml(colorCode);
                }
                catch (Exception)
                {
                    Debug.Warning("Unknown condition code colour: " + colorCode);
                }
            }
        }

        /// <summary>
        /// Shows the asset's tag, type and manufacturer as the nameplate line.
        /// </summary>
        public void InitializeNameplateControl(AssetInfoBL assetInfoBL, ReferenceObjects refObjects, SelectionIdentifier selection)
        {
            try
            {
                ZenroLin.AssetManager.Asset asset = assetInfoBL.GetAssetInfo(selection);
                lblNameplate.Text = string.Join("   ", new string[] { asset.LcUserAsTag, asset.AssetTypeName, asset.ManufacturerName }).Trim();
            }
            catch (Exception ex)
            {
                lblNameplate.Text = "";
                Debug.DisplayError(ex, "");
            }
        }

        public void InitializeTestSetupSummary(AssetInfoBL assetInfoBL, TestSetupBL testSetupBL, SelectionIdentifier selection)
        {
            selectionTestSetupSummary1.InitializeControl(assetInfoBL, testSetupBL, selection);
        }

        #region --- navigation buttons ---

        private void btnHome_Click(object sender, EventArgs e)
        {
            controller.DisplayHome();
        }

        private void btnBack_Click(object sender, EventArgs e)
        {
            controller.CloseTopMostForm();
        }

        private void btnExit_Click(object sender, EventArgs e)
        {
            controller.CloseView();
        }

        private void btnEmaxTest_Click(object sender, EventArgs e)
        {
            controller.DisplayEmaxTestSetup();
        }

        private void btnMceTest_Click(object sender, EventArgs e)
        {
            controller.DisplayMceTestSetup();
        }

        private void btnTestHistory_Click(object sender, EventArgs e)
        {
            controller.DisplayTestHistory();
        }

        private void btnFaultZone_Click(object sender, EventArgs e)
        {
            controller.DisplayFaultZone();
        }

        private void btnMessageCenter_Click(object sender, EventArgs e)
        {
            controller.DisplayMessageCenter();
        }

        private void btnComposeMessage_Click(object sender, EventArgs e)
        {
            controller.DisplayComposeMessage();
        }

        private void btnSchedules_Click(object sender, EventArgs e)
        {
            controller.DisplaySchedules();
        }

        #endregion --- navigation buttons ---
    }
}
