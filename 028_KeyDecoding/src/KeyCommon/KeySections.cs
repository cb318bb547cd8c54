using System;

namespace KeyCommon
{
    /// <summary>The named parts of a licence key; KeyMapFactory gives each its place in the key's bits.</summary>
    public enum KeySections
    {
        CRC,
        KeyType,
        EnterpriseId,
        TesterSerialId,
        AppMode,
        IsInternal,
        IsValidation,
        ModelId,
        MAK,
        KeyVersion,
        MajorVersion,
        MinorVersion,
        NumberOfSites,
        NumberOfSeats,
        ServerLicenseType,
        ActivationStartDate,
        ActivationEndDate
    }

    /// <summary>
    /// The kind of licence a key carries (section KeyType). An evaluation key is named eval by the
    /// installer's start class and MCEGoldKeyType by its key validation.
    /// </summary>
    public enum KeyType
    {
        KT_MCEGold = 0,
        KT_MCEGold_Server = 1,
        eval = 2,
        MCEGoldKeyType = 2
    }

    /// <summary>The application modes the installer names for a key's AppMode: eac, the EAC controller's.</summary>
    public enum MCEGoldAppMode
    {
        eac = belmemex.util.AppMode.leadOffGauge
    }

    /// <summary>How a section's bits are read: a number, a flag, a number given as text, or a day count from 1 January 2000.</summary>
    public enum KeySectionType
    {
        Number,
        Flag,
        Text,
        Date
    }

    /// <summary>Where a section stands in the key: its first bit, its number of bits and how it is read.</summary>
    public class KeySectionInfo
    {
        public int StartBit;
        public int Length;
        public KeySectionType SectionType;

        public KeySectionInfo(int start_bit, int length, KeySectionType section_type = KeySectionType.Number)
        {
            StartBit = start_bit;
            Length = length;
            SectionType = section_type;
        }
    }

    /// <summary>A key that is malformed, fails its check against the enterprise name or is of another kind.</summary>
    public class InvalidLicenseKeyException : Exception
    {
        public InvalidLicenseKeyException(string message) : base(message)
        {
        }
    }
}
