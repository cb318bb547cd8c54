// Stand-in for GrapeCity ActiveReports: the CSS-like style strings of section report controls
// ("font-size: 8pt; text-align: right; font-weight: bold") and the report style sheet
// (DDCssLib.StyleSheetRule). Written from the callers in 021_Report.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Text;

namespace DDCssLib
{
    /// <summary>A named style rule of a report's style sheet ("Normal", "Heading1", ...).</summary>
    public class StyleSheetRule
    {
        /// <summary>
        /// Keeps the report style sheet rules as plain name, parent and CSS text holders, and
        /// parses control style strings into case-insensitive dictionaries. Values of inherit are
        /// dropped. A font-weight starting with 7, 8 or 9 counts as bold. Sizes in px are scaled by
        /// 0.75 and sizes in inches by 72 into points, so 16px becomes 12. An unknown font family
        /// falls back to the generic sans serif font. Eight-digit hex colours are read as alpha
        /// first.
        /// </summary>
        public StyleSheetRule() { }
        public StyleSheetRule(string cssText, string name) { CssText = cssText; Name = name; }
        public StyleSheetRule(string cssText, string name, string parentName) : this(cssText, name) { ParentName = parentName; }
        public string ParentName { get; set; }
        public string Name { get; set; }
        public string CssText { get; set; }
    }
}

namespace GrapeCity.ActiveReports
{
    /// <summary>Parses and writes the style strings the controls carry.</summary>
    internal static class CssStyle
    {
        public static Dictionary<string, string> Parse(string css)
        {
            var d = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            if (string.IsNullOrEmpty(css)) return d;
            foreach (var part in css.Split(';'))
            {
                int i = part.IndexOf(':');
                if (i <= 0) continue;
                string k = part.Substring(0, i).Trim(), v = part.Substring(i + 1).Trim();
                if (k.Length == 0 || v.Length == 0 || v.Equals("inherit", StringComparison.OrdinalIgnoreCase)) continue;
                d[k] = v;
            }
            return d;
        }

        public static string Write(Dictionary<string, string> d)
        {
            var sb = new StringBuilder();
            foreach (var kv in d) sb.Append(kv.Key).Append(": ").Append(kv.Value).Append("; ");
            return sb.ToString().TrimEnd();
        }

        public static string Set(string css, string key, string value)
        {
            var d = Parse(css);
            if (value == null) d.Remove(key); else d[key] = value;
            return Write(d);
        }

        public static string Get(string css, string key)
        {
            string v; return Parse(css).TryGetValue(key, out v) ? v : null;
        }

        /// <summary>Merges rules: later ones win.</summary>
        public static Dictionary<string, string> Merge(params string[] rules)
        {
            var d = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (var r in rules) foreach (var kv in Parse(r)) d[kv.Key] = kv.Value;
            return d;
        }

        public static Font ToFont(Dictionary<string, string> d)
        {
            string family = "Arial", v;
            float size = 10f;
            if (d.TryGetValue("font-family", out v)) family = v.Split(',')[0].Trim().Trim('"', '\'');
            if (d.TryGetValue("font-size", out v)) size = ParseSize(v, 10f);
            var fs = FontStyle.Regular;
            if (d.TryGetValue("font-weight", out v) && (v.Equals("bold", StringComparison.OrdinalIgnoreCase) || v.StartsWith("7") || v.StartsWith("8") || v.StartsWith("9"))) fs |= FontStyle.Bold;
            if (d.TryGetValue("font-style", out v) && v.Equals("italic", StringComparison.OrdinalIgnoreCase)) fs |= FontStyle.Italic;
            if (d.TryGetValue("text-decoration", out v) && v.IndexOf("underline", StringComparison.OrdinalIgnoreCase) >= 0) fs |= FontStyle.Underline;
            try { return new Font(family, size, fs, GraphicsUnit.Point); }
            catch (ArgumentException) { return new Font(FontFamily.GenericSansSerif, size, fs, GraphicsUnit.Point); }
        }

        public static string FromFont(string css, Font f)
        {
            var d = Parse(css);
            if (f == null) { d.Remove("font-family"); d.Remove("font-size"); d.Remove("font-weight"); d.Remove("font-style"); return Write(d); }
            d["font-family"] = f.Name;
            d["font-size"] = f.SizeInPoints.ToString("0.##", CultureInfo.InvariantCulture) + "pt";
            d["font-weight"] = f.Bold ? "bold" : "normal";
            d["font-style"] = f.Italic ? "italic" : "normal";
            if (f.Underline) d["text-decoration"] = "underline"; else d.Remove("text-decoration");
            return Write(d);
        }

        public static float ParseSize(string v, float dflt)
        {
            v = v.Trim().ToLowerInvariant();
            float mul = 1f;
            if (v.EndsWith("pt")) v = v.Substring(0, v.Length - 2);
            else if (v.EndsWith("px")) { v = v.Substring(0, v.Length - 2); mul = 0.75f; }
            else if (v.EndsWith("in")) { v = v.Substring(0, v.Length - 2); mul = 72f; }
            float r;
            return float.TryParse(v, NumberStyles.Float, CultureInfo.InvariantCulture, out r) ? r * mul : dflt;
        }

        public static Color ToColor(string v, Color dflt)
        {
            if (string.IsNullOrEmpty(v)) return dflt;
            v = v.Trim();
            try
            {
                if (v.StartsWith("#") && v.Length == 9) return Color.FromArgb(int.Parse(v.Substring(1), NumberStyles.HexNumber));
                return ColorTranslator.FromHtml(v);
            }
            catch (Exception) { return dflt; }
        }

        public static string FromColor(Color c)
        {
            if (c.IsEmpty) return null;
            if (c.IsNamedColor) return c.Name;
            return c.A == 255 ? ColorTranslator.ToHtml(c) : "#" + c.A.ToString("X2") + c.R.ToString("X2") + c.G.ToString("X2") + c.B.ToString("X2");
        }
    }
}
