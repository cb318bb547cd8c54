/*
 * Carries a success flag, a numeric message code and message text.
 */
namespace Entities
{
    public class APIMessage
    {
        public int Success { get; set; }
        public int MessageCode { get; set; }
        public string MessageText { get; set; }
    }
}
