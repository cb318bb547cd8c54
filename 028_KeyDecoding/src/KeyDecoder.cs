using KeyCommon;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;

namespace KeyDecoding
{
    public class KeyDecoder
    {
        private const int CHARS_AVAILABLE = 32;

        public KeyDecoder()
        {
        }

        public static KeyMap DecodeKey(string key_string, string enterprise_name, Dictionary<KeySections, KeySectionInfo> key_mapping)
        {
            string key_without_dashes = key_string.Replace("-", "");
            KeyMap key_map = new KeyMap(DecodeKey(key_without_dashes), key_mapping);
            int key_seed = Conversions.ToInteger(key_map.GetKeySectionValue(KeySections.CRC));
            int base_num = key_seed % 32;
            SecretBitSwapper secret_bit_swapper = new SecretBitSwapper(ref key_map);
            secret_bit_swapper.UnSwapKeyWideBits();
            int bit_index = 0;
            do
            {
                secret_bit_swapper.UnSwapBitsForBase32Character(bit_index);
                int converted_value = BitConversion.ConvertBitArraySubSectionToInteger(key_map.KeyBitArray, bit_index, checked((bit_index) + 4));
                int unrange_converted_value = 0;
                if ((converted_value < base_num))
                {
                    unrange_converted_value = (32 + (converted_value - base_num));
                }
                else
                {
                    unrange_converted_value = (converted_value - base_num);
                }
                bool[] subed_seed_data = BitConversion.IntegerToBitArray(unrange_converted_value, 5);
                Array.Copy(subed_seed_data, 0, key_map.KeyBitArray, (bit_index), 5);
                bit_index = (bit_index + 5);
            }
            while ((bit_index <= 129));
            int crc16 = KeyCommon.CRC.Generate(enterprise_name, key_map);
            if (Operators.ConditionalCompareObjectNotEqual(crc16, key_map.GetKeySectionValue(KeySections.CRC), false))
                throw new KeyCommon.InvalidLicenseKeyException("The license key is not valid");
            secret_bit_swapper.UnSwapKeyWideBits();
            return key_map;
        }

        /// <summary>
        /// Decodes the key into the value of 1's and 0's
        /// </summary>
        /// <param name="key_string">
        /// The Base32 encoded license key.
        /// </param>
        /// <returns>Array of 1's and 0's that the Base32 encoded license key equates to.</returns>
        public static bool[] DecodeKey(string key_string)
        {
            // how to decode -
            // iterate through each symbol broking it into desired bit sized chunks

            // decoded_key array needs to be a bool array, but to store the 
            // bits we need to broke everything down to (5 bits vs. 1 bit)...
            // easiest to first decode the key and then convert it to a bool array (KeyMap constructor)

            List<string> key_symbols = new System.Collections.Generic.List<string>();

            for (int element_counter = 0; element_counter <= checked((key_string.Length - 1)); element_counter = checked((element_counter + 1)))
            {
                key_symbols.Add(key_string.Substring(element_counter, 1));
            }

            return DecodeKeyIntoBinary(key_symbols.ToArray());
        }

        private static bool[] DecodeKeyIntoBinary(string[] key_symbols)
        {
            List<int> key_int_values = ConvertSymbolsToIntegerValues(key_symbols);
            List<bool> key_bool_values = ConvertIntegerValuesToBinaryArray(key_int_values);
            return key_bool_values.ToArray();
        }

        private static List<int> ConvertSymbolsToIntegerValues(string[] key_symbols)
        {
            List<int> key_int_array = new List<int>();
            for (int element_counter = 0; element_counter <= (key_symbols.Length - 1); element_counter = (element_counter + 1))
            {
                key_int_array.Add(KeyCommon.Base32Conversion.Decode(key_symbols[element_counter]));
            }
            return key_int_array;
        }

        private static List<bool> ConvertIntegerValuesToBinaryArray(List<int> int_values)
        {
            List<bool> key_bool_values = new List<bool>();
            foreach (int int_value in int_values)
            {
                bool[] bool_array = (KeyCommon.BitConversion.IntegerToBitArray(int_value, 5));
                foreach (bool bool_value in bool_array)
                    key_bool_values.Add(bool_value);
            }
            return key_bool_values;
        }
    }
}
