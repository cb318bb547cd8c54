namespace ZenroLin
{
    /// <summary>
    /// The unit the SystemPrefs column SpecialTempDisplay asks temperatures to be shown in:
    /// 0 Celsius, 1 Fahrenheit (the values the history and test-selection screens test).
    /// </summary>
    public enum SpecialTemps
    {
        DISPLAY_DEGREES_C = 0,
        DISPLAY_DEGREES_F = 1
    }

    /// <summary>
    /// Rows of the SystemPrefs table: the program-wide preferences are its first row.
    /// </summary>
    public static class PreferenceOptions
    {
        public const int PREF_GLOBAL = 0;
    }
}
