// Stand-in for FarPoint Spread for Windows Forms: the cell types (FarPoint.Win.Spread.CellType): how a cell shows, parses and edits its value.
using System;
using System.Drawing;
using System.Globalization;
using FarPoint.Win.SuperEdit;

namespace FarPoint.Win.Spread.CellType
{
    /// <summary>
    /// Each cell type turns a stored value into display text through Format, and typed text back
    /// into a value through Parse. Either one may fall back to FormatGeneral, which gives an empty
    /// string for null or DBNull and prints doubles with 15 and floats with 7 significant digits in
    /// the current culture. Number cells format with the F pattern, or N when ShowSeparator is set,
    /// using two places when DecimalPlaces is negative, and clamp parsed numbers into MinimumValue
    /// to MaximumValue. Check box cells read bool, "1", "true" or a nonzero number as checked.
    /// Combo cells map item text to and from an index or ItemData entry as EditorValue says.
    /// </summary>
    public enum LeadingZero { No, Yes, UseRegional }
    public enum DateTimeFormat { ShortDate, LongDate, ShortDateWithTime, TimeOnly, UserDefined }

    /// <summary>Base of every cell type: turns a value into the cell's text and typed text back into a value.</summary>
    public abstract class BaseCellType : ICloneable
    {
        public bool ReadOnly { get; set; }
        public string Name { get; set; }
        internal virtual string Format(object value) { return FormatGeneral(value); }
        internal virtual object Parse(string text) { return text; }
        internal static string FormatGeneral(object v)
        {
            if (v == null || v is DBNull) return "";
            if (v is double) return ((double)v).ToString("G15", CultureInfo.CurrentCulture);
            if (v is float) return ((float)v).ToString("G7", CultureInfo.CurrentCulture);
            return Convert.ToString(v, CultureInfo.CurrentCulture);
        }
        public virtual object Clone() { return MemberwiseClone(); }
    }

    /// <summary>Base of the editable text cell types: they may show a picture at the left of the cell, before its text.</summary>
    public abstract class EditBaseCellType : BaseCellType
    {
        public Picture BackgroundImage { get; set; }
    }

    public class GeneralCellType : EditBaseCellType
    {
        public AcceptsArrowKeys AcceptsArrowKeys { get; set; }
        internal override object Parse(string text)
        {
            double d;
            if (!string.IsNullOrEmpty(text) && double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, out d)) return d;
            return text;
        }
    }

    public class EmptyCellType : BaseCellType
    {
        internal override string Format(object value) { return ""; }
    }

    public class TextCellType : EditBaseCellType
    {
        public AcceptsArrowKeys AcceptsArrowKeys { get; set; }
        public bool Multiline { get; set; }
        public bool WordWrap { get; set; }
        public int MaxLength { get; set; } = 32767;
        public char PasswordChar { get; set; }
        public System.Windows.Forms.CharacterCasing CharacterCasing { get; set; }
        public double TextRotationAngle { get; set; }
        internal override string Format(object value)
        {
            var s = FormatGeneral(value);
            if (CharacterCasing == System.Windows.Forms.CharacterCasing.Upper) s = s.ToUpper();
            else if (CharacterCasing == System.Windows.Forms.CharacterCasing.Lower) s = s.ToLower();
            return s;
        }
    }

    public class NumberCellType : EditBaseCellType
    {
        public int DecimalPlaces { get; set; } = -1;
        public string DecimalSeparator { get; set; }
        public string Separator { get; set; }
        public bool ShowSeparator { get; set; }
        public bool FixedPoint { get; set; } = true;
        public LeadingZero LeadingZero { get; set; }
        public double MinimumValue { get; set; } = -99999999999999;
        public double MaximumValue { get; set; } = 99999999999999;
        public AcceptsArrowKeys AcceptsArrowKeys { get; set; }
        internal override string Format(object value)
        {
            if (value == null || value is DBNull) return "";
            double d;
            if (!TryNumber(value, out d)) return FormatGeneral(value);
            var nfi = (NumberFormatInfo)CultureInfo.CurrentCulture.NumberFormat.Clone();
            if (!string.IsNullOrEmpty(DecimalSeparator)) nfi.NumberDecimalSeparator = DecimalSeparator;
            if (!string.IsNullOrEmpty(Separator)) nfi.NumberGroupSeparator = Separator;
            int places = DecimalPlaces < 0 ? 2 : DecimalPlaces;
            var s = d.ToString((ShowSeparator ? "N" : "F") + places, nfi);
            if (LeadingZero == LeadingZero.No && s.StartsWith("0" + nfi.NumberDecimalSeparator)) s = s.Substring(1);
            return s;
        }
        internal override object Parse(string text)
        {
            double d;
            if (string.IsNullOrEmpty(text)) return null;
            var nfi = (NumberFormatInfo)CultureInfo.CurrentCulture.NumberFormat.Clone();
            if (!string.IsNullOrEmpty(DecimalSeparator)) nfi.NumberDecimalSeparator = DecimalSeparator;
            if (double.TryParse(text, NumberStyles.Any, nfi, out d)) return Math.Max(MinimumValue, Math.Min(MaximumValue, d));
            return null;
        }
        internal static bool TryNumber(object v, out double d)
        {
            d = 0;
            if (v is string) return double.TryParse((string)v, NumberStyles.Any, CultureInfo.CurrentCulture, out d);
            if (v is IConvertible && !(v is DateTime) && !(v is bool)) { try { d = Convert.ToDouble(v); return true; } catch (Exception) { } }
            return false;
        }
    }

    public class DateTimeCellType : BaseCellType
    {
        public DateTimeFormat DateTimeFormat { get; set; } = DateTimeFormat.ShortDate;
        public string UserDefinedFormat { get; set; }
        public string FormatString { get; set; }
        private string Pattern()
        {
            if (!string.IsNullOrEmpty(FormatString)) return FormatString;
            switch (DateTimeFormat)
            {
                case DateTimeFormat.LongDate: return "D";
                case DateTimeFormat.ShortDateWithTime: return "g";
                case DateTimeFormat.TimeOnly: return "T";
                case DateTimeFormat.UserDefined: return string.IsNullOrEmpty(UserDefinedFormat) ? "d" : UserDefinedFormat;
                default: return "d";
            }
        }
        internal override string Format(object value)
        {
            if (value is DateTime) return ((DateTime)value).ToString(Pattern(), CultureInfo.CurrentCulture);
            return FormatGeneral(value);
        }
        internal override object Parse(string text)
        {
            DateTime d;
            if (DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, out d)) return d;
            return string.IsNullOrEmpty(text) ? null : (object)text;
        }
    }

    public class CheckBoxCellType : BaseCellType
    {
        public string Caption { get; set; }
        public string TextTrue { get; set; }
        public string TextFalse { get; set; }
        public bool ThreeState { get; set; }
        internal static bool IsChecked(object v)
        {
            if (v == null || v is DBNull) return false;
            if (v is bool) return (bool)v;
            if (v is string) { var s = ((string)v).Trim(); return s == "1" || s.Equals("true", StringComparison.OrdinalIgnoreCase); }
            try { return Convert.ToDouble(v) != 0; } catch (Exception) { return false; }
        }
        internal override string Format(object value)
        {
            if (value == null || value is DBNull) return "";
            bool b = IsChecked(value);
            if (b && TextTrue != null) return TextTrue;
            if (!b && TextFalse != null) return TextFalse;
            return b ? "True" : "False";
        }
        internal override object Parse(string text)
        {
            if (string.IsNullOrEmpty(text)) return null;
            return text == TextTrue || IsChecked(text);
        }
    }

    public class ComboBoxCellType : BaseCellType
    {
        public string[] Items { get; set; } = new string[0];
        public string[] ItemData { get; set; }
        public bool Editable { get; set; }
        public EditorValue EditorValue { get; set; }
        public int MaxDrop { get; set; } = 8;
        public int ListWidth { get; set; }
        public AcceptsArrowKeys AcceptsArrowKeys { get; set; }
        internal override string Format(object value)
        {
            if (EditorValue == EditorValue.Index && value != null && !(value is string))
            {
                try { int i = Convert.ToInt32(value); if (i >= 0 && i < Items.Length) return Items[i]; } catch (Exception) { }
            }
            if (EditorValue == EditorValue.ItemData && ItemData != null && value != null)
            {
                int i = Array.IndexOf(ItemData, Convert.ToString(value));
                if (i >= 0 && i < Items.Length) return Items[i];
            }
            return FormatGeneral(value);
        }
        internal override object Parse(string text)
        {
            int i = Array.IndexOf(Items, text);
            if (EditorValue == EditorValue.Index) return i >= 0 ? (object)i : text;
            if (EditorValue == EditorValue.ItemData && ItemData != null && i >= 0 && i < ItemData.Length) return ItemData[i];
            return text;
        }
    }

    public enum EditorValue { String, Index, ItemData }

    public class ButtonCellType : BaseCellType
    {
        public string Text { get; set; }
        public string TextDown { get; set; }
        public Color ButtonColor { get; set; } = SystemColors.Control;
        public Image Picture { get; set; }
        public Color ButtonColor2 { get; set; }
        public ButtonTextAlign TextAlign { get; set; }
        internal override string Format(object value) { return Text ?? FormatGeneral(value); }
    }

    /// <summary>Cell type of the filter bar row (kept for the callers that set it).</summary>
    public class FilterBarCellType : BaseCellType
    {
        public string FormatString { get; set; }
    }

    // Header and corner renderers callers assign to styles; this stand-in draws headers in its own plain way.
    public class EnhancedColumnHeaderRenderer
    {
        public EnhancedColumnHeaderRenderer() { }
        public string Name { get; set; }
        public double TextRotationAngle { get; set; }
        public bool WordWrap { get; set; }
    }
    public class EnhancedRowHeaderRenderer
    {
        public string Name { get; set; }
        public double TextRotationAngle { get; set; }
    }
    public class EnhancedCornerRenderer
    {
        public string Name { get; set; }
    }
}
