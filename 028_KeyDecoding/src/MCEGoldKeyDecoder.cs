/*
 * Decodes a license key for a given enterprise name using the MCEGold section layout, and copies
 * the decoded sections into an MCEGoldKeyInfo. KeyDecoder.DecodeKey strips dashes, unscrambles the
 * bits and checks the CRC section against the enterprise name, throwing InvalidLicenseKeyException
 * on a mismatch. Each section value is then converted with the Visual Basic Conversions helpers,
 * and the key is rejected unless its KeyType section is KT_MCEGold.
 */
using KeyCommon;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace KeyDecoding
{
    public sealed class MCEGoldKeyDecoder
    {
        public MCEGoldKeyDecoder()
        {
        }

        public static KeyCommon.MCEGoldKeyInfo DecodeKey(string incoming_key, string enterprise_name)
        {
            KeyMap decoded_key = KeyDecoder.DecodeKey(incoming_key, enterprise_name, KeyMapFactory.CreateMCEGoldMapping());
            KeyCommon.MCEGoldKeyInfo key_info = new KeyCommon.MCEGoldKeyInfo();
            key_info.EnterpriseId = Conversions.ToInteger(decoded_key.GetKeySectionValue(KeyCommon.KeySections.EnterpriseId));
            key_info.TesterSerialId = Conversions.ToString(decoded_key.GetKeySectionValue(KeyCommon.KeySections.TesterSerialId));
            key_info.AppMode = (belmemex.util.AppMode)Conversions.ToInteger(decoded_key.GetKeySectionValue(KeyCommon.KeySections.AppMode));
            key_info.isInternal = Conversions.ToBoolean(decoded_key.GetKeySectionValue(KeyCommon.KeySections.IsInternal));
            key_info.isValidation = Conversions.ToBoolean(decoded_key.GetKeySectionValue(KeyCommon.KeySections.IsValidation));
            key_info.ModelId = Conversions.ToInteger(decoded_key.GetKeySectionValue(KeyCommon.KeySections.ModelId));
            key_info.MAK = Conversions.ToInteger(decoded_key.GetKeySectionValue(KeyCommon.KeySections.MAK));
            key_info.KeyVersion = Conversions.ToInteger(decoded_key.GetKeySectionValue(KeyCommon.KeySections.KeyVersion));
            key_info.MajorVersion = Conversions.ToInteger(decoded_key.GetKeySectionValue(KeyCommon.KeySections.MajorVersion));
            key_info.MinorVersion = Conversions.ToInteger(decoded_key.GetKeySectionValue(KeyCommon.KeySections.MinorVersion));
            KeyCommon.KeyType key_type = (KeyType)Conversions.ToInteger(decoded_key.GetKeySectionValue(KeyCommon.KeySections.KeyType));
            // The type is checked only after every field has been read, so an exception from
            // converting an earlier section is raised before this one. A key of another type that
            // passes the CRC check is still refused here.
            if ((key_type != KeyType.KT_MCEGold))
                throw new KeyCommon.InvalidLicenseKeyException("The given license key is not a MCEGold license key.");
            return key_info;
        }
    }
}
