using System.Text;

namespace KeyCommon
{
    /// <summary>
    /// The key's check value: CRC-16 (CCITT polynomial 0x1021, start 0xFFFF) over the enterprise
    /// name (UTF-8) followed by the key's data and key-type bits (0-133), so a key holds only for
    /// the enterprise it was issued to.
    /// </summary>
    public class CRC
    {
        private const int CheckedBits = 134;

        public static int Generate(string enterprise_name, KeyMap key_map)
        {
            int crc = 0xFFFF;
            foreach (byte b in Encoding.UTF8.GetBytes(enterprise_name ?? ""))
                crc = AddByte(crc, b);
            bool[] bits = key_map.KeyBitArray;
            for (int i = 0; i < CheckedBits; i += 8)
            {
                int b = 0;
                for (int j = i; j < i + 8; j++)
                    b = (b << 1) | (j < CheckedBits && bits[j] ? 1 : 0);
                crc = AddByte(crc, b);
            }
            return crc;
        }

        private static int AddByte(int crc, int b)
        {
            crc ^= b << 8;
            for (int k = 0; k < 8; k++)
                crc = (crc & 0x8000) != 0 ? ((crc << 1) ^ 0x1021) & 0xFFFF : (crc << 1) & 0xFFFF;
            return crc;
        }
    }
}
