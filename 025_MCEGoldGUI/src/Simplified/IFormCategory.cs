using ZenroLin.Simplified;

namespace MCEGoldGUI.Simplified
{
    public enum DisplayCategory
    {
        /// <summary>
        /// Unknown is -1 so the following values start at zero, Home being 0.
        /// </summary>
        Unknown=-1,
        Home,
        Emax,
        MCE,
        TestHistory,
        FaultZone,
        Messages,
        ComposeMessage,
        ViewSchedules,
        ViewAssetSearch
    }

    /// <summary>
    /// One stack of forms per display category; the topmost form is the one shown.
    /// </summary>
    interface IFormCategory
    {
        DisplayCategory Category{get;}

        int FormCount { get; }

        void AddForm(IFormStackable form);

        IFormStackable GetTopmostForm();

        /// <summary>
        /// Closes the current topmost form.
        /// </summary>
        /// <returns>A form stackable</returns>
        IFormStackable CloseTopmostForm();
        
        /// <summary>
        /// Closes all forms
        /// </summary>
        void CloseAllForms();

    }
}
