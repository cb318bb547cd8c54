/*
 * Test settings whose values equal the numbers their names spell out, so a cast to int gives that
 * number: (int)ChargeTime.SixHundredSeconds is 600.
 */
using ZenroLin;

namespace ZenroLin.Enums
{
    public enum MceTestFrequency
    {
        ThreeHundred = 300,
        OneThousandTwoHundred = 1200
    }

    public enum Voltage
    {
        TwoHundredFifty = 250,
        FiveHundred = 500,
        OneThousand = 1000,
        TwoThousand = 2000,
        TwoThousandFiveHundred = 2500,
        FiveThousand = 5000
    }

    public enum ChargeTime
    {
        FifteenSeconds = 15,
        ThirtySeconds = 30,
        FortyFiveSeconds = 45,
        SixtySeconds = 60,
        SeventyFiveSeconds = 75,
        NinetySeconds = 90,
        OneHundredFiveSeconds = 105,
        OneHundredTwentySeconds = 120,
        OneHundredThirtyFiveSeconds = 135,
        OneHundredFiftySeconds = 150,
        OneHundredSixtyFiveSeconds = 165,
        OneHundredEightySeconds = 180,
        SixHundredSeconds = 600
    }

    /// <summary>
    /// The values start at 1, so a default 0 is neither AC nor DC.
    /// </summary>
    public enum EmaxCircuitType
    {
        AC = 1,
        DC = 2
    }
}
