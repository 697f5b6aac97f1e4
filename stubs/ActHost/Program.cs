// Stand-in for the CRM host program's start: ActHost.exe <database.xml>.
using System;
using System.IO;
using System.Windows.Forms;

namespace ActHost
{
    static class Program
    {
        [STAThread]
        static int Main(string[] args)
        {
            if (args.Length != 1)
            {
                Console.Error.WriteLine("usage: ActHost.exe <database.xml>");
                return 1;
            }
            // As a host does, an error that a plug-in lets escape is shown, and the host goes on.
            Application.ThreadException += (sender, e) => MessageBox.Show(e.Exception.Message, "ActHost");
            HostForm.RecordInstallPath();
            var form = new HostForm(args[0]);
            form.LoadPlugins(Path.Combine(HostForm.InstallFolder, "PlugIns"));
            Application.Run(form);
            return 0;
        }
    }
}
