/*
 * Describes one chunk of a package transfer by app mode, release, start index and lengths, with
 * its bytes and status flags. The static helper turns a byte array into a Base64 SHA-1 hash, the
 * string form that CheckSum holds.
 */
using System.Security.Cryptography;


namespace Entities
{
    public class PackageSections
    {
        #region properties
        public int AppModeId { get; set; }
        public int ReleaseInfoId { get; set; }
        public int StartingIndex { get; set; }
        public int LengthRequested { get; set; }
        public int ActualLength { get; set; }
        public byte[] Data { get; set; }
        public string CheckSum { get; set; }
        public bool ValidData { get; set; }
        public bool FinalSection { get; set; }
        public bool EnableDownload { get; set; }
        public string errorValue { get; set; }
        #endregion properties

        #region public methods

        /// <summary>
        /// Generate the hash sum of a byte array
        /// </summary>
        public static string generateHashSum(byte[] byteArray)
        {
            string result;
            // The using block disposes the hash provider once the result is taken.
            using (var sha1 = new SHA1CryptoServiceProvider())
            {
                // SHA-1 gives 20 bytes, so the Base64 text is always 28 characters.
                result = System.Convert.ToBase64String(sha1.ComputeHash(byteArray));
            }
            return result;
        }
        #endregion public methods
    }
}
