// Stand-in for the host SDK's Act.UI namespace (plug-in interface, application object and state).
// It does the real work on the in-memory database of Act.Framework.Database.XmlDatabase.
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Act.Framework;
using Act.Framework.Contacts;
using Act.Framework.Database;

namespace Act.UI
{
    /// <summary>Implemented by each plug-in the host loads from its PlugIns folder.</summary>
    public interface IPlugin
    {
        void OnLoad(ActApplication actApp);
        void OnUnLoad();
    }

    /// <summary>Called by a plug-in's command (toolbar button) with the command's text.</summary>
    public delegate void CommandHandler(string text);

    /// <summary>What the host shows: kept up to date by the host window.</summary>
    public class ApplicationState
    {
        public Contact CurrentContact { get; set; }
        public ContactList CurrentContactList { get; set; }
    }

    /// <summary>The running host as a plug-in sees it.</summary>
    public class ActApplication
    {
        /// <summary>Loads the database file and logs on as the file's user.</summary>
        public ActApplication(string databaseFile)
        {
            var db = XmlDatabase.Load(databaseFile);
            ActFramework = new ActFramework();
            ActFramework.LogOn(db.UserLogOn, db.Password, db.Host, db.Name);
        }

        public ActFramework ActFramework { get; }
        public ApplicationState ApplicationState { get; } = new ApplicationState();
        public Version Version => ActFramework.Store.Version;
        public string TemplatesFolder => ActFramework.Store.TemplatesFolder;

        /// <summary>The views' toolbars by name; filled by the host window.</summary>
        public Dictionary<string, ToolStrip> ToolBars { get; } = new Dictionary<string, ToolStrip>();
        /// <summary>The host window, brought to the front by Activate.</summary>
        public Form MainWindow { get; set; }

        public event EventHandler AfterLogon;
        public event EventHandler BeforeLogoff;
        public event EventHandler CurrentViewChanged;
        /// <summary>Raised by RefreshCurrentView; the host window re-reads its view.</summary>
        public event EventHandler RefreshRequested;

        public ToolStrip GetToolBar(string name) =>
            name != null && ToolBars.TryGetValue(name, out var bar) ? bar : null;

        public void RefreshCurrentView() => RefreshRequested?.Invoke(this, EventArgs.Empty);

        public void Activate()
        {
            if (MainWindow == null) return;
            MainWindow.Activate();
            MainWindow.BringToFront();
        }

        public void RaiseAfterLogon() => AfterLogon?.Invoke(this, EventArgs.Empty);
        public void RaiseBeforeLogoff() => BeforeLogoff?.Invoke(this, EventArgs.Empty);
        public void RaiseCurrentViewChanged() => CurrentViewChanged?.Invoke(this, EventArgs.Empty);
    }
}
