using System;

namespace ZenroLin
{
    /// <summary>
    /// Each value is a list item id that matches no numeric item id, so the two enums together
    /// share one id range.
    /// </summary>
    [Serializable]
    public enum BelmemexTestSetupListItem
    {
        TriggerType = 2,
        TriggerFactor = 3,
        TriggerChannel = 4,
        CaptureLength = 5,
        PreTriggerLength= 6,
        PhaseConfiguration = 8,
        PhaseSequence = 9,
        MissingCurrents = 12,
        Voltage = 15,
        ChargeTime = 17,
        TestFrequency = 18,
        LineFrequency = 19,
        PhaseAngle = 21,
        FrequencyRange = 22,
        DCTriggerChannel = 23,
        DCLineFrequency = 24,
        CaptureType = 26,
    }

    /// <summary>
    /// These ids fill gaps in BelmemexTestSetupListItem's values, so a new id must not collide with
    /// either enum.
    /// </summary>
    [Serializable]
    public enum BelmemexTestSetupNumericItem
    {
        CurrentTransformerScale = 1,
        PotentialTransformerScale = 7,
        LowLimitShutOff = 11,
        MeasuredMohmLowLimit = 14,
        MotorTemperature = 16,
        Span = 20
    }

    /// <summary>
    /// None is 0, so a default value means no current is missing.
    /// </summary>
    [Serializable]
    public enum MissingCurrents
    {
        None = 0,
        I1 = 1,
        I2 = 2,
        I3 = 3
    }

    [Serializable]
    public enum PhaseConfiguration
    {
        PhaseToGround = 0,
        PhaseToPhase = 1
    }

    [Serializable]
    public enum PhaseSequence
    {
        Clockwise = 0,
        CounterClockwise = 1
    }
    /// <summary>
    /// MCE is 1 and EMax takes the next value, 2.
    /// </summary>
    public enum BelmemexTechClass
    {
        MCE = 1,
        EMax
    }

    /// <summary>
    /// Value 6 is not used, so WoundGenerator is 7 and a cast from 6 gives an unnamed section.
    /// </summary>
    public enum BelmemexSectionType
    {
        EntireMotor = 0,
        Stator = 1,
        Rotor = 2,
        ResistorBank = 3,
        Armature = 4,
        Field = 5,
        WoundGenerator = 7
    }
}
