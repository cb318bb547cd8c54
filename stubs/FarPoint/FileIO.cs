// Stand-in for FarPoint Spread for Windows Forms: FpSpread's file members. SaveExcel and Save write the sheets as an
// Excel XML workbook (SpreadsheetML, which Excel and LibreOffice open); Open reads such a workbook back, or a CSV / tab-separated text file.
using System;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml;

namespace FarPoint.Win.Spread
{
    public partial class FpSpread
    {
        private const string SsNs = "urn:schemas-microsoft-com:office:spreadsheet";

        /// <summary>Writes every sheet to an Excel workbook file; false when it cannot be written.</summary>
        public bool SaveExcel(string fileName) { return WriteWorkbook(fileName, true, true); }
        /// <summary>
        /// The flags argument is ignored here, so this writes the same file as the one-argument
        /// overload, while Spread uses such flags to choose what it saves, such as the file format
        /// and header handling.
        /// </summary>
        public bool SaveExcel(string fileName, object flags) { return WriteWorkbook(fileName, true, true); }
        /// <summary>
        /// Spread's Save writes its own XML format, with formatting when dataOnly is false. This
        /// stub writes a SpreadsheetML workbook in both cases. dataOnly only decides whether the
        /// column header row is written, since WriteWorkbook never reads its styles flag.
        /// </summary>
        public bool Save(string fileName, bool dataOnly) { return WriteWorkbook(fileName, !dataOnly, !dataOnly); }
        /// <summary>Writes the workbook to a stream (through a temporary file).</summary>
        public bool Save(Stream stream, bool dataOnly)
        {
            var tmp = Path.GetTempFileName();
            try
            {
                if (!WriteWorkbook(tmp, !dataOnly, !dataOnly)) return false;
                var bytes = File.ReadAllBytes(tmp);
                stream.Write(bytes, 0, bytes.Length);
                return true;
            }
            finally { File.Delete(tmp); }
        }

        /// <summary>Reads a workbook from a stream (through a temporary file).</summary>
        public bool Open(Stream stream)
        {
            var tmp = Path.GetTempFileName();
            try
            {
                using (var f = File.Create(tmp)) stream.CopyTo(f);
                return Open(tmp);
            }
            finally { File.Delete(tmp); }
        }

        private bool WriteWorkbook(string fileName, bool headers, bool styles)
        {
            try
            {
                EndEdit(true);
                var settings = new XmlWriterSettings { Indent = true, Encoding = new UTF8Encoding(false) };
                using (var w = XmlWriter.Create(fileName, settings))
                {
                    w.WriteStartDocument();
                    w.WriteProcessingInstruction("mso-application", "progid=\"Excel.Sheet\"");
                    w.WriteStartElement("Workbook", SsNs);
                    w.WriteAttributeString("xmlns", "ss", null, SsNs);
                    foreach (SheetView s in Sheets)
                    {
                        w.WriteStartElement("Worksheet", SsNs);
                        w.WriteAttributeString("ss", "Name", SsNs, string.IsNullOrEmpty(s.SheetName) ? "Sheet" : s.SheetName);
                        w.WriteStartElement("Table", SsNs);
                        for (int c = 0; c < s.ColumnCount; c++)
                        {
                            w.WriteStartElement("Column", SsNs);
                            w.WriteAttributeString("ss", "Width", SsNs, s.DataArea.ColumnWidth(s.columns[c]).ToString(CultureInfo.InvariantCulture));
                            if (!s.columns[c].Visible) w.WriteAttributeString("ss", "Hidden", SsNs, "1");
                            w.WriteEndElement();
                        }
                        if (headers && s.ColumnHeader.Visible)
                        {
                            w.WriteStartElement("Row", SsNs);
                            for (int c = 0; c < s.ColumnCount; c++) WriteCell(w, s.ColumnLabel(c));
                            w.WriteEndElement();
                        }
                        for (int r = 0; r < s.RowCount; r++)
                        {
                            w.WriteStartElement("Row", SsNs);
                            if (!s.rows[r].Visible) w.WriteAttributeString("ss", "Hidden", SsNs, "1");
                            for (int c = 0; c < s.ColumnCount; c++)
                            {
                                var info = s.DataArea.Cell(r, c, false);
                                object v = info == null ? null : info.Value;
                                double d;
                                if (v != null && !(v is string) && !(v is bool) && !(v is DateTime) && CellType.NumberCellType.TryNumber(v, out d) && !(s.DataArea.CellTypeAt(r, c) is CellType.NumberCellType))
                                    WriteCell(w, d);
                                else WriteCell(w, s.DataArea.TextAt(r, c));
                            }
                            w.WriteEndElement();
                        }
                        w.WriteEndElement();
                        w.WriteEndElement();
                    }
                    w.WriteEndElement();
                    w.WriteEndDocument();
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        private static void WriteCell(XmlWriter w, object value)
        {
            w.WriteStartElement("Cell", SsNs);
            w.WriteStartElement("Data", SsNs);
            if (value is double)
            {
                w.WriteAttributeString("ss", "Type", SsNs, "Number");
                w.WriteString(((double)value).ToString("R", CultureInfo.InvariantCulture));
            }
            else
            {
                w.WriteAttributeString("ss", "Type", SsNs, "String");
                w.WriteString(Convert.ToString(value) ?? "");
            }
            w.WriteEndElement();
            w.WriteEndElement();
        }

        /// <summary>Reads a workbook written by Save/SaveExcel, or a CSV or tab-separated file, into the sheets; false when it cannot.</summary>
        public bool Open(string fileName)
        {
            try
            {
                var text = File.ReadAllText(fileName);
                // Any file whose text starts with '<' is read here as SpreadsheetML, and anything
                // else as delimited text. Spread's Open reads its own XML format instead, and it
                // loads delimited text through separate methods such as LoadTextFile, not through
                // Open.
                if (text.TrimStart().StartsWith("<"))
                {
                    var doc = new XmlDocument();
                    doc.LoadXml(text);
                    var ns = new XmlNamespaceManager(doc.NameTable);
                    ns.AddNamespace("ss", SsNs);
                    var sheets = doc.SelectNodes("/ss:Workbook/ss:Worksheet", ns);
                    if (sheets.Count == 0) return false;
                    Sheets.Clear();
                    foreach (XmlElement ws in sheets)
                    {
                        var s = new SheetView(ws.GetAttribute("Name", SsNs));
                        var rowsX = ws.SelectNodes("ss:Table/ss:Row", ns);
                        s.RowCount = rowsX.Count; s.ColumnCount = 0;
                        int r = 0;
                        foreach (XmlElement rx in rowsX)
                        {
                            int c = 0;
                            foreach (XmlElement cx in rx.SelectNodes("ss:Cell", ns))
                            {
                                var idx = cx.GetAttribute("Index", SsNs);
                                if (idx != "") c = int.Parse(idx, CultureInfo.InvariantCulture) - 1;
                                if (c >= s.ColumnCount) s.ColumnCount = c + 1;
                                var data = cx.SelectSingleNode("ss:Data", ns) as XmlElement;
                                if (data != null)
                                {
                                    double d;
                                    if (data.GetAttribute("Type", SsNs) == "Number" && double.TryParse(data.InnerText, NumberStyles.Float, CultureInfo.InvariantCulture, out d)) s.SetValue(r, c, d);
                                    else s.SetValue(r, c, data.InnerText);
                                }
                                c++;
                            }
                            r++;
                        }
                        Sheets.Add(s);
                    }
                }
                else
                {
                    var lines = File.ReadAllLines(fileName);
                    char sep = lines.Length > 0 && lines[0].Contains("\t") ? '\t' : ',';
                    var s = new SheetView(Path.GetFileNameWithoutExtension(fileName));
                    s.RowCount = lines.Length; s.ColumnCount = 0;
                    for (int r = 0; r < lines.Length; r++)
                    {
                        var parts = SplitLine(lines[r], sep);
                        if (parts.Length > s.ColumnCount) s.ColumnCount = parts.Length;
                        for (int c = 0; c < parts.Length; c++) s.SetValue(r, c, parts[c]);
                    }
                    Sheets.Clear();
                    Sheets.Add(s);
                }
                ActiveSheetIndex = 0;
                SheetsChanged();
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        private static string[] SplitLine(string line, char sep)
        {
            var parts = new System.Collections.Generic.List<string>();
            var sb = new StringBuilder();
            bool quoted = false;
            for (int i = 0; i < line.Length; i++)
            {
                char ch = line[i];
                if (quoted)
                {
                    if (ch == '"' && i + 1 < line.Length && line[i + 1] == '"') { sb.Append('"'); i++; }
                    else if (ch == '"') quoted = false;
                    else sb.Append(ch);
                }
                else if (ch == '"') quoted = true;
                else if (ch == sep) { parts.Add(sb.ToString()); sb.Clear(); }
                else sb.Append(ch);
            }
            parts.Add(sb.ToString());
            return parts.ToArray();
        }
    }
}
