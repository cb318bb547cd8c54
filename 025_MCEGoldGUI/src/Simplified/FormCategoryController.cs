/*
 * Groups hosted forms by DisplayCategory, with one FormCategory per category created on first use.
 * categoryHistory is a stack of categories in order of last use, with the current category on top.
 * AddForm and BringCategoryToForeFront move a category to the top of the history. CloseTopmostForm
 * closes the newest form of the top category and drops that category from the history once it is
 * empty. CloseCategory closes every form in a category and removes its history entry, and
 * FormCount sums the forms across all categories.
 */
namespace MCEGoldGUI.Simplified
{
    using System.Collections.Generic;
    using System.Linq;
    using System.Windows.Forms;
    using ZenroLin.Simplified;

    /// <summary>
    /// This class encapsulates the series of stacks that will be used for placing each form in the display per category.
    /// </summary>
    internal class FormCategoryController
    {
        private Control.ControlCollection controlCollectiction;
        /// <summary>
        /// Filled lazily by GetCategory. Entries are never removed, so an emptied category stays
        /// here with a count of 0.
        /// </summary>
        private Dictionary<DisplayCategory, FormCategory> categoryHash;
        /// <summary>
        /// Entries are added only through PushCategoryToTop, which first removes any earlier entry,
        /// so each category appears here at most once.
        /// </summary>
        private Stack<DisplayCategory> categoryHistory;

        public FormCategoryController(Control.ControlCollection controlsCollection)
        {
            this.controlCollectiction = controlsCollection;
            this.categoryHash = new Dictionary<DisplayCategory, FormCategory>();
            this.categoryHistory = new Stack<DisplayCategory>();
        }

        /// <summary>
        /// Creates an entry even on a read-only lookup, so GetCategoryFormCount on an unused
        /// category adds an empty FormCategory.
        /// </summary>
        private FormCategory GetCategory(DisplayCategory category)
        {
            if (!this.categoryHash.ContainsKey(category))
            {
                this.categoryHash[category] = new FormCategory(category, this.controlCollectiction);
            }

            return this.categoryHash[category];
        }

        public int GetCategoryFormCount(DisplayCategory category)
        {
            return this.GetCategory(category).FormCount;
        }

        public void BringCategoryToForeFront(DisplayCategory category)
        {
            FormCategory categoryForms = this.GetCategory(category);

            // An empty category leaves the history unchanged.
            if (categoryForms.FormCount > 0)
            {
                this.PushCategoryToTop(category);
                Form formToFront = categoryForms.GetTopmostForm() as Form;
                // If the top form has already been disposed, the category just moved to the top is
                // popped again. The category leaves the history, but its stack still holds the
                // disposed form.
                if (!formToFront.IsDisposed)
                {
                    formToFront.BringToFront();
                }
                else
                {
                    this.categoryHistory.Pop();
                }
            }
        }

        public void AddForm(IFormStackable form, DisplayCategory category)
        {
            // A null form is logged and ignored.
            if (form != null)
            {
                FormCategory displayCategory = this.GetCategory(category);
                displayCategory.AddForm(form);

                // The category moves to the top even when the form was already hosted.
                this.PushCategoryToTop(category);

                Debug.Info("Forms accounted for: " + this.FormCount.ToString());
            }
            else
            {
                Debug.Danger("Form was null");
            }
        }

        public void CloseCategory(DisplayCategory category)
        {
            FormCategory selectedCategory = this.GetCategory(category);
            selectedCategory.CloseAllForms();

            // Removes the category's entry while keeping the order of the others. With history
            // A,B,C (C on top), closing B pops C into tempStack, pops B, then pushes C back,
            // giving A,C.
            Stack<DisplayCategory> tempStack = new Stack<DisplayCategory>();

            while (this.categoryHistory.Count > 0)
            {
                if (this.categoryHistory.Peek() == category)
                {
                    this.categoryHistory.Pop();
                    break;
                }

                tempStack.Push(this.categoryHistory.Pop());
            }

            while (tempStack.Count > 0)
            {
                this.categoryHistory.Push(tempStack.Pop());
            }

            Debug.Info($"Closed categories for: {category}. Total form count left: {this.FormCount}");
        }

        public void CloseTopmostForm()
        {
            // Peek throws InvalidOperationException when the history is empty, that is, when no
            // category has been added.
            DisplayCategory currentTopCategory = this.categoryHistory.Peek();
            FormCategory formCategory = this.GetCategory(currentTopCategory);
            formCategory.CloseTopmostForm();

            // An emptied category leaves the history, so the next call works on the category used
            // before it.
            if (formCategory.FormCount == 0)
            {
                this.categoryHistory.Pop(); //closes the category section
            }
            else
            {
                // Raises the new top form of the same category, which is already on top of the
                // history.
                this.BringCategoryToForeFront(currentTopCategory);
            }

            Debug.Info("Forms accounted for: " + this.FormCount.ToString());
        }

        public int FormCount
        {
            get
            {
                // Counts forms in every category created so far, including empty ones.
                return this.categoryHash.Sum(x => x.Value.FormCount);
            }
        }

        /// <summary>
        /// Moves the category to the top of the history and keeps the rest in order. With history
        /// A,B,C (C on top) and category A, C and B go into tempStack and A is found. B and C are
        /// pushed back, then A, giving B,C,A.
        /// </summary>
        private void PushCategoryToTop(DisplayCategory category)
        {
            Stack<DisplayCategory> tempStack = new Stack<DisplayCategory>();
            DisplayCategory selectedCategory = DisplayCategory.Unknown;

            while (this.categoryHistory.Count > 0)
            {
                DisplayCategory displayCategory = this.categoryHistory.Pop();
                if (displayCategory == category)
                {
                    selectedCategory = displayCategory;
                    break;
                }

                tempStack.Push(displayCategory);
            }

            while (tempStack.Count > 0)
            {
                this.categoryHistory.Push(tempStack.Pop());
            }

            // Both branches push the requested category, so it ends on top once whether or not it
            // was already in the history.
            if (selectedCategory != DisplayCategory.Unknown)
            {
                this.categoryHistory.Push(selectedCategory);
            }
            else
            {
                this.categoryHistory.Push(category);
            }
        }
    }
}
