/*
 * Runs the built program's entry point in-process against the real registry, using the 64-bit view
 * of both hives, and checks that it copies the machine's InstallPath into the current user's
 * RemappedInstallPath. xUnit creates a new instance of the class for each test, so the constructor
 * saves both values and clears the user one before every test, and Dispose writes the saved values
 * back afterwards. Each test sets or removes the machine value, runs the program, then reads the
 * user value. Write with a null value deletes that value.
 */
using System;
using System.Reflection;
using Microsoft.Win32;
using Xunit;

namespace InstallPathRemapper.Tests
{
    /// <summary>
    /// Runs the program as built against the machine's registry (file-backed under Mono) and puts
    /// back the values it found.
    /// </summary>
    public class ProgramTests : IDisposable
    {
        const string InstallKey = "SOFTWARE\\ACT\\Install";
        const string UserKey = "SOFTWARE\\ACT";
        readonly object savedInstallPath;
        readonly object savedRemapped;

        public ProgramTests()
        {
            savedInstallPath = Read(RegistryHive.LocalMachine, InstallKey, "InstallPath");
            savedRemapped = Read(RegistryHive.CurrentUser, UserKey, "RemappedInstallPath");
            // Without this, a RemappedInstallPath left over from an earlier run would make the
            // no-install-path test fail. It could also let the copy test pass without the program
            // writing anything.
            Write(RegistryHive.CurrentUser, UserKey, "RemappedInstallPath", null);
        }

        public void Dispose()
        {
            // A value that was absent was saved as null, and Write turns null into a delete, so
            // each value ends up as it was found, present or absent.
            Write(RegistryHive.LocalMachine, InstallKey, "InstallPath", savedInstallPath);
            Write(RegistryHive.CurrentUser, UserKey, "RemappedInstallPath", savedRemapped);
        }

        static object Read(RegistryHive hive, string path, string name)
        {
            // OpenSubKey returns null for a missing key, so a missing key and a missing value both
            // read as null; the using statement accepts a null key.
            using (var key = RegistryKey.OpenBaseKey(hive, RegistryView.Registry64).OpenSubKey(path))
                return key?.GetValue(name);
        }

        static void Write(RegistryHive hive, string path, string name, object value)
        {
            // CreateSubKey opens the key or creates the whole path, so writes work even where
            // these keys never existed; DeleteValue with false does not throw when the value is
            // already gone.
            using (var key = RegistryKey.OpenBaseKey(hive, RegistryView.Registry64).CreateSubKey(path))
            {
                if (value == null)
                    key.DeleteValue(name, false);
                else
                    key.SetValue(name, value);
            }
        }

        static void RunProgram()
        {
            // The one invocation argument is an empty string array, which becomes the entry
            // point's args.
            Assembly.LoadFrom("InstallPathRemapper.exe").EntryPoint.Invoke(null, new object[] { new string[0] });
        }

        [Fact]
        public void CopiesTheMachineInstallPathToTheUser()
        {
            Write(RegistryHive.LocalMachine, InstallKey, "InstallPath", "/opt/act/host");

            RunProgram();

            Assert.Equal("/opt/act/host", Read(RegistryHive.CurrentUser, UserKey, "RemappedInstallPath"));
        }

        [Fact]
        public void WritesNothingWithoutAMachineInstallPath()
        {
            Write(RegistryHive.LocalMachine, InstallKey, "InstallPath", null);

            RunProgram();

            Assert.Null(Read(RegistryHive.CurrentUser, UserKey, "RemappedInstallPath"));
        }
    }
}
