/*
 * Declares the application modes, with StandAlone 0, FieldTester 1 and Desktop 2.
 */
namespace Entities
{
    public class Enums
    {
    }

    public enum MCEGoldAppMode
    {
        StandAlone = 0,
        FieldTester,
        Desktop,
    }
   
}
