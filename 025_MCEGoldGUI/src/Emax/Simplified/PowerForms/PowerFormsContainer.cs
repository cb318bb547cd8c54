/*
 * Hosts the eight power-test forms in one panel and swaps between them with one button per test
 * type. Each button's Tag holds its test type. A click resets all eight buttons' colors,
 * highlights the clicked one, fetches that type's form from a PowerFormRepository the container
 * creates itself, and docks the form in the panel. The repository builds each form on its first
 * request and caches it. The phasor form is therefore built during construction, and the others on
 * their first click. CloseFormStackable closes the embedded forms and then the container.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Emax;
using Emax.belmemex.emax;
using ZenroLin.Emax;
using ZenroLin.belmemex.emax;
using ZenroLin.Simplified;

namespace MCEGoldGUI.Emax.Simplified.PowerForms {

    /// <summary>
    /// Contains logic to pre-initialize all forms needed for the power tests.
    /// The form fields are prefilled before the GUI loads; this is faster than loading the forms
    /// whenever the user clicks a test.
    /// </summary>
    public partial class PowerFormsContainer : Form, IFormStackable {

        private class TagData {
            public TagData(BelmemexPowerTestTypes testType) {
                TestType = testType;
            }

            public BelmemexPowerTestTypes TestType { get; set; }

            public Form FormToDisplay { get; set; }
        }

        private ReferenceObjects references;
        private Stack<Form> formStack = new Stack<Form>();
        private ActiveTestData testResults;
        /// <summary>
        /// Created by this container rather than injected. It rethrows any form-building exception,
        /// so a failure surfaces in the constructor or the click handler.
        /// </summary>
        private PowerFormRepository repository;

        public PowerFormsContainer(ref ActiveTestData atd, ref ReferenceObjects references) {
            InitializeComponent();
            this.references = references;
            this.testResults = atd;
            this.repository = new PowerFormRepository(ref references, atd);
            // Tags come first because SetButtonAsSelected reads TestType from the Tag of the
            // button it receives.
            AttachDataToButtons();
            AttachHandlersToButtons();
            // Shows the phasor form at startup, which builds it during construction.
            SetButtonAsSelected(btnPhasor);
        }

        private void AttachDataToButtons() {
            btnPhasor.Tag = new TagData(BelmemexPowerTestTypes.PHASOR_POWER);
            btnResults.Tag = new TagData(BelmemexPowerTestTypes.POWER_RESULTS);
            btnTimeDomain.Tag = new TagData(BelmemexPowerTestTypes.TIME_DOMAIN);
            btnInstant.Tag = new TagData(BelmemexPowerTestTypes.INSTANT_POWER);
            btnPowerFFT.Tag = new TagData(BelmemexPowerTestTypes.POWER_FFT);
            btnVHarmonics.Tag = new TagData(BelmemexPowerTestTypes.VOLTAGE_CURRENT_HARMONICS);
            btnVFFT.Tag = new TagData(BelmemexPowerTestTypes.VOLTAGE_CURRENT_FFT);
            // Each button wired in AttachHandlersToButtons needs a TagData here, because
            // SetButtonAsSelected reads the tag without a check.
            btnPowerHarmonics.Tag = new TagData(BelmemexPowerTestTypes.POWER_HARMONICS);
        }

        private Form OpenForm(BelmemexPowerTestTypes testType) {
            return repository.GetFormForTestType(testType);
        }

        private void AttachHandlersToButtons() {
            btnPhasor.Click += SpecificTest_ClickHandler;
            btnResults.Click += SpecificTest_ClickHandler;
            btnTimeDomain.Click += SpecificTest_ClickHandler;
            btnVFFT.Click += SpecificTest_ClickHandler;
            btnVHarmonics.Click += SpecificTest_ClickHandler;
            btnInstant.Click += SpecificTest_ClickHandler;
            btnPowerFFT.Click += SpecificTest_ClickHandler;
            btnPowerHarmonics.Click += SpecificTest_ClickHandler;
        }

        private void SpecificTest_ClickHandler(object sender, EventArgs e) {
            ResetAllButtonsToDefaultStyle();
            SetButtonAsSelected(sender as Button);
        }

        private void ResetAllButtonsToDefaultStyle() {
            ResetButtonToDefault(btnPhasor);
            ResetButtonToDefault(btnResults);
            ResetButtonToDefault(btnTimeDomain);
            ResetButtonToDefault(btnVFFT);
            ResetButtonToDefault(btnVHarmonics);
            ResetButtonToDefault(btnInstant);
            ResetButtonToDefault(btnPowerFFT);
            // Lists all eight buttons so the previous selection loses its highlight whichever
            // button it was; a new button must be added here as well.
            ResetButtonToDefault(btnPowerHarmonics);
        }
        private void ResetButtonToDefault(Button btn) {
            btn.UseVisualStyleBackColor = true;
            btn.ForeColor = DefaultForeColor;
            btn.BackColor = System.Drawing.SystemColors.Control;
        }

        /// <summary>
        /// Helper method to set the selected button.
        /// </summary>
        /// <param name="selectedButton"></param>
        private void SetButtonAsSelected(Button selectedButton) {
            selectedButton.BackColor = System.Drawing.Color.Blue;
            selectedButton.ForeColor = System.Drawing.Color.White;

            TagData tag = selectedButton.Tag as TagData;
            Form formToDisplay = OpenForm(tag.TestType);

            AddFormToInternalPanel(formToDisplay);

            Debug.WriteLine("Selected button: " + selectedButton.Text);
        }

        private void AddFormToInternalPanel(Form form) {
            // Only a form's first display configures it and pushes it on the stack. Afterwards it
            // is just shown and brought in front of the other forms that stay in the panel.
            if (formContainerPanel.Controls.Contains(form) == false) {
                // WinForms rejects adding a top-level form to a control, so TopLevel is cleared
                // before the Add.
                form.TopLevel = false;

                formContainerPanel.Controls.Add(form);
                form.FormBorderStyle = FormBorderStyle.None;
                form.Dock = DockStyle.Fill;
                if (form != null) {
                    AddChildFormToWorkspace(form);
                }
            }

            form.Show();
            form.BringToFront();
        }

        private void AddChildFormToWorkspace(Form stackableObj) {
            formStack.Push(stackableObj);
        }

        public void CloseFormStackable() {
            try {
                while (formStack.Count > 0) {
                    // Forms close most recent first. An exception ends the loop and leaves the
                    // rest on the stack, yet finally always closes the container.
                    Form child = formStack.Pop();
                    child.Close();
                }
            } catch (Exception e) {
                Debug.DisplayError(e);
            } finally {
                Close();
            }

        }
    }
}
