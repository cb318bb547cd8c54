namespace ZenroLin
{
    /// <summary>
    /// Each value is the channel count, so a cast to int gives 1 or 6.
    /// </summary>
    public enum InRushCaptureTypes
    {
        SingleChannel = 1,
        SixChannels = 6,
        // Capture types the setup forms and the capture code name.
        SixChannel = SixChannels,
        ThreeChannel = 3,
        NewCapture = 7,
    }

    /// <summary>
    /// Channels start at 0 here, so I1 is 0, while in MissingCurrents I1 is 1.
    /// </summary>
    public enum InRushTriggerChannels
    {
        I1 = 0,
        I2 = 1,
        I3 = 2
    }

    /// <summary>
    /// ZeroPointFive is stored as 0, so unlike the other members its value does not equal the
    /// factor.
    /// </summary>
    public enum InRushTriggerFactor
    {
        ZeroPointFive = 0,
        One = 1,
        Two = 2,
        Three = 3,
        Four = 4,
        Five = 5
    }

    /// <summary>
    /// Each value is the capture length in seconds.
    /// </summary>
    public enum InRushCaptureLength
    {
        FifteenSeconds = 15,
        ThirtySeconds = 30,
        FortyFiveSeconds = 45,
        SixtySeconds = 60
    }

    public enum InRushPreTriggerLength
    {
        OneSecond = 1,
        FiveSeconds = 5
    }

    /// <summary>
    /// Value 1 is not used, so a cast from 1 gives an unnamed value.
    /// </summary>
    public enum InRushTriggerTypes
    {
        Manual = 0,
        PreTrigger = 2,
        // Trigger on the drive output.
        DriveOut = 3,
    }

    public enum PhaseAngle
    {
        Degrees120,
        Other,
        // The 120 degree (wye) and zero degree angles under the names the capture code uses.
        Wye = Degrees120,
        Angle0 = Other,
        Zero = Other,
    }
}
