/*
 * Keeps one stack of embedded forms for a single DisplayCategory, all hosted in a shared control
 * collection. AddForm embeds and pushes a new form. GetTopmostForm and CloseTopmostForm work on
 * the newest form, and CloseAllForms drains the stack from the top.
 */
namespace MCEGoldGUI.Simplified
{
    using System.Collections.Generic;
    using System.Windows.Forms;
    using ZenroLin.Simplified;

    /// <summary>
    /// Encapsulate data and methods for handling a displayed form category
    /// </summary>
    internal class FormCategory : IFormCategory
    {
        private DisplayCategory category = default(DisplayCategory);

        private Stack<IFormStackable> formStack = null;
        private Control.ControlCollection controlContainer = null;

        public FormCategory(DisplayCategory typeOfCategory, Control.ControlCollection controlsCollection)
        {
            this.category = typeOfCategory;
            this.controlContainer = controlsCollection;
            this.formStack = new Stack<IFormStackable>();
        }

        public DisplayCategory Category
        {
            get
            {
                return this.category;
            }
        }

        public void AddForm(IFormStackable form)
        {
            // The IFormStackable is treated as a Form for every container call. A form that is
            // already hosted is not pushed again; it is only shown and raised.
            if (!this.controlContainer.Contains(form as Form))
            {
                (form as Form).TopLevel = false;
                (form as Form).FormBorderStyle = FormBorderStyle.None;
                (form as Form).Dock = DockStyle.Fill;
                this.controlContainer.Add(form as Form);
                // The push comes after Add, so each stacked form is also in the container.
                this.formStack.Push(form);
            }

            form.Show();
            (form as Form).BringToFront();
        }

        public IFormStackable GetTopmostForm()
        {
            // Peek throws InvalidOperationException on an empty stack, which is why
            // FormCategoryController checks FormCount before calling this.
            return this.formStack.Peek();
        }

        public IFormStackable CloseTopmostForm()
        {
            // Pop also throws when the stack is empty. The form leaves the stack before
            // CloseFormStackable runs, and it is returned to the caller.
            IFormStackable form = this.formStack.Pop();
            form.CloseFormStackable();

            return form;
        }

        public int FormCount
        {
            get
            {
                return this.formStack.Count;
            }
        }

        public void CloseAllForms()
        {
            // Each pass pops one form, so the loop runs exactly FormCount times.
            while (this.FormCount > 0)
            {
                this.CloseTopmostForm();
            }
        }
    }
}
