// Stand-in for the window of the WORD.APPLICATION automation server: shows the active document as
// plain text (fields by their result); the caret is the Selection; File > Save writes the document.
// Closing the window ends the application instance.
using System;
using System.Windows.Forms;

namespace WordStandIn
{
    /// <summary>
    /// Shows the active document as plain text, unlike Word's formatted view; edits go back through
    /// UserEdit except while ShowDoc fills the box, and Save prompts for a file only when the
    /// document has none.
    /// </summary>
    sealed class Editor : Form
    {
        readonly Application app;
        internal readonly RichTextBox Box = new RichTextBox { Dock = DockStyle.Fill, HideSelection = false, DetectUrls = false, AcceptsTab = true };
        bool updating;

        internal Editor(Application a)
        {
            app = a;
            Width = 800;
            Height = 600;
            var file = new ToolStripMenuItem("&File");
            file.DropDownItems.Add(new ToolStripMenuItem("&Save", null, (s, e) => Save(), Keys.Control | Keys.S));
            var menu = new MenuStrip();
            menu.Items.Add(file);
            Controls.Add(Box);
            Controls.Add(menu);
            MainMenuStrip = menu;
            Box.TextChanged += (s, e) => { if (!updating) app.Active?.UserEdit(Box.Text); };
            FormClosed += (s, e) => app.WindowClosed(this);
        }

        internal void ShowDoc(Document d)
        {
            updating = true;
            Text = (d == null ? "" : d.Name + " - ") + Application.AppName;
            Box.ReadOnly = d == null;
            string t = d?.Text ?? "";
            if (Box.Text != t) Box.Text = t;
            if (d != null) { d.StoredSel(out int s, out int e); Box.Select(s, e - s); }
            updating = false;
        }

        void Save()
        {
            var d = app.Active;
            if (d == null) return;
            try
            {
                if (d.Path != null) { d.Save(); return; }
                using (var dlg = new SaveFileDialog { FileName = d.FullName })
                    if (dlg.ShowDialog(this) == DialogResult.OK) d.SaveAs(dlg.FileName);
            }
            catch (Exception ex) { MessageBox.Show(this, ex.Message, Application.AppName); }
        }
    }
}
