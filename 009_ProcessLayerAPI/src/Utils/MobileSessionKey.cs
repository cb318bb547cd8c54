using System;
using System.Configuration;
using System.Security.Cryptography;
using System.Text;

namespace ProcessLayerAPI.Utils
{
    /// <summary>
    /// The signing key for mobile session JWTs, resolved once per process and held
    /// as a byte[] so it can be passed to TokenValidationParameters
    /// without encoding it first.
    /// </summary>
    /// <remarks>
    /// Rotate by swapping the appSetting and recycling the AppPool.
    /// </remarks>
    public static class MobileSessionKey
    {
        public const string AppSettingName = "Mobile:SessionSigningKey";

        // HS256 needs >= 256 bits (32 bytes) to achieve its full strength.
        private const int MinimumKeyLength = 32;

        /// <summary>
        /// ExecutionAndPublication runs Resolve at most once per process, so every caller signs
        /// with the same key.
        /// </summary>
        private static readonly Lazy<byte[]> _key = new Lazy<byte[]>(
            Resolve, System.Threading.LazyThreadSafetyMode.ExecutionAndPublication);

        /// <summary>
        /// Written inside Resolve; meaningful only after _key.Value has been read.
        /// </summary>
        private static string _source = "unresolved";

        public static byte[] Current { get { return _key.Value; } }

        // Reports where the key came from; reading the key first forces its resolution.
        public static string Source
        {
            get
            {
                var key = _key.Value;
                // Keeps the read of _key.Value from being dropped, so _source is set before it is
                // returned.
                GC.KeepAlive(key);
                return _source;
            }
        }

        private static byte[] Resolve()
        {
            var configured = ConfigurationManager.AppSettings[AppSettingName];
            if (!string.IsNullOrWhiteSpace(configured))
            {
                var trimmed = configured.Trim();
                // Length is counted in characters; UTF-8 bytes are at least as many, so the key
                // reaches 32 bytes.
                if (trimmed.Length >= MinimumKeyLength)
                {
                    _source = "appSettings";
                    return Encoding.UTF8.GetBytes(trimmed);
                }
                _source = "ephemeral (configured key rejected: shorter than " +
                    MinimumKeyLength + " characters)";
            }
            else
            {
                _source = "ephemeral";
            }

            // A weak or missing key is not used: mint a cryptographically random
            // per-process key instead.
            var bytes = new byte[MinimumKeyLength];
            using (var rng = RandomNumberGenerator.Create())
            {
                rng.GetBytes(bytes);
            }
            return bytes;
        }
    }
}
