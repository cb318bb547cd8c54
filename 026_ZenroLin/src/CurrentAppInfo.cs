/*
 * Stores the app mode and references from Initialize statically; AppMode stays default until
 * Initialize runs.
 */
using belmemex.util;



public static class CurrentAppInfo
{
    static ReferenceObjects refs;

    public static void Initialize(AppMode applicationMode, ReferenceObjects references)
    {
        AppMode     = applicationMode;
        refs    = references;
    }

    public static AppMode AppMode { get; private set; }
}
