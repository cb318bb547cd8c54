/*
 * Serializable record for one backlight: name, number, description, colour, and dim, bright and
 * flash-rate levels, filled by the full constructor or field by field.
 */
using System;

namespace MCI
{
	[Serializable]
	public class Backlight
	{
		public string Name;
		public short Number;
		public string Description;
		public Backlight.eColor Color;
		public short Dim;
		public short Bright;
		public short FlashRate;

		public Backlight(string name, short number, string description, Backlight.eColor color, short dim, short bright, short flashRate)
		{
			Name = name;
			Number = number;
			Description = description;
			Color = color;
			Dim = dim;
			Bright = bright;
			FlashRate = flashRate;
		}

		public Backlight()
		{
		}

		/// <summary>
		/// Backed by short, with members numbered 0 to 4.
		/// </summary>
		public enum eColor : short
		{
			Red = 0,
			Yellow = 1,
			Blue = 2,
			Orange = 3,
			RedToGreen = 4,
		}
	}
}
