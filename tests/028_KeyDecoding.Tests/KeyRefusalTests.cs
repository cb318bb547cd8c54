using System;
using KeyCommon;
using Xunit;

namespace KeyDecoding.Tests
{
    /// <summary>
    /// Licence keys as the installer (DetermineKeyType, MCEGoldKeyDecoder), the utility and the
    /// account manager (ServerKeyDecoder) hand them in with the licensee's name: keys that must be
    /// refused. No key is made here, so none passes.
    /// </summary>
    public class KeyRefusalTests
    {
        private const string Enterprise = "Test Plant";

        // Six groups of the key's own symbols: well formed, but its check value was made for no enterprise.
        private const string WellFormedKey = "ABCDE-FGHJK-LMNPQ-RSTUV-WXYZ2-34567";

        [Fact]
        public void KeyWhoseCheckDoesNotFitTheEnterpriseIsRefused()
        {
            Assert.Throws<InvalidLicenseKeyException>(() => LicenseKeyInfo.DetermineKeyType(WellFormedKey, Enterprise));
            Assert.Throws<InvalidLicenseKeyException>(() => MCEGoldKeyDecoder.DecodeKey(WellFormedKey, Enterprise));
            Assert.Throws<InvalidLicenseKeyException>(() => ServerKeyDecoder.DecodeKey(WellFormedKey, Enterprise));
        }

        [Theory]
        [InlineData("ABCDE-FGHJK-LMNPQ-RSTUV-WXYZ2-3456O")] // O is no key symbol
        [InlineData("ABCDE-FGHJK-LMNPQ-RSTUV")]              // too short
        public void MalformedKeyIsRefused(string key)
        {
            Assert.ThrowsAny<Exception>(() => MCEGoldKeyDecoder.DecodeKey(key, Enterprise));
            Assert.ThrowsAny<Exception>(() => ServerKeyDecoder.DecodeKey(key, Enterprise));
        }
    }
}
