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
            HostForm.RecordInstallPath();
            var form = new HostForm(args[0]);
            form.LoadPlugins(Path.Combine(HostForm.InstallFolder, "PlugIns"));
            Application.Run(form);
            return 0;
        }
    }
}
