/*
 * Lets the user choose an asset section from a drop-down and then a test from a row of generated
 * buttons. It raises AssetSectionSelectionChanged and TestTypeSelectionChanged so a listener can
 * respond, for example by passing back a setup view that DisplayFragment docks into the workspace
 * panel. LoadSectionAndTestTypes stores each section's sorted test list in its drop-down entry,
 * and selecting an entry rebuilds the buttons from that list. Each button copies btnTemplate's
 * look and carries its test summary in Tag, which the click handler reads. A stack of embedded
 * forms lets CloseFormStackable close them before closing the form itself.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZenroLin;
using ZenroLin.AssetManager;
using ZenroLin.Simplified;

namespace MCEGoldGUI.Emax.Simplified.TestSetup
{
   
    public class TestSelectionForm : Form, IFormStackable, ITestSetupContainerView
    {
        /// <summary>
        /// ComboBox items with no DisplayMember are shown through ToString, so the entry displays
        /// the section name while Tag carries that section's test list.
        /// </summary>
        private class DropDownTag
        {
            public DropDownTag(string textToDisplay, object tagItem)
            {
                this.DisplayText = textToDisplay;
                this.Tag = tagItem;
            }

            public object Tag { get; set; }
            public string DisplayText { get; set; }
            public override string ToString()
            {
                return this.DisplayText;
            }
        }

        private Button btnTemplate;
        private Panel testSetupPanel;
        private Label label1;
        private ComboBox sectionDropDown;
        private FlowLayoutPanel buttonPanel;
        private Stack<IFormStackable> formStack = new Stack<IFormStackable>();
        private System.ComponentModel.IContainer components = null;

        public TestSelectionForm()
        {
            InitializeComponent();
        }

        private void sectionDropdown_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                ClearButtonPanel();

                // An item that is not a DropDownTag, or a Tag that is not a summary list, makes
                // this code throw. The catch below then reports the error, possibly after the
                // button panel has already been cleared.
                var dd = (DropDownTag)sectionDropDown.SelectedItem;
                var tests = dd.Tag as List<BelmemexAssetTechSummary>;
                foreach (var test in tests)
                {
                    var btn = CloneButton(btnTemplate);
                    btn.Text = test.TestName;

                    buttonPanel.Controls.Add(btn);

                    btn.Click += SpecificTest_ClickHandler;
                    btn.Tag = test;
                }

                if (AssetSectionSelectionChanged != null)
                {
                    // The section event carries a null summary, because no test is selected until
                    // a button is clicked.
                    AssetSectionSelectionChanged(this, new TestTypeSelectionEventArgs((BelmemexAssetTechSummary)null));
                }
            }
            catch (Exception ex)
            {
                Util.Debug.DisplayError(ex, "");
            }
        }

        private void ClearButtonPanel()
        {
            // Each control is removed before it is disposed, and index 0 is taken every time, so
            // the loop stops when the collection is empty.
            while (buttonPanel.Controls.Count > 0)
            {
                var ctrl = buttonPanel.Controls[0];
                buttonPanel.Controls.RemoveAt(0);
                ctrl.Dispose();
            }
        }

        /// <summary>
        /// Only appearance is copied: text, tag and click handlers are not, so every caller sets
        /// them on the new button.
        /// </summary>
        private Button CloneButton(Button buttonToClone)
        {           
            var newButton = new Button
            {
                BackColor = buttonToClone.BackColor,
                ForeColor = buttonToClone.ForeColor,
                FlatStyle = buttonToClone.FlatStyle,
                Size = buttonToClone.Size,
                Font = buttonToClone.Font,
            };

            return newButton;
        }

        /// <summary>
        /// Only the first button whose summary has the requested TestType is activated. If none
        /// matches, no event is raised and the button styles stay as they are.
        /// </summary>
        public void SelectTestToDisplay(BelmemexTestTypes testType)
        {
            foreach (var ctrl in buttonPanel.Controls)
            {
                var btn = ctrl as Button;
                if (btn != null)
                {
                    if (btn.Tag != null)
                    {
                        // Every button added to this panel gets a BelmemexAssetTechSummary as its
                        // Tag.
                        var test = (BelmemexAssetTechSummary)btn.Tag;
                        if (test.TestType == testType)
                        {
                            this.SpecificTest_ClickHandler(btn, new EventArgs());
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Activates whichever button comes first in the panel. An empty panel does nothing.
        /// </summary>
        public void SelectFirstAvailableTest()
        {
            foreach (var ctrl in buttonPanel.Controls)
            {
                var btn = ctrl as Button;
                if (btn != null)
                {
                    this.SpecificTest_ClickHandler(btn, new EventArgs());
                    break;
                }
            }                
        }

        private void SpecificTest_ClickHandler(object sender, EventArgs e)
        {
            // Every button is reset first, so at most one button shows the selected colours after
            // a click.
            this.ResetAllButtonsToDefaultStyle();

            var btn = sender as Button;
            var test = btn.Tag as BelmemexAssetTechSummary;

            // The clicked button is highlighted only when there is a subscriber. Without one, the
            // click just leaves all buttons in their default style.
            if (TestTypeSelectionChanged != null)
            {
                TestTypeSelectionChanged(this, new TestTypeSelectionEventArgs(test));
                this.SetButtonAsSelected(btn);
            }
        }

        private void SetButtonAsSelected(Button selectedButton)
        {
            selectedButton.BackColor = Color.Blue;
            selectedButton.ForeColor = Color.White;
            selectedButton.Focus();
            Util.Debug.WriteLine("Selected button: " + selectedButton.Text);
        }

        private void AddChildFormToWorkspace(IFormStackable stackableObj)
        {
            // For a form already on the stack, the entries above it are popped without being
            // closed or shown. The loop ends because Contains guarantees the form is found.
            if (formStack.Contains(stackableObj))
            {
                while (formStack.Peek() != stackableObj)
                {
                    formStack.Pop();
                }
            }
            else
            {
                formStack.Push(stackableObj);
                var childForm = stackableObj as Form;

                AddFormToTestSetupPanel(childForm);
            }
        }
        
        private void AddFormToTestSetupPanel(Form form)
        {
            if (form == null)
            {
                return;
            }

            // WinForms will not add a top-level form as a child control, so TopLevel is cleared
            // first. Docking it to fill removes the border and sizes it to the panel. The Contains
            // check stops the same form from being embedded twice.
            if (!this.testSetupPanel.Contains(form))
            {
                form.TopLevel = false;
                this.testSetupPanel.Controls.Add(form);
                form.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
                form.Dock = DockStyle.Fill;
            }

            // BringToFront places the form above the controls already in the panel, including
            // btnTemplate, label1 and any earlier fragments.
            form.Show();
            form.BringToFront();
            form.Focus();
        }

        /// <summary>
        /// Attempts to close all child-forms embedded in the workspace panel
        /// </summary>
        public void CloseFormStackable()
        {
            // Child forms are closed newest first, before this form closes.
            while(formStack.Count > 0)
            {
                var form = formStack.Pop();
                form.CloseFormStackable();
            }

            this.Close();
        }

        private void ResetAllButtonsToDefaultStyle()
        {
            foreach (var ctrl in this.buttonPanel.Controls)
            {
                // A control that is not a Button becomes null here, and ResetButtonToDefault skips
                // it.
                this.ResetButtonToDefault(ctrl as Button);
            }
        }

        private void ResetButtonToDefault(Button btn)
        {
            if (btn != null)
            {
                btn.UseVisualStyleBackColor = true;
                btn.ForeColor = Control.DefaultForeColor;
                btn.BackColor = SystemColors.Control;
                btn.Enabled = true;
            }
        }

        #region ITestSetupContainerView
        public void Display()
        {
            this.Show();
            this.Focus();
            // Making the workspace panel the active control keeps keyboard focus off the drop-down
            // and the buttons.
            this.ActiveControl = this.testSetupPanel;
        }

        public void DisplayFragment(ITestSetupView fragment)
        {
            this.AddFormToTestSetupPanel(fragment as Form);
        }

        public bool CloseDisplay()
        {
            this.Close();
            return true;
        }

        public void LoadSectionAndTestTypes(List<BelmemexAssetTechSummary> assetTechSummary, List<BelmemexTechSummaryAttributes> availableSectionsToTest)
        {
            sectionDropDown.Items.Clear();
            ClearButtonPanel();

            foreach (BelmemexTechSummaryAttributes sectionType in availableSectionsToTest)
            {
                // CollectorMode tests never get a button. The rest are filtered to the current
                // section and sorted by TestOrderingSequence.
                var testTypes = assetTechSummary.Where(
                        x => x.TestType != BelmemexTestTypes.CollectorMode 
                        && x.AssetSectionType == sectionType.AssetSectionType)
                    .OrderBy(x => x.TestOrderingSequence).ToList();

                sectionDropDown.Items.Add(new DropDownTag(sectionType.AssetSectionName, testTypes));

                foreach (var test in testTypes)
                {
                    var btn = CloneButton(btnTemplate);
                    btn.Text = test.TestName;
                    btn.Tag = test.TestType;
                    buttonPanel.Controls.Add(btn);
                    btn.Click += SpecificTest_ClickHandler;
                    // This overwrites the test type set above. Handlers cast Tag to
                    // BelmemexAssetTechSummary, so the summary must be the final value.
                    btn.Tag = test;
                }
            }
            // With no sections, nothing is selected and the panel stays empty.
            if (sectionDropDown.Items.Count > 0)
            {
                // Items.Clear above leaves no selection, so setting index 0 always raises
                // SelectedIndexChanged. That handler clears the panel and rebuilds it with only
                // the first section's buttons, replacing those added in the loop.
                sectionDropDown.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Both events are raised only from within this form, and a handler may be absent, so each
        /// raise checks for null first.
        /// </summary>
        public event EventHandler<TestTypeSelectionEventArgs> AssetSectionSelectionChanged;
        public event EventHandler<TestTypeSelectionEventArgs> TestTypeSelectionChanged;
        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TestSelectionForm));
            this.btnTemplate = new System.Windows.Forms.Button();
            this.testSetupPanel = new System.Windows.Forms.Panel();
            this.label1 = new System.Windows.Forms.Label();
            this.sectionDropDown = new System.Windows.Forms.ComboBox();
            this.buttonPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.testSetupPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnTemplate
            // 
            this.btnTemplate.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.btnTemplate, "btnTemplate");
            this.btnTemplate.Name = "btnTemplate";
            this.btnTemplate.UseVisualStyleBackColor = false;
            // 
            // testSetupPanel
            // 
            resources.ApplyResources(this.testSetupPanel, "testSetupPanel");
            this.testSetupPanel.BackColor = System.Drawing.SystemColors.ActiveCaption;
            this.testSetupPanel.Controls.Add(this.btnTemplate);
            this.testSetupPanel.Controls.Add(this.label1);
            this.testSetupPanel.Name = "testSetupPanel";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // sectionDropDown
            // 
            this.sectionDropDown.DropDownHeight = 125;
            this.sectionDropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.sectionDropDown, "sectionDropDown");
            this.sectionDropDown.FormattingEnabled = true;
            this.sectionDropDown.Items.AddRange(new object[] {
            resources.GetString("sectionDropDown.Items"),
            resources.GetString("sectionDropDown.Items1"),
            resources.GetString("sectionDropDown.Items2")});
            this.sectionDropDown.Name = "sectionDropDown";
            this.sectionDropDown.SelectedIndexChanged += new System.EventHandler(this.sectionDropdown_SelectedIndexChanged);
            // 
            // buttonPanel
            // 
            resources.ApplyResources(this.buttonPanel, "buttonPanel");
            this.buttonPanel.Name = "buttonPanel";
            // 
            // TestSelectionForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.buttonPanel);
            this.Controls.Add(this.sectionDropDown);
            this.Controls.Add(this.testSetupPanel);
            this.Name = "TestSelectionForm";
            this.testSetupPanel.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
