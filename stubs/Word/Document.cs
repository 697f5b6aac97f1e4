// Stand-in for a document of the WORD.APPLICATION automation server: the document with its text,
// fields, sections and ranges, and the empty collections (shapes, headers, macros, AutoText) it has.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace WordStandIn
{
    // A document is a plain UTF-8 text file, whatever its extension. File format:
    // - A field is written in braces: code, then `|`, then the shown result, e.g.
    //   `{ DOCVARIABLE [ACTFIELD]TBL_CONTACT.FULLNAME \* MERGEFORMAT |<Contact>}`.
    //   Without `|` the whole text in the braces is the code and the result is empty.
    //   Codes and results cannot hold `|` or `}`; fields do not nest. `{{` is a literal `{`.
    // - A form feed character separates sections.
    // - Line ends are read as \n and written back as the file had them (\r\n or \n).
    // In memory a document is its shown text (each field counted by its result) plus the fields'
    // offsets into that text; ranges, sections and the selection all count in that text.
    public class Document
    {
        internal readonly Application App;
        internal string Text = "";
        internal readonly List<Field> F = new List<Field>();
        internal bool Crlf;
        internal string Path;
        string name;
        int selS, selE;
        readonly DateTime created = DateTime.Now;
        readonly Window window;
        MailMerge merge;

        internal Document(Application app, string name, string path)
        {
            App = app; this.name = name; Path = path; window = new Window(this);
        }

        internal Document(Application app, string file) : this(app, NameOf(file), System.IO.Path.GetFullPath(file)) { Load(File.ReadAllText(file)); }

        static string NameOf(string file) => file.Substring(file.LastIndexOfAny(new[] { '/', '\\' }) + 1);

        void Load(string src)
        {
            Crlf = src.Contains("\r\n");
            src = src.Replace("\r\n", "\n").Replace('\r', '\n');
            var sb = new StringBuilder();
            for (int i = 0; i < src.Length; i++)
            {
                char c = src[i];
                int close = c == '{' ? src.IndexOf('}', i) : -1;
                if (c == '{' && i + 1 < src.Length && src[i + 1] == '{') { sb.Append('{'); i++; }
                else if (close > 0)
                {
                    string body = src.Substring(i + 1, close - i - 1);
                    int bar = body.IndexOf('|');
                    string result = bar < 0 ? "" : body.Substring(bar + 1);
                    F.Add(new Field(this, bar < 0 ? body : body.Substring(0, bar), sb.Length, result.Length));
                    sb.Append(result);
                    i = close;
                }
                else sb.Append(c);
            }
            Text = sb.ToString();
        }

        internal string Serialize()
        {
            var sb = new StringBuilder();
            int p = 0;
            foreach (var f in F)
            {
                sb.Append(Text.Substring(p, f.Start - p).Replace("{", "{{")).Append('{').Append(f.CodeText).Append('|').Append(Text, f.Start, f.Len).Append('}');
                p = f.Start + f.Len;
            }
            sb.Append(Text.Substring(p).Replace("{", "{{"));
            return Crlf ? sb.Replace("\n", "\r\n").ToString() : sb.ToString();
        }

        public string Name { get { App.Check(); return name; } }
        public string FullName { get { App.Check(); return Path ?? name; } }
        public Application Application { get { App.Check(); return App; } }
        public Range Content { get { App.Check(); return new Range(this, 0, Text.Length); } }
        public Fields Fields => Content.Fields;
        public Coll<Section> Sections { get { App.Check(); return new Coll<Section>(Enumerable.Range(1, Text.Count(c => c == '\f') + 1).Select(n => new Section(this, n))); } }
        public Coll<object> Shapes => new Coll<object>();
        public MailMerge MailMerge { get { App.Check(); return merge ?? (merge = new MailMerge(this)); } }
        public Window ActiveWindow { get { App.Check(); return window; } }
        public Coll<Window> Windows { get { App.Check(); return new Coll<Window>(new[] { window }); } }
        public Props BuiltInDocumentProperties => new Props(created);
        public VBProject VBProject => new VBProject();
        public Template AttachedTemplate => new Template();

        public void SaveAs(string FileName)
        {
            App.Check();
            File.WriteAllText(FileName, Serialize());
            Path = System.IO.Path.GetFullPath(FileName);
            name = NameOf(FileName);
            App.Refresh(this);
        }

        internal void Save() { App.Check(); if (Path == null) throw Application.Fail("The document has no file yet; use SaveAs."); File.WriteAllText(Path, Serialize()); }

        public void Close(object SaveChanges = null)
        {
            App.Check();
            if (Convert.ToBoolean(SaveChanges) && Path != null) Save();
            App.Remove(this);
        }

        bool Shown => App.Win != null && App.Active == this;

        internal void GetSel(out int s, out int e)
        {
            if (Shown) { selS = App.Win.Box.SelectionStart; selE = selS + App.Win.Box.SelectionLength; }
            s = Math.Min(selS, Text.Length);
            e = Math.Min(selE, Text.Length);
        }

        internal void Select(int s, int e)
        {
            App.Check();
            App.SetActive(this);
            selS = Math.Max(0, Math.Min(s, Text.Length));
            selE = Math.Max(selS, Math.Min(e, Text.Length));
            if (Shown) App.Win.Box.Select(selS, selE - selS);
        }

        internal void StoredSel(out int s, out int e) { s = selS; e = selE; }

        /// <summary>Replaces the shown text [s, e) by t. Fields wholly before or after keep their place;
        /// fields cut by the change are dropped (their shown text stays as plain text), except keep,
        /// whose result is being set.</summary>
        internal void Splice(int s, int e, string t, Field keep = null, bool fromWindow = false)
        {
            App.Check();
            s = Math.Max(0, Math.Min(s, Text.Length));
            e = Math.Max(s, Math.Min(e, Text.Length));
            int d = t.Length - (e - s);
            if (!fromWindow) GetSel(out selS, out selE);
            foreach (var f in F.ToArray())
                if (f == keep) f.Len += d;
                else if (f.Start + f.Len <= s) { }
                else if (f.Start >= e) f.Start += d;
                else F.Remove(f);
            Text = Text.Substring(0, s) + t + Text.Substring(e);
            if (fromWindow) return;
            selS = Move(selS);
            selE = Move(selE);
            App.Refresh(this);
            int Move(int p) => p >= e ? p + d : p > s ? s : p;
        }

        /// <summary>Takes the text the user edited in the window: the changed middle part replaces the old one.</summary>
        internal void UserEdit(string t)
        {
            int n = Math.Min(t.Length, Text.Length), p = 0, q = 0;
            while (p < n && t[p] == Text[p]) p++;
            while (q < n - p && t[t.Length - 1 - q] == Text[Text.Length - 1 - q]) q++;
            Splice(p, Text.Length - q, t.Substring(p, t.Length - q - p), null, true);
        }
    }

    /// <summary>Offsets into the document's shown text; not moved by later edits.</summary>
    public class Range
    {
        readonly Document d;
        int s, e;
        internal Range(Document doc, int start, int end) { d = doc; s = start; e = end; }

        public int Start { get => s; set { s = Math.Max(0, Math.Min(value, d.Text.Length)); if (e < s) e = s; } }
        public int End { get => e; set { e = Math.Max(0, Math.Min(value, d.Text.Length)); if (s > e) s = e; } }

        public string Text
        {
            get { int n = d.Text.Length, a = Math.Min(s, n); return d.Text.Substring(a, Math.Min(e, n) - a); }
            set { d.Splice(s, e, value ?? ""); e = s + (value ?? "").Length; }
        }

        public Fields Fields => new Fields(d, d.F.Where(f => f.Start >= s && f.Start + f.Len <= e));
        public void Select() => d.Select(s, e);
        public void Delete() { d.Splice(s, e, ""); e = s; }
    }

    public class Fields : Coll<Field>
    {
        readonly Document d;
        internal Fields(Document doc, IEnumerable<Field> items) : base(items) { d = doc; }

        /// <summary>Replaces the range by a new field with an empty result. Type 64 gives a DOCVARIABLE
        /// code, 59 a MERGEFIELD code; any other type takes the code from Text alone.</summary>
        public Field Add(Range Range, object Type = null, object Text = null, object PreserveFormatting = null)
        {
            d.Splice(Range.Start, Range.End, "");
            int type = Type == null ? -1 : Convert.ToInt32(Type), pos = Math.Min(Range.Start, d.Text.Length);
            string kw = type == 64 ? "DOCVARIABLE" : type == 59 ? "MERGEFIELD" : "";
            var f = new Field(d, " " + (kw + " " + Text).Trim() + " ", pos, 0);
            int i = d.F.FindIndex(x => x.Start >= pos);
            d.F.Insert(i < 0 ? d.F.Count : i, f);
            return f;
        }
    }

    public class Field
    {
        internal readonly Document D;
        internal string CodeText;
        internal int Start, Len;
        internal bool Bold;
        internal Field(Document d, string code, int start, int len) { D = d; CodeText = code; Start = start; Len = len; }

        internal string Word(int i) { var w = CodeText.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries); return w.Length > i ? w[i].Trim('"') : ""; }

        /// <summary>From the code's first word: DOCVARIABLE 64, MERGEFIELD 59, anything else -1.</summary>
        public int Type { get { var w = Word(0).ToUpperInvariant(); return w == "DOCVARIABLE" ? 64 : w == "MERGEFIELD" ? 59 : -1; } }
        public FieldText Code => new FieldText(this, true);
        public FieldText Result => new FieldText(this, false);
        public bool ShowCodes { get; set; }

        /// <summary>Keeps the shown result (no document variables exist; merge fields only change in a merge).</summary>
        public bool Update() { D.App.Check(); return true; }
        public void UpdateSource() { D.App.Check(); }
    }

    /// <summary>The code or the result of a field. Setting the result's text changes the document's shown text.</summary>
    public class FieldText
    {
        readonly Field f;
        readonly bool code;
        internal FieldText(Field field, bool isCode) { f = field; code = isCode; }

        public string Text
        {
            get => code ? f.CodeText : f.D.Text.Substring(f.Start, f.Len);
            set
            {
                if (code) { f.CodeText = value ?? ""; return; }
                if (!f.D.F.Contains(f)) throw Application.Fail("The field has been deleted.");
                f.D.Splice(f.Start, f.Start + f.Len, value ?? "", f);
            }
        }

        public bool Bold { get => f.Bold; set => f.Bold = value; }
    }

    /// <summary>Section n runs from after the (n-1)th form feed up to and including the nth.</summary>
    public class Section
    {
        readonly Document d;
        readonly int n;
        internal Section(Document doc, int number) { d = doc; n = number; }

        public Range Range
        {
            get
            {
                int s = 0;
                for (int k = 1; k < n; k++) s = d.Text.IndexOf('\f', s) + 1;
                int e = d.Text.IndexOf('\f', s);
                return new Range(d, s, e < 0 ? d.Text.Length : e + 1);
            }
        }

        public Coll<object> Headers => new Coll<object>();
        public Coll<object> Footers => new Coll<object>();
    }

    /// <summary>BuiltInDocumentProperties: only "Creation date" (when the document was made or opened here).</summary>
    public class Props
    {
        readonly DateTime created;
        internal Props(DateTime c) { created = c; }
        public Prop this[string Name] => string.Equals(Name, "Creation date", StringComparison.OrdinalIgnoreCase) ? new Prop(created) : throw new ArgumentException("Unknown document property: " + Name);
    }

    public class Prop { internal Prop(object v) { Value = v; } public object Value { get; } }

    /// <summary>Documents have no macros: no projects, no components; Import is accepted and does nothing.</summary>
    public class VBProject
    {
        public Coll<object> Collection { get; } = new Coll<object>();
        public VBComponents VBComponents { get; } = new VBComponents();
    }

    public class VBComponents : Coll<object>
    {
        internal VBComponents() { }
        public void Import(string FileName) { }
    }

    public class Template { public Coll<object> AutoTextEntries { get; } = new Coll<object>(); }
}
