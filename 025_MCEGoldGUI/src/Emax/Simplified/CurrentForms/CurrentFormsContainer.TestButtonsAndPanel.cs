/*
 * Hosts the current-test forms in one panel and switches between them with the Spectrum and Time
 * Domain buttons. Each button's Tag carries its test type. A click restyles both buttons, asks the
 * injected repository for that type's form and docks the form in the panel. The Spectrum form is
 * fetched in the constructor; later selections reuse the repository's cached forms. Each form is
 * pushed on formStack the first time it is embedded, so CloseFormStackable can close the forms
 * before closing the container.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Emax;
using Emax.belmemex.emax;
using ZenroLin.Emax;
using ZenroLin.belmemex.emax;
using ZenroLin.Simplified;

namespace MCEGoldGUI.Emax.Simplified.CurrentForms {

    /// <summary>
    /// Contains logic to pre-initialize all forms needed for the current tests.
    /// The form fields are fully initialized before the GUI loads; this is faster than loading the forms
    /// whenever the user clicks a test.
    /// </summary>
    public partial class CurrentFormsContainer : Form, IFormStackable {

        private class TagData {
            public TagData(BelmemexCurrentTestTypes testType) {
                TestType = testType;
            }

            public BelmemexCurrentTestTypes TestType { get; set; }

            public Form FormToDisplay { get; set; }
        }

        private ReferenceObjects references;
        /// <summary>
        /// Holds the forms embedded in the panel, in the order they were first shown; only
        /// CloseFormStackable pops them.
        /// </summary>
        private Stack<Form> formStack = new Stack<Form>();
        private ActiveTestData testResults;
        /// <summary>
        /// The concrete repository passed in decides which analysis's forms the two buttons show.
        /// </summary>
        private ICurrentFormRepository repository;

        public CurrentFormsContainer(ref ActiveTestData atd, ICurrentFormRepository repository, ref ReferenceObjects references) {
            InitializeComponent();
            this.references = references;
            this.testResults = atd;
            this.repository = repository;
            // Tags must be set before the first SetButtonAsSelected, which reads TestType from the
            // button's Tag.
            AttachDataToButtons();
            AttachHandlersToButtons();
            // Fetches and shows the Spectrum form during construction, so that form's
            // initialization runs here.
            SetButtonAsSelected(btnSpectrum);
        }

        private void AttachDataToButtons() {
            btnSpectrum.Tag = new TagData(BelmemexCurrentTestTypes.SPECTRUM);
            btnTimeDomain.Tag = new TagData(BelmemexCurrentTestTypes.TIME_DOMAIN);
        }

        private Form OpenForm(BelmemexCurrentTestTypes testType) {
            return repository.GetFormForTestType(testType);
        }

        private void AttachHandlersToButtons() {
            btnSpectrum.Click += SpecificTest_ClickHandler;
            btnTimeDomain.Click += SpecificTest_ClickHandler;
        }

        private void SpecificTest_ClickHandler(object sender, EventArgs e) {
            ResetAllButtonsToDefaultStyle();
            // The sender is one of the two buttons, and both received a TagData in
            // AttachDataToButtons.
            SetButtonAsSelected(sender as Button);
        }

        private void ResetAllButtonsToDefaultStyle() {
            ResetButtonToDefault(btnSpectrum);
            ResetButtonToDefault(btnTimeDomain);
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
            // A form is configured and pushed on the stack only on its first display. Later
            // selections just show it and raise it above the other forms that remain in the panel.
            if (formContainerPanel.Controls.Contains(form) == false) {
                // WinForms will not add a top-level form to another control's Controls, so
                // TopLevel is cleared before the Add.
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
                    // Forms close in reverse order of first display. If a Close throws, the loop
                    // ends and the remaining forms stay on the stack, but finally still closes the
                    // container.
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
