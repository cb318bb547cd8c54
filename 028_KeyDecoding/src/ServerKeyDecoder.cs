/*
 * Decodes a license key for a given enterprise name using the server section layout, and copies
 * the enterprise, version, site and seat counts, license type and activation dates into a
 * ServerKeyInfo. KeyDecoder.DecodeKey strips dashes and throws InvalidLicenseKeyException when the
 * CRC section does not match the enterprise name. Otherwise, each section is converted with the
 * Visual Basic Conversions helpers.
 */
using KeyCommon;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace KeyDecoding
{
    public sealed class ServerKeyDecoder
    {
        public ServerKeyDecoder()
        {
        }

        public static KeyCommon.ServerKeyInfo DecodeKey(string incoming_key, string enterprise_name)
        {
            KeyMap decoded_key = KeyDecoder.DecodeKey(incoming_key, enterprise_name, KeyMapFactory.CreateServerMapping());
            KeyCommon.ServerKeyInfo key_info = new KeyCommon.ServerKeyInfo();
            key_info.EnterpriseId = Conversions.ToInteger(decoded_key.GetKeySectionValue(KeyCommon.KeySections.EnterpriseId));
            key_info.KeyVersion = Conversions.ToInteger(decoded_key.GetKeySectionValue(KeyCommon.KeySections.KeyVersion));
            key_info.NumberOfSites = Conversions.ToInteger(decoded_key.GetKeySectionValue(KeyCommon.KeySections.NumberOfSites));
            key_info.NumberOfSeats = Conversions.ToInteger(decoded_key.GetKeySectionValue(KeyCommon.KeySections.NumberOfSeats));
            key_info.ServerLicenseType = Conversions.ToInteger(decoded_key.GetKeySectionValue(KeyCommon.KeySections.ServerLicenseType));
            key_info.ActivationStartDate = Conversions.ToDate(decoded_key.GetKeySectionValue(KeyCommon.KeySections.ActivationStartDate));
            key_info.ActivationEndDate = Conversions.ToDate(decoded_key.GetKeySectionValue(KeyCommon.KeySections.ActivationEndDate));
            KeyCommon.KeyType key_type = (KeyType)Conversions.ToInteger(decoded_key.GetKeySectionValue(KeyCommon.KeySections.KeyType));
            // Only KT_MCEGold_Server keys are accepted. A key of another type with a valid CRC is
            // refused here, after all of its fields have been converted.
            if (key_type != KeyType.KT_MCEGold_Server)
                throw new KeyCommon.InvalidLicenseKeyException("The given license key is not a MCEGold Server license key.");
            return key_info;
        }
    }
}
