/*
 * Numeric codes for an asset message's class and type. Every explicit value starts at one, so a
 * default zero matches no member of either enum.
 */
namespace ZenroLin
{
    public enum BelmemexMessageClasses
    {
        asset = 1,
        site = 2,
        measLocaRecomendation = 3, //measurment location recomendation
        assetSectionRecommendation = 4 //asset section recomendation
    }

    public enum BelmemexMessageTypes
    {
        diagnostic = 1,
        AlarmDetection = 2,
        faultDetection = 3,
        faultReport = 4,
        repairReport = 5,
        warningLevelsChange = 6,
        conditionCodeChange = 7,
        preNotes = 8,
        assetSchedule = 9,
        segmentSchedule = 10,
        scheduleAdudit = 11,
        // Message types the compose form offers.
        NC = 12,
        Maintenance = 13,
        WorkOrder = 14,
    }
}
