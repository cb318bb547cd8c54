/*
 * Hosts forms as borderless, docked children of one control collection, and keeps each
 * IFormStackable form on a stack so the newest one can be closed first. AddForm embeds a form,
 * shows it and raises it. CloseTopForm pops the stack and closes that form. FormCount reports how
 * deep the stack is.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using ZenroLin.Simplified;

namespace MCEGoldGUI.Simplified
{
    internal class DisplayedFormController
    {
        private Stack<FormStackTag> formStack;
        private Control.ControlCollection controlContainer;
        private Dictionary<DisplayCategory, Stack<IFormStackable>> formCategories;

        public DisplayedFormController(Control.ControlCollection controlsCollection)
        {
            controlContainer = controlsCollection;
            formStack = new Stack<FormStackTag>();
        }

        public void AddForm(Form formToAdd, DisplayCategory category)
        {
            // A form already in the container skips setup and is not pushed again; it is only
            // shown and raised, so each form gets one stack entry.
            if (!controlContainer.Contains(formToAdd))
            {
                // TopLevel must be false before Add, because WinForms refuses to add a top-level
                // form as a child control.
                formToAdd.TopLevel = false;
                controlContainer.Add(formToAdd);
                formToAdd.FormBorderStyle = FormBorderStyle.None;
                formToAdd.Dock = DockStyle.Fill;

                // A form that does not implement IFormStackable is still embedded and shown but is
                // never tracked, so CloseTopForm cannot reach it and FormCount does not count it.
                if (formToAdd is IFormStackable)
                {
                    formStack.Push(new FormStackTag(formToAdd as IFormStackable, category));
                }
            }

            ShowForm(formToAdd);
            formToAdd.BringToFront();
        }

        public void CloseTopForm()
        {
            // The bottom entry is never popped: a count of 2 pops one and leaves 1, and a count of
            // 1 only logs a message.
            if (FormCount > 1)
            {
                var popFormTag = formStack.Pop();
                popFormTag.Form.CloseFormStackable();
            }
            else
            {
                Debug.Danger("Form stack is empty");
            }
        }

        public int FormCount
        {
            get
            {
                return formStack.Count;
            }
        }

        /// <summary>
        /// An IFormStackable form is shown through its own Show implementation; any other form
        /// falls back to Form.Show.
        /// </summary>
        private void ShowForm(Form formToShow)
        {
            if (formToShow is IFormStackable)
            {
                (formToShow as IFormStackable).Show();
            }
            else
            {
                formToShow.Show();
            }
        }

        /// <summary>
        /// Pairs a tracked form with the category it was added under.
        /// </summary>
        private class FormStackTag
        {
            public IFormStackable Form { get; set; }

            public DisplayCategory Category { get; set; }

            public FormStackTag(IFormStackable form = null, DisplayCategory category = DisplayCategory.Unknown)
            {
                this.Form = form;
                this.Category = category;
            }
        }
    }
}
