// Stand-in for the mail merge of the WORD.APPLICATION automation server: reads the data file that
// WordConnect writes and merges it into a new document, one section per record.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace WordStandIn
{
    /// <summary>
    /// Data file: a header line of column names and one line per record; values are separated by `;`
    /// and quoted with `"` (quotes are dropped, a `;` inside quotes belongs to the value), e.g.
    /// `"F"0;"F"1` then `"Jane Doe";"Berlin"`. Encoding: by BOM (UTF-8, UTF-16LE, UTF-16BE); without
    /// BOM, pure ASCII holding `+` but no `"` is UTF-7 (its writer encodes the quotes), else UTF-8,
    /// else the ANSI code page.
    /// </summary>
    public class MailMerge
    {
        readonly Document d;
        List<string> head;
        List<List<string>> rows;
        internal MailMerge(Document doc) { d = doc; }

        /// <summary>0 = new document (the only destination supported).</summary>
        public int Destination { get; set; }
        public bool SuppressBlankLines { get; set; }
        public DataSource DataSource { get; } = new DataSource();

        public void OpenDataSource(object Name, object Format = null, object ConfirmConversions = null, object ReadOnly = null,
            object LinkToSource = null, object AddToRecentFiles = null, object PasswordDocument = null, object PasswordTemplate = null,
            object Revert = null, object WritePasswordDocument = null, object WritePasswordTemplate = null, object Connection = null,
            object SQLStatement = null, object SQLStatement1 = null)
        {
            d.App.Check();
            var lines = Decode(File.ReadAllBytes(Convert.ToString(Name))).Split('\n').Select(l => l.TrimEnd('\r')).Where(l => l.Length > 0).ToList();
            head = lines.Count > 0 ? Split(lines[0]) : new List<string>();
            rows = lines.Skip(1).Select(Split).ToList();
        }

        static string Decode(byte[] b)
        {
            if (b.Length >= 3 && b[0] == 0xEF && b[1] == 0xBB && b[2] == 0xBF) return Encoding.UTF8.GetString(b, 3, b.Length - 3);
            if (b.Length >= 2 && b[0] == 0xFF && b[1] == 0xFE) return Encoding.Unicode.GetString(b, 2, b.Length - 2);
            if (b.Length >= 2 && b[0] == 0xFE && b[1] == 0xFF) return Encoding.BigEndianUnicode.GetString(b, 2, b.Length - 2);
            if (b.All(x => x < 0x80) && !b.Contains((byte)'"') && b.Contains((byte)'+')) return Encoding.UTF7.GetString(b);
            try { return new UTF8Encoding(false, true).GetString(b); }
            catch (DecoderFallbackException) { return (Encoding.Default.CodePage == 65001 ? Encoding.GetEncoding(1252) : Encoding.Default).GetString(b); }
        }

        static List<string> Split(string line)
        {
            var r = new List<string>();
            var sb = new StringBuilder();
            bool quoted = false;
            foreach (char c in line)
                if (c == '"') quoted = !quoted;
                else if (c == ';' && !quoted) { r.Add(sb.ToString()); sb.Clear(); }
                else sb.Append(c);
            r.Add(sb.ToString());
            return r;
        }

        /// <summary>Makes document SerienbriefN: per record a copy of this document (records apart by form feeds)
        /// with each MERGEFIELD replaced by the record's value as plain text; other fields are kept.
        /// SuppressBlankLines drops a line that only merge fields filled and that they left blank.</summary>
        public void Execute(object Pause = null)
        {
            var app = d.App;
            app.Check();
            if (rows == null) throw Application.Fail("No data source is open.");
            if (Destination != 0) throw new NotSupportedException("Only Destination 0 (new document) is supported.");
            int first = Math.Max(1, DataSource.FirstRecord);
            int last = DataSource.LastRecord == -16 || DataSource.LastRecord > rows.Count ? rows.Count : DataSource.LastRecord;
            var doc = new Document(app, "Serienbrief" + ++app.Merged, null) { Crlf = d.Crlf };
            var sb = new StringBuilder();
            for (int r = first; r <= last; r++)
            {
                if (r > first) sb.Append('\f');
                Record(rows[r - 1], sb, doc);
            }
            doc.Text = sb.ToString();
            app.Add(doc);
        }

        void Record(List<string> row, StringBuilder sb, Document doc)
        {
            int pos = 0, line = sb.Length, kept = doc.F.Count;
            bool merged = false;
            foreach (var f in d.F)
            {
                Plain(f.Start);
                if (f.Type == 59)
                {
                    int i = head.FindIndex(h => string.Equals(h, f.Word(1), StringComparison.OrdinalIgnoreCase));
                    sb.Append(i >= 0 && i < row.Count ? row[i] : "");
                    merged = true;
                }
                else
                {
                    doc.F.Add(new Field(doc, f.CodeText, sb.Length, f.Len));
                    sb.Append(d.Text, f.Start, f.Len);
                }
                pos = f.Start + f.Len;
            }
            Plain(d.Text.Length);
            EndLine('\0');

            void Plain(int to)
            {
                for (; pos < to; pos++)
                    if (d.Text[pos] == '\n' || d.Text[pos] == '\f') EndLine(d.Text[pos]);
                    else sb.Append(d.Text[pos]);
            }

            void EndLine(char c)
            {
                bool drop = SuppressBlankLines && merged && doc.F.Count == kept && sb.ToString(line, sb.Length - line).Trim().Length == 0;
                if (drop) sb.Length = line;
                if (c == '\f' || c == '\n' && !drop) sb.Append(c);
                line = sb.Length;
                kept = doc.F.Count;
                merged = false;
            }
        }
    }

    /// <summary>Records to merge, 1-based; LastRecord -16 means the last record.</summary>
    public class DataSource
    {
        public int FirstRecord { get; set; } = 1;
        public int LastRecord { get; set; } = -16;
    }
}
