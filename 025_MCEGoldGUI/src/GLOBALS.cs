
/*
 * Exposes one static, settable ReferenceObjects value shared across the whole application.
 */
namespace MCEGoldGUI
{
    public static class GLOBALS
    {
        public static ReferenceObjects References { get; set; }
    }
}
