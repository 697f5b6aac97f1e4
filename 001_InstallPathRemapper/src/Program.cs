/*
 * Copies a machine-wide install path into the current user's registry. InstallPath is read from
 * HKLM SOFTWARE\ACT\Install, first in the 64-bit view and then the 32-bit view, and the first
 * non-empty result is written as RemappedInstallPath under HKCU SOFTWARE\ACT; each step swallows
 * its own exceptions.
 */
using Microsoft.Win32;

namespace InstallPathRemapper
{
    class Program
    {
        static void Main(string[] args)
        {
            string installPath = string.Empty;

            try
            {
                RegistryKey rootKey64 = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64);
                // OpenSubKey gives null when the key is absent, so the check below skips the read.
                rootKey64 = rootKey64.OpenSubKey("SOFTWARE\\ACT\\Install");

                if (rootKey64 != null)
                {
                    // A missing value reads as empty, so the 32-bit view is tried.
                    installPath = rootKey64.GetValue("InstallPath", string.Empty).ToString();
                    rootKey64.Close();
                }
            }
            catch { }

            try
            {
                RegistryKey rootKey32 = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32);
                rootKey32 = rootKey32.OpenSubKey("SOFTWARE\\ACT\\Install");

                if (rootKey32 != null)
                {
                    // A value already found in the 64-bit view wins.
                    if (installPath == string.Empty)
                    {
                        installPath = rootKey32.GetValue("InstallPath", string.Empty).ToString();
                    }

                    rootKey32.Close();
                }
            }
            catch { }

            try
            {
                // If neither view gave a value, nothing is written and any existing user value is
                // kept.
                if (installPath != string.Empty)
                {
                    RegistryKey rootKey = RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, RegistryView.Registry32);
                    // CreateSubKey also opens an existing key, so repeated runs overwrite the same
                    // value.
                    RegistryKey registryKey = rootKey.CreateSubKey("SOFTWARE\\ACT");
                    registryKey.SetValue("RemappedInstallPath", installPath);
                    registryKey.Flush();
                    registryKey.Close();
                }
            }
            catch { }
        }
    }
}
