using System;
using System.Collections.Generic;

namespace KeyCommon
{
    /// <summary>
    /// The bits of a decoded key (the decoder and the bit swapper work on KeyBitArray in place) and
    /// the section mapping that names them.
    /// </summary>
    public class KeyMap
    {
        private static readonly DateTime DateBase = new DateTime(2000, 1, 1);
        private readonly bool[] _keyBitArray;
        private readonly Dictionary<KeySections, KeySectionInfo> _mapping;

        public KeyMap(bool[] key_bits, Dictionary<KeySections, KeySectionInfo> key_mapping)
        {
            _keyBitArray = key_bits;
            _mapping = key_mapping;
        }

        public bool[] KeyBitArray
        {
            get { return _keyBitArray; }
        }

        /// <summary>The section's value: int, bool, string or DateTime as its KeySectionInfo says.</summary>
        public object GetKeySectionValue(KeySections section)
        {
            if (!_mapping.ContainsKey(section))
                throw new InvalidLicenseKeyException("The license key has no " + section.ToString() + " section");
            KeySectionInfo info = _mapping[section];
            int value = BitConversion.ConvertBitArraySubSectionToInteger(_keyBitArray, info.StartBit, info.StartBit + info.Length - 1);
            switch (info.SectionType)
            {
                case KeySectionType.Flag:
                    return value != 0;
                case KeySectionType.Text:
                    return value.ToString();
                case KeySectionType.Date:
                    return DateBase.AddDays(value);
                default:
                    return value;
            }
        }
    }

    /// <summary>
    /// The section layouts of the two key kinds. A key is 150 bits (30 symbols): the data in bits
    /// 0-129 (substituted and swapped per symbol by the decoder), the key type in 130-133 and the
    /// CRC in 134-149, which no swap touches. The key type stands at the same place in both, as
    /// DetermineKeyType reads any key with the MCEGold layout.
    /// </summary>
    public class KeyMapFactory
    {
        private static Dictionary<KeySections, KeySectionInfo> CreateCommonMapping()
        {
            var mapping = new Dictionary<KeySections, KeySectionInfo>();
            mapping.Add(KeySections.KeyType, new KeySectionInfo(130, 4));
            mapping.Add(KeySections.CRC, new KeySectionInfo(134, 16));
            mapping.Add(KeySections.EnterpriseId, new KeySectionInfo(0, 16));
            mapping.Add(KeySections.KeyVersion, new KeySectionInfo(16, 4));
            return mapping;
        }

        public static Dictionary<KeySections, KeySectionInfo> CreateMCEGoldMapping()
        {
            var mapping = CreateCommonMapping();
            mapping.Add(KeySections.TesterSerialId, new KeySectionInfo(20, 20, KeySectionType.Text));
            mapping.Add(KeySections.AppMode, new KeySectionInfo(40, 5));
            mapping.Add(KeySections.IsInternal, new KeySectionInfo(45, 1, KeySectionType.Flag));
            mapping.Add(KeySections.IsValidation, new KeySectionInfo(46, 1, KeySectionType.Flag));
            mapping.Add(KeySections.ModelId, new KeySectionInfo(47, 10));
            mapping.Add(KeySections.MAK, new KeySectionInfo(57, 16));
            mapping.Add(KeySections.MajorVersion, new KeySectionInfo(73, 6));
            mapping.Add(KeySections.MinorVersion, new KeySectionInfo(79, 6));
            return mapping;
        }

        public static Dictionary<KeySections, KeySectionInfo> CreateServerMapping()
        {
            var mapping = CreateCommonMapping();
            mapping.Add(KeySections.NumberOfSites, new KeySectionInfo(20, 10));
            mapping.Add(KeySections.NumberOfSeats, new KeySectionInfo(30, 14));
            mapping.Add(KeySections.ServerLicenseType, new KeySectionInfo(44, 2));
            mapping.Add(KeySections.ActivationStartDate, new KeySectionInfo(46, 16, KeySectionType.Date));
            mapping.Add(KeySections.ActivationEndDate, new KeySectionInfo(62, 16, KeySectionType.Date));
            return mapping;
        }
    }
}
