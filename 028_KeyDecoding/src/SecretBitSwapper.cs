using KeyCommon;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;

namespace KeyDecoding
{
    public class SecretBitSwapper
    {
        private List<BitLocations> _bitSwapList;
        private KeyMap _keyMap;

        public SecretBitSwapper(ref KeyMap key_map)
        {
            _bitSwapList = new List<BitLocations>();
            _keyMap = key_map;
            CreateBitSwapList();
        }

        /// <summary>
        /// Changes the bit locations in key map to their key wide/global/immutable defined locations
        /// </summary>
        /// <remarks>These are locations that no matter what keytype is used will always be swapped the same</remarks>
        public void SwapKeyWideBits()
        {
            VerifyKeySize();

            foreach (BitLocations bit_swap_location in _bitSwapList)
                SwapBits(bit_swap_location);
        }

        /// <summary>
        /// Opposite of SwapKeyWideBits.  Restores a keymap's bits (in key wide locations) to their original order
        /// </summary>
        public void UnSwapKeyWideBits()
        {
            VerifyKeySize();

            _bitSwapList.Reverse();
            foreach (BitLocations bit_swap_location in _bitSwapList)
                SwapBits(new BitLocations(bit_swap_location.Destination, bit_swap_location.Source));

            _bitSwapList.Reverse();
        }

        /// <summary>
        /// Changes bit locations to be Base32 app friendly.
        /// </summary>
        /// <param name="bit_index">Starting bit point for swap.</param>
        /// <remarks>Because all Base32 encoding defined in .Net library are not good choices for rendering on controls
        /// we are changing it to a Base32 encoding scheme that is safe for usage
        /// UnSwapBitsForBase32Character and SwapBitsForBase32Character are opposites of one another</remarks>
        public void UnSwapBitsForBase32Character(int bit_index)
        {
            SwapBits(checked(new BitLocations((bit_index + 4), (bit_index + 1))));
            SwapBits(checked(new BitLocations((bit_index + 3), (bit_index + 2))));
            SwapBits(new BitLocations(checked((bit_index + 1)), bit_index));
        }

        /// <summary>
        /// Changes bit locations to be Base32 app friendly.
        /// </summary>
        /// <param name="bit_index">Starting bit point for swap.</param>
        /// <remarks>Because all Base32 encoding defined in .Net library are not good choices for rendering on controls
        /// we are changing it to a Base32 encoding scheme that is safe for usage
        /// UnSwapBitsForBase32Character and SwapBitsForBase32Character are opposites of one another</remarks>
        public void SwapBitsForBase32Character(int bit_index)
        {
            SwapBits(new BitLocations(bit_index, checked((bit_index + 1))));
            SwapBits(checked(new BitLocations((bit_index + 2), (bit_index + 3))));
            SwapBits(checked(new BitLocations((bit_index + 1), (bit_index + 4))));
        }

        private void VerifyKeySize()
        {
            if (_keyMap.KeyBitArray.Length < 150)
                throw new System.Exception("Incorrect key size");
        }

        private void CreateBitSwapList()
        {
            AddBitSwapCriteria(73, 5);
            AddBitSwapCriteria(82, 10);
            AddBitSwapCriteria(0, 15);
            AddBitSwapCriteria(2, 20);
            AddBitSwapCriteria(56, 30);
            AddBitSwapCriteria(23, 35);
            AddBitSwapCriteria(14, 40);
            AddBitSwapCriteria(11, 45);
            AddBitSwapCriteria(9, 50);
            AddBitSwapCriteria(126, 55);
            AddBitSwapCriteria(7, 60);
            AddBitSwapCriteria(99, 65);
            AddBitSwapCriteria(34, 80);
            AddBitSwapCriteria(65, 85);
            AddBitSwapCriteria(32, 90);
            AddBitSwapCriteria(27, 95);
            AddBitSwapCriteria(18, 100);
            AddBitSwapCriteria(43, 105);
            AddBitSwapCriteria(8, 110);
            AddBitSwapCriteria(58, 115);
            AddBitSwapCriteria(77, 120);

            AddBitSwapCriteria(127, 12);
            AddBitSwapCriteria(17, 103);
            AddBitSwapCriteria(19, 116);
            AddBitSwapCriteria(76, 53);
            AddBitSwapCriteria(86, 88);
            AddBitSwapCriteria(34, 46);
        }

        private void AddBitSwapCriteria(object source, object destination)
        {
            if (Conversions.ToBoolean(Operators.OrObject(Operators.CompareObjectLess(source, 134, false), Operators.CompareObjectLess(destination, 134, false))))
                _bitSwapList.Add(new BitLocations(Conversions.ToInteger(source), Conversions.ToInteger(destination)));
        }

        public void SwapBits(BitLocations bit_swap_location)
        {
            bool moving_bit = _keyMap.KeyBitArray[bit_swap_location.Destination];
            _keyMap.KeyBitArray[bit_swap_location.Destination] = _keyMap.KeyBitArray[bit_swap_location.Source];
            _keyMap.KeyBitArray[bit_swap_location.Source] = moving_bit;
        }
    }
}
