using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using KeyCommon;

namespace KeyDecoding
{
    public class LicenseKeyInfo
    {
        /// <summary>
        /// Determines the type of license key that has been given to the method.
        /// </summary>
        /// <param name="licenseKey">The license key to be determined.</param>
        /// <param name="enterpriseName">Name of the enterprise.</param>
        /// <returns>A KeyType enumeration that describes the license key.</returns>
        public static KeyCommon.KeyType DetermineKeyType(string licenseKey, string enterpriseName)
        {
            KeyCommon.KeyMap decoded_key = KeyDecoding.KeyDecoder.DecodeKey(licenseKey, enterpriseName, KeyMapFactory.CreateMCEGoldMapping());
            return (KeyType)Conversions.ToInteger(decoded_key.GetKeySectionValue(KeySections.KeyType));
        }
    }
}
