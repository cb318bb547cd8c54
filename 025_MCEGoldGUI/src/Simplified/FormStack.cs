/*
 * Keeps a single stack of embedded forms with no categories. AddForm hosts a form as a borderless,
 * docked child of the shared control collection and tracks it if it is IFormStackable.
 * CloseTopForm closes the newest tracked form.
 */
namespace MCEGoldGUI.Simplified
{
    using System.Collections.Generic;
    using System.Windows.Forms;
    using ZenroLin.Simplified;

    internal class FormStack
    {
        private Stack<IFormStackable> formStack;
        private Control.ControlCollection controlContainer;

        public FormStack(Control.ControlCollection controlsCollection)
        {
            this.controlContainer = controlsCollection;
            this.formStack = new Stack<IFormStackable>();
        }

        public void AddForm(Form formToAdd)
        {
            // A form that is already hosted skips setup and the push; it is only shown and raised
            // again.
            if (!this.controlContainer.Contains(formToAdd))
            {
                // TopLevel has to be cleared before Add, because a top-level form cannot become a
                // child control.
                formToAdd.TopLevel = false;
                this.controlContainer.Add(formToAdd);
                formToAdd.FormBorderStyle = FormBorderStyle.None;
                formToAdd.Dock = DockStyle.Fill;

                // A form that is not IFormStackable is displayed but never tracked or closed
                // through this stack.
                if (formToAdd is IFormStackable)
                {
                    this.formStack.Push(formToAdd as IFormStackable);
                }
            }

            this.ShowForm(formToAdd);
            formToAdd.BringToFront();
        }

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

        public void CloseTopForm()
        {
            // At least one form always stays tracked: with a single form the call only logs a
            // message.
            if (this.FormCount > 1)
            {
                IFormStackable form = this.formStack.Pop();
                form.CloseFormStackable();
            }
            else
            {
                Debug.Danger("Form stack is empty");
            }
        }

        public int FormCount { get { return this.formStack.Count; } }
    }
}
