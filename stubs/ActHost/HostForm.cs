// Stand-in for the CRM host's main window: a contact detail view and a contact list view, each
// with a toolbar for plug-ins; it loads the plug-ins, keeps the application state and raises the
// host's events. Public members let tests drive it in-process without Application.Run.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Act.Framework.Contacts;
using Act.UI;
using Microsoft.Win32;

namespace ActHost
{
    public class HostForm : Form
    {
        public const string DetailView = "ContactDetailView", ListView = "ContactListView";

        readonly Panel detailPanel = new Panel { Dock = DockStyle.Fill };
        readonly Panel listPanel = new Panel { Dock = DockStyle.Fill, Visible = false };
        readonly DataGridView fieldGrid = Grid(), historyGrid = Grid();
        readonly Label contactLabel = new Label { Dock = DockStyle.Top, Height = 24 };
        readonly List<Contact> contacts;
        bool created, listShown, syncing, loggedOff;

        /// <summary>Loads the database and logs on as its user; plug-ins come with LoadPlugins.</summary>
        public HostForm(string databasePath)
        {
            App = new ActApplication(databasePath) { MainWindow = this };
            App.RefreshRequested += (s, e) => RefreshView();
            App.ToolBars["ContactDetailToolBar"] = DetailToolBar;
            App.ToolBars["ContactListToolBar"] = ListToolBar;
            contacts = App.ActFramework.Contacts.GetContacts(null).ToList();
            Text = "ActHost - " + App.ActFramework.CurrentDatabase;
            Width = 900;
            Height = 600;

            var viewBar = new ToolStrip { Dock = DockStyle.Top };
            viewBar.Items.Add("Kontaktdetail", null, (s, e) => ShowView(DetailView));
            viewBar.Items.Add("Kontaktliste", null, (s, e) => ShowView(ListView));
            var nav = new ToolStrip { Dock = DockStyle.Top };
            nav.Items.Add("<", null, (s, e) => Step(-1));
            nav.Items.Add(">", null, (s, e) => Step(1));
            historyGrid.Dock = DockStyle.Bottom;
            historyGrid.Height = 180;
            fieldGrid.Columns.Add("Field", "Feld");
            fieldGrid.Columns.Add("Value", "Wert");
            foreach (var c in new[] { "Datum", "Typ", "Betreff", "Anhang" }) historyGrid.Columns.Add(c, c);
            detailPanel.Controls.AddRange(new Control[] { fieldGrid, historyGrid, contactLabel, nav, DetailToolBar });

            var fields = App.ActFramework.Contacts.GetFieldDescriptors();
            foreach (var f in fields) ContactGrid.Columns.Add(f.Name, f.DisplayName);
            foreach (var c in contacts) ContactGrid.Rows[ContactGrid.Rows.Add(fields.Select(f => Format(f.GetValue(c))).ToArray())].Tag = c;
            ContactGrid.SelectionChanged += (s, e) => UpdateStateFromList();
            listPanel.Controls.AddRange(new Control[] { ContactGrid, ListToolBar });
            Controls.AddRange(new Control[] { detailPanel, listPanel, viewBar });

            App.ApplicationState.CurrentContact = contacts.FirstOrDefault();
            App.ApplicationState.CurrentContactList = new ContactList(contacts);
            RefreshView();
        }

        public ActApplication App { get; }
        public List<IPlugin> Plugins { get; } = new List<IPlugin>();
        public ToolStrip DetailToolBar { get; } = new ToolStrip { Dock = DockStyle.Top };
        public ToolStrip ListToolBar { get; } = new ToolStrip { Dock = DockStyle.Top };
        /// <summary>The list view's grid: one row per contact, the row's Tag is the Contact.</summary>
        public DataGridView ContactGrid { get; } = Grid();
        /// <summary>DetailView or ListView.</summary>
        public string CurrentView => listShown ? ListView : DetailView;

        /// <summary>The folder of ActHost.exe.</summary>
        public static string InstallFolder => Path.GetDirectoryName(typeof(HostForm).Assembly.Location);

        /// <summary>Writes InstallFolder as InstallPath under HKLM\SOFTWARE\ACT\Install.</summary>
        public static void RecordInstallPath()
        {
            using (var key = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\ACT\Install"))
                key.SetValue("InstallPath", InstallFolder);
        }

        /// <summary>Creates each public IPlugin type of the folder's *.dll files, then starts them as LoadPlugins(plugins) does.</summary>
        public void LoadPlugins(string folder)
        {
            var found = new List<IPlugin>();
            foreach (var dll in Directory.Exists(folder) ? Directory.GetFiles(folder, "*.dll") : new string[0])
            {
                Type[] types;
                try { types = Assembly.LoadFrom(dll).GetTypes(); }
                catch (ReflectionTypeLoadException ex) { types = ex.Types.Where(t => t != null).ToArray(); }
                catch (Exception) { continue; }
                found.AddRange(types.Where(t => t.IsPublic && !t.IsAbstract && typeof(IPlugin).IsAssignableFrom(t))
                    .Select(t => (IPlugin)Activator.CreateInstance(t)));
            }
            LoadPlugins(found.ToArray());
        }

        /// <summary>Calls OnLoad of each plug-in, then raises AfterLogon.</summary>
        public void LoadPlugins(params IPlugin[] plugins)
        {
            foreach (var p in plugins)
            {
                Plugins.Add(p);
                p.OnLoad(App);
            }
            App.RaiseAfterLogon();
        }

        /// <summary>Shows DetailView or ListView ("ContactDetail"/"ContactList" also do) and raises CurrentViewChanged.</summary>
        public void ShowView(string name)
        {
            bool list = name.StartsWith("ContactList", StringComparison.OrdinalIgnoreCase);
            if (!list && !name.StartsWith("ContactDetail", StringComparison.OrdinalIgnoreCase))
                throw new ArgumentException("Unknown view: " + name);
            syncing = true; // the grid may select rows itself when shown
            listPanel.Visible = list;
            detailPanel.Visible = !list;
            syncing = false;
            listShown = list;
            if (list) SyncGrid();
            RefreshView();
            App.RaiseCurrentViewChanged();
        }

        /// <summary>Selects these contacts in the list (the lookup; all contacts when none), the first one focused (the current contact).</summary>
        public void SelectContacts(params Contact[] selected)
        {
            var state = App.ApplicationState;
            if (selected.Length > 0) state.CurrentContact = contacts.First(c => c.ID == selected[0].ID);
            state.CurrentContactList = new ContactList(selected.Length > 0 ? contacts.Where(c => selected.Any(s => s.ID == c.ID)).ToList() : contacts);
            SyncGrid();
            RefreshView();
        }

        /// <summary>Makes the contact the current one and shows it in the detail view.</summary>
        public void ShowContact(Contact contact)
        {
            App.ApplicationState.CurrentContact = contact;
            RefreshView();
        }

        /// <summary>Re-reads the current contact's fields and histories from the database.</summary>
        public void RefreshView()
        {
            var contact = App.ApplicationState.CurrentContact;
            contactLabel.Text = contact?.FullName ?? "";
            fieldGrid.Rows.Clear();
            historyGrid.Rows.Clear();
            if (contact == null) return;
            foreach (var f in App.ActFramework.Contacts.GetFieldDescriptors())
                fieldGrid.Rows.Add(f.DisplayName, Format(f.GetValue(contact)));
            foreach (var h in App.ActFramework.Histories.GetHistories(contact))
                historyGrid.Rows.Add(h.StartTime.ToString("g"), h.Type.Name, h.Regarding, h.AttachmentFileName);
        }

        /// <summary>Raises BeforeLogoff, unloads the plug-ins and saves the database; once (closing the window calls it).</summary>
        public void LogOff()
        {
            if (loggedOff) return;
            loggedOff = true;
            App.RaiseBeforeLogoff();
            foreach (var p in Plugins) p.OnUnLoad();
            App.ActFramework.Store.Save();
            App.ActFramework.LogOff();
        }

        protected override void OnCreateControl()
        {
            base.OnCreateControl(); // Mono's grid selects its first row here
            created = true;
            SyncGrid();
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            App.RaiseCurrentViewChanged();
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            LogOff();
            base.OnFormClosed(e);
        }

        void Step(int step)
        {
            int i = contacts.FindIndex(c => c.ID == App.ApplicationState.CurrentContact?.ID) + step;
            if (i >= 0 && i < contacts.Count) ShowContact(contacts[i]);
        }

        void UpdateStateFromList()
        {
            if (!created || !listShown || syncing) return;
            var state = App.ApplicationState;
            if (ContactGrid.CurrentRow != null) state.CurrentContact = (Contact)ContactGrid.CurrentRow.Tag;
            var selected = ContactGrid.SelectedRows.Cast<DataGridViewRow>().OrderBy(r => r.Index).Select(r => (Contact)r.Tag).ToList();
            state.CurrentContactList = new ContactList(selected.Count > 0 ? selected : contacts);
        }

        /// <summary>Shows the application state in the list: focus on the current contact, selection = the lookup unless it is all contacts.</summary>
        void SyncGrid()
        {
            if (!created) return; // done in OnCreateControl
            var state = App.ApplicationState;
            var rows = ContactGrid.Rows.Cast<DataGridViewRow>().ToList();
            syncing = true;
            var current = rows.FirstOrDefault(r => ((Contact)r.Tag).ID == state.CurrentContact?.ID);
            if (rows.Count > 0) ContactGrid.CurrentCell = rows[0].Cells[0]; // else Mono may hide the first rows
            if (current != null) ContactGrid.CurrentCell = current.Cells[0];
            ContactGrid.ClearSelection();
            if (state.CurrentContactList.Count < contacts.Count)
                foreach (var r in rows.Where(r => state.CurrentContactList.Any(c => c.ID == ((Contact)r.Tag).ID))) r.Selected = true;
            syncing = false;
        }

        static string Format(object value) => value is DateTime d ? d.ToShortDateString() : Convert.ToString(value);

        static DataGridView Grid() => new DataGridView
        {
            Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, AllowUserToDeleteRows = false,
            SelectionMode = DataGridViewSelectionMode.FullRowSelect, RowHeadersVisible = false,
            AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
            TabStop = false, // focus on Show would make Mono select the current row
        };
    }
}
