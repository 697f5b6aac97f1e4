// Stand-in for the WORD.APPLICATION automation server that the WordConnect plug-in drives by late binding:
// the application object, its document list, the selection with its search, and the window objects.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace WordStandIn
{
    /// <summary>The application object. VB's CreateObject("Word.Application") finds it by its ProgId
    /// (Mono matches the ProgId regardless of case, so "WORD.APPLICATION" finds it too).</summary>
    [ProgId("Word.Application"), ComVisible(true)]
    public class Application
    {
        internal readonly List<Document> Docs = new List<Document>();
        internal Document Active;
        internal Editor Win;
        internal int Merged, Created;
        bool gone, visible;

        internal const string AppName = "Word";
        /// <summary>
        /// Always gives "Word", where Word itself returns its full product name.
        /// </summary>
        public string Name { get { Check(); return AppName; } }

        public bool Visible
        {
            get { Check(); return visible; }
            set
            {
                Check();
                visible = value;
                if (value && Win == null) { Win = new Editor(this); Refresh(); }
                if (Win != null) Win.Visible = value;
            }
        }

        public void Activate()
        {
            Check();
            if (Win != null && visible) { Win.Activate(); Win.BringToFront(); }
        }

        /// <summary>
        /// SaveChanges goes through Convert.ToBoolean, so omitting it or passing 0 closes each
        /// document unsaved and without a prompt, and any other number, the prompt value included,
        /// saves each document that has a file path; Word prompts the user when the argument is
        /// omitted or the prompt value is given.
        /// </summary>
        public void Quit(object SaveChanges = null)
        {
            Check();
            foreach (var d in Docs.ToArray()) d.Close(SaveChanges);
            gone = true;
            var w = Win;
            Win = null;
            w?.Dispose();
        }

        public Documents Documents { get { Check(); return new Documents(this); } }
        public Document ActiveDocument { get { Check(); return Active ?? throw Fail("No document is open."); } }
        public Selection Selection => new Selection(ActiveDocument);

        internal void Check() { if (gone) throw Fail("The automation server is gone (Quit was called or its window was closed)."); }
        internal static COMException Fail(string message) => new COMException(message, unchecked((int)0x800706BA));

        internal void Add(Document d) { Docs.Add(d); SetActive(d); }

        internal void Remove(Document d)
        {
            Docs.Remove(d);
            if (Active == d) { Active = null; SetActive(Docs.Count > 0 ? Docs[Docs.Count - 1] : null); }
        }

        internal void SetActive(Document d)
        {
            if (Active == d && d != null) return;
            Active?.GetSel(out _, out _);
            Active = d;
            Refresh();
        }

        /// <summary>Shows the active document in the window, if there is one.</summary>
        internal void Refresh(Document changed = null)
        {
            if (Win != null && (changed == null || changed == Active)) Win.ShowDoc(Active);
        }

        internal void WindowClosed(Editor w)
        {
            if (Win != w) return;
            Win = null;
            gone = true;
        }
    }

    /// <summary>A read-only list, 1-based for VB (`Documents(1)`), enumerable with For Each.</summary>
    public class Coll<T> : IEnumerable
    {
        readonly List<T> items;
        internal Coll(IEnumerable<T> src = null) { items = src == null ? new List<T>() : new List<T>(src); }
        public int Count => items.Count;
        /// <summary>
        /// An index outside 1..Count throws the list's ArgumentOutOfRangeException here, where Word
        /// raises a COM error.
        /// </summary>
        public T this[int Index] => items[Index - 1];
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    public class Documents : Coll<Document>
    {
        readonly Application app;
        internal Documents(Application a) : base(a.Docs) { app = a; }

        public Document Open(string FileName)
        {
            app.Check();
            var d = new Document(app, FileName);
            app.Add(d);
            return d;
        }

        public Document Add()
        {
            app.Check();
            var d = new Document(app, "Dokument" + ++app.Created, null);
            app.Add(d);
            return d;
        }
    }

    /// <summary>The selection of the active document: the caret of the window while it shows that document.</summary>
    public class Selection
    {
        readonly Document doc;
        internal Selection(Document d) { doc = d; }

        public int Start
        {
            get { doc.GetSel(out int s, out _); return s; }
            set { doc.GetSel(out _, out int e); doc.Select(value, Math.Max(value, e)); }
        }

        public int End
        {
            get { doc.GetSel(out _, out int e); return e; }
            set { doc.GetSel(out int s, out _); doc.Select(Math.Min(s, value), value); }
        }

        public Range Range { get { doc.GetSel(out int s, out int e); return new Range(doc, s, e); } }
        public void Delete() { doc.GetSel(out int s, out int e); doc.Splice(s, e, ""); }
        public Find Find => new Find(doc);
    }

    /// <summary>Searches the selected text (from the caret to the end when nothing is selected).
    /// MatchWholeWord only counts when the search text is a plain word (letters, digits, _).</summary>
    public class Find
    {
        readonly Document doc;
        internal Find(Document d) { doc = d; }

        public bool Execute(string FindText, object MatchCase = null, object MatchWholeWord = null)
        {
            doc.App.Check();
            string t = doc.Text, x = FindText ?? "";
            doc.GetSel(out int s, out int e);
            if (s == e) e = t.Length;
            var cmp = Convert.ToBoolean(MatchCase) ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase;
            bool whole = Convert.ToBoolean(MatchWholeWord) && x.Length > 0 && IsWord(x);
            for (int i = t.IndexOf(x, s, e - s, cmp); i >= 0; i = t.IndexOf(x, i + 1, e - i - 1, cmp))
            {
                if (whole && (i > 0 && IsWord(t[i - 1].ToString()) || i + x.Length < t.Length && IsWord(t[i + x.Length].ToString()))) continue;
                doc.Select(i, i + x.Length);
                return true;
            }
            return false;
        }

        static bool IsWord(string s) { foreach (char c in s) if (!char.IsLetterOrDigit(c) && c != '_') return false; return true; }
    }

    public class Window
    {
        readonly Document doc;
        internal Window(Document d) { doc = d; }
        public bool Active { get { doc.App.Check(); return doc.App.Active == doc && doc.App.Visible; } }
        public bool Visible => doc.App.Visible;

        /// <summary>0 normal, 1 maximized, 2 minimized.</summary>
        public int WindowState
        {
            get
            {
                doc.App.Check();
                var w = doc.App.Win;
                return w == null ? 0 : w.WindowState == System.Windows.Forms.FormWindowState.Minimized ? 2 : w.WindowState == System.Windows.Forms.FormWindowState.Maximized ? 1 : 0;
            }
        }

        public Pane ActivePane { get; } = new Pane();
    }

    public class Pane { public View View { get; } = new View(); }
    /// <summary>
    /// Type is only stored and changes nothing shown, while setting it in Word switches the
    /// document's view.
    /// </summary>
    public class View { public int Type { get; set; } }
}
