/*
 * Wraps a date-time kept as text, empty until set.
 */
namespace ProcessLayerDef.DTOs
{
    public class CCOMDateTime
    {
        public string dateTime = "";
    }
}
