namespace KeyCommon
{
    /// <summary>Two bit positions of a key that trade places.</summary>
    public class BitLocations
    {
        public int Source;
        public int Destination;

        public BitLocations(int source, int destination)
        {
            Source = source;
            Destination = destination;
        }
    }

    /// <summary>Numbers as bits, most significant bit first.</summary>
    public class BitConversion
    {
        public static bool[] IntegerToBitArray(int value, int bits)
        {
            bool[] bit_array = new bool[bits];
            for (int i = 0; i < bits; i++)
                bit_array[i] = ((value >> (bits - 1 - i)) & 1) == 1;
            return bit_array;
        }

        /// <summary>The number that bits start to end (both included) spell.</summary>
        public static int ConvertBitArraySubSectionToInteger(bool[] bit_array, int start, int end)
        {
            int value = 0;
            for (int i = start; i <= end; i++)
                value = (value << 1) | (bit_array[i] ? 1 : 0);
            return value;
        }
    }

    /// <summary>
    /// The key's symbols: 32 that cannot be mistaken for one another on a control or a printout
    /// (no 0/O, no 1/I). Lower case is read as upper case.
    /// </summary>
    public class Base32Conversion
    {
        private const string Symbols = "ABCDEFGHJKLMNPQRSTUVWXYZ23456789";

        public static int Decode(string symbol)
        {
            int value = symbol.Length == 1 ? Symbols.IndexOf(char.ToUpperInvariant(symbol[0])) : -1;
            if (value < 0)
                throw new InvalidLicenseKeyException("The license key holds an invalid character: " + symbol);
            return value;
        }
    }
}
