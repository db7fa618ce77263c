using System;
using System.IO;
using Microsoft.Win32;

namespace GBasicCS
{
    /// <summary>
    /// The suite's folders and setup settings, kept per machine in the registry under
    /// HKEY_USERS\.Default\Software\IXNOREL (the key that G7Version and GTrace use):
    /// GENERAL holds G7Path (program), GLocalPath (local data), GPath, GCurrentPath and
    /// GSharedPath; Installation holds Version, SetupType and NewCashDesk.
    /// A value that is not set reads as null.
    /// </summary>
    public static class GG7
    {
        private const string RegKeyIxnorelMain = ".Default\\Software\\IXNOREL";
        private const string RegKeyIxnorelGeneral = RegKeyIxnorelMain + "\\GENERAL";
        private const string RegKeyIxnorelInstallation = RegKeyIxnorelMain + "\\Installation";

        public static string GetG7Path() { return ReadString(RegKeyIxnorelGeneral, "G7Path"); }
        public static string GetGLocalPath() { return ReadString(RegKeyIxnorelGeneral, "GLocalPath"); }
        public static string GetGPath() { return ReadString(RegKeyIxnorelGeneral, "GPath"); }
        public static string GetGCurrentPath() { return ReadString(RegKeyIxnorelGeneral, "GCurrentPath"); }
        public static string GetGSharedPath() { return ReadString(RegKeyIxnorelGeneral, "GSharedPath"); }

        /// <summary>
        /// The setters throw when the registry cannot be written; callers report the error.
        /// </summary>
        public static void SetGPath(string path) { WriteString(RegKeyIxnorelGeneral, "GPath", path); }
        public static void SetGCurrentPath(string path) { WriteString(RegKeyIxnorelGeneral, "GCurrentPath", path); }
        public static void SetGSharedPath(string path) { WriteString(RegKeyIxnorelGeneral, "GSharedPath", path); }

        /// <summary>
        /// Service packs, hotfixes and patches are shared by every cash desk from the ServicePack
        /// folder of the shared path.
        /// </summary>
        public static string GetServicePackFolder()
        {
            return Path.Combine(GetGSharedPath() ?? String.Empty, "ServicePack");
        }

        /// <summary>
        /// True on the central installation (SetupType "Central"), the one that fetches updates
        /// from Torvozo for the others.
        /// </summary>
        public static bool IsSetupTypeCentral()
        {
            return "Central".Equals(ReadString(RegKeyIxnorelInstallation, "SetupType"), StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// True when this machine runs the new cash desk (Installation\NewCashDesk not 0).
        /// </summary>
        public static bool IsNewCashDesk()
        {
            int value;
            return Int32.TryParse(ReadString(RegKeyIxnorelInstallation, "NewCashDesk"), out value) && value != 0;
        }

        /// <summary>
        /// The installed version with its service pack (Installation\Version, e.g. "12.3.0-SP2a").
        /// Without it, the version of the installed models (G7Path\ModelLocalIni\GDevice.ini,
        /// [Ixnorel] Version) that G7Version converts the local data to.
        /// </summary>
        public static FlexVersion GetInstalledVersion()
        {
            string version = ReadString(RegKeyIxnorelInstallation, "Version");
            if (String.IsNullOrEmpty(version))
            {
                version = ReadIniVersion(Path.Combine(Path.Combine(GetG7Path() ?? String.Empty, "ModelLocalIni"), "GDevice.ini"));
            }
            return FlexVersion.Parse(version);
        }

        private static string ReadIniVersion(string filename)
        {
            bool inSection = false;
            foreach (string line in File.ReadAllLines(filename))
            {
                string l = line.Trim();
                if (l.StartsWith("["))
                {
                    inSection = l.Equals("[Ixnorel]", StringComparison.OrdinalIgnoreCase);
                }
                else if (inSection && l.StartsWith("Version", StringComparison.OrdinalIgnoreCase) && l.Substring(7).TrimStart().StartsWith("="))
                {
                    return l.Substring(l.IndexOf('=') + 1).Trim();
                }
            }
            return null;
        }

        private static string ReadString(string keyName, string valueName)
        {
            using (RegistryKey key = Registry.Users.OpenSubKey(keyName, false))
            {
                object value = key == null ? null : key.GetValue(valueName);
                return value == null ? null : value.ToString();
            }
        }

        private static void WriteString(string keyName, string valueName, string value)
        {
            using (RegistryKey key = Registry.Users.CreateSubKey(keyName))
            {
                key.SetValue(valueName, value);
            }
        }
    }
}
