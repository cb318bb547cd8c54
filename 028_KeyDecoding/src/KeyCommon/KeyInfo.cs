using System;

namespace KeyCommon
{
    /// <summary>
    /// A decoded workstation key. A value type: the installer reads and sets AppMode on a key
    /// info it has not yet filled.
    /// </summary>
    public struct MCEGoldKeyInfo
    {
        public int EnterpriseId;
        public string TesterSerialId;
        public belmemex.util.AppMode AppMode;
        public bool isInternal;
        public bool isValidation;
        public int ModelId;
        public int MAK;
        public int KeyVersion;
        public int MajorVersion;
        public int MinorVersion;
    }

    /// <summary>A decoded server key: the seats and sites it allows and its activation period.</summary>
    public struct ServerKeyInfo
    {
        public int EnterpriseId;
        public int KeyVersion;
        public int NumberOfSites;
        public int NumberOfSeats;
        public int ServerLicenseType;
        public DateTime ActivationStartDate;
        public DateTime ActivationEndDate;
    }
}
