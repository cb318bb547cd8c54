using System;
using System.Configuration;
using System.Security.Cryptography;
using System.Text;

namespace ProcessLayerAPI.Utils
{
    /// <summary>
    /// The mobile app's sealed credentials ("user|pass"): Base64 of a 16-byte IV followed by the AES-256-CBC (PKCS7)
    /// ciphertext of the UTF-8 text, under the SHA-256 of the key the server and the app share (appSetting
    /// Mobile:CredentialKey).
    /// </summary>
    public static class EncryptionHelper
    {
        public const string AppSettingName = "Mobile:CredentialKey";

        private static byte[] Key()
        {
            string configured = ConfigurationManager.AppSettings[AppSettingName] ?? "";
            using (SHA256 sha = SHA256.Create())
                return sha.ComputeHash(Encoding.UTF8.GetBytes(configured));
        }

        public static string Decrypt(string encrypted)
        {
            byte[] data = Convert.FromBase64String(encrypted);
            using (Aes aes = Aes.Create())
            {
                aes.Key = Key();
                byte[] iv = new byte[16];
                Array.Copy(data, iv, 16);
                aes.IV = iv;
                using (ICryptoTransform decryptor = aes.CreateDecryptor())
                    return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, 16, data.Length - 16));
            }
        }
    }
}
