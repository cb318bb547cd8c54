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
        // Names the setup forms use for the items above, and items of their own.
        Frequency = TestFrequency,
        LineFreq = LineFrequency,
        DCLineFreq = DCLineFrequency,
        DcChargeTime = ChargeTime,
        MissingCh = MissingCurrents,
        MissingCurrent = MissingCurrents,
        PhaseConnection = PhaseConfiguration,
        PhaseConnections = PhaseConfiguration,
        TrendingTriggerSet = TriggerFactor,
        CaptureWindow = CaptureLength,
        HiPotMinCurrent = 27,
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
        Span = 20,
        // Names the setup forms use for the items above, and items of their own.
        CTScale = CurrentTransformerScale,
        PTScale = PotentialTransformerScale,
        MaximumTemperature = MotorTemperature,
        TsLowLimitEnabled = LowLimitShutOff,
        TsLowLimitValue = MeasuredMohmLowLimit,
        CTScaleDivisor = 28,
        PTScaleDivisor = 29,
        // Values the business layer forwards to every test of a section.
        LongValueBeforePeak = 31,
        LongValueAtPeak = 32,
        PdConditionValueBeforePeak = 33,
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
        PhaseToPhase = 1,
        // A delta connection is measured phase to phase.
        Delta = PhaseToPhase,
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
        EMax,
        // Further tech classes the asset manager lists, and the names the simplified GUI tests with.
        AXIAL = 3,
        Vibration = 4,
        PdM = 5,
        // The class the test history opens on: MCE, as its start() with no class ("1") and the MCE button it highlights.
        TECH_HISTORY = MCE,
        IsMceTest = MCE,
        IsEmaxTest = EMax,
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
        WoundGenerator = 7,
        // Brush sections of DC machines.
        Brush = 8,
        Brush2 = 9,
        // The section of an Emax power test: the stator's, where the schema sets the EMAX tests.
        Power = 1,
    }
}
