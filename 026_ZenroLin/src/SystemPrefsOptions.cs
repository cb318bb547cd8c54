namespace ZenroLin
{
    /// <summary>
    /// Values of the SystemPrefs column DetachDatabaseOnCloseOptions, as the main window's
    /// shutdown reads and stores them.
    /// </summary>
    public enum DetachDatabaseOnCloseOptions
    {
        AlwaysDetach = 0,
        NeverDetach = 1,
        PromptOnDetach = 2
    }

    /// <summary>
    /// Values of the SystemPrefs column ShowAllSites, as the site navigator reads them.
    /// </summary>
    public enum ShowAllSitesDataOptions
    {
        HideAllSites = 0,
        ShowAllSites = 1
    }

    /// <summary>
    /// Values of the SystemPrefs column SpecialTempDisplay (the values of SpecialTemps).
    /// </summary>
    public enum TempDisplayDataOptions
    {
        Celsius = SpecialTemps.DISPLAY_DEGREES_C,
        Fahrenheit = SpecialTemps.DISPLAY_DEGREES_F
    }

    /// <summary>
    /// Values of the SystemPrefs column CreateMessageAfterSaveTest: the default 0 asks after each
    /// saved test whether to compose a message, 1 never asks.
    /// </summary>
    public enum CreateMessageAfterTestDataOptions
    {
        CreateMessageAfterTestAlways = 0,
        CreateMessageAfterTestNever = 1
    }

    /// <summary>
    /// The same CreateMessageAfterSaveTest values under the names the Emax save step uses.
    /// </summary>
    public enum SystemPrefsBoolean
    {
        Prompt = CreateMessageAfterTestDataOptions.CreateMessageAfterTestAlways,
        Disabled = CreateMessageAfterTestDataOptions.CreateMessageAfterTestNever
    }
}
