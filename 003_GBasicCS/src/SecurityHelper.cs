using System.IO;
using System.Security.AccessControl;
using System.Security.Principal;
using Microsoft.Win32;

namespace GBasicCS
{
    /// <summary>
    /// Gives the Everyone group full control on a folder or a registry key, so that every user of
    /// the machine can write the suite's data and settings. Uses the Windows access-control
    /// lists; where the platform has none (Mono on Linux) nothing is changed and the request is
    /// recorded in the Administration trace (GLocalPath\Log\GAdmin.log).
    /// </summary>
    public static class SecurityHelper
    {
        private static readonly SecurityIdentifier Everyone = new SecurityIdentifier(WellKnownSidType.WorldSid, null);

        /// <summary>
        /// True (and the request recorded) where there are no Windows access-control lists.
        /// </summary>
        internal static bool RecordedOnly(string request)
        {
            if (Path.DirectorySeparatorChar == '\\') return false;
            GTrace.GetTrace(TraceSourceEnum.GAdmin, false).Print(TraceLevel.Info, "Not done on this system (Windows only): " + request);
            return true;
        }

        /// <summary>
        /// The rule is inherited by the subfolders and files.
        /// </summary>
        public static void SetFolderFullControlForEveryone(string path)
        {
            if (RecordedOnly("full control for Everyone on folder " + path)) return;
            DirectoryInfo folder = new DirectoryInfo(path);
            DirectorySecurity security = folder.GetAccessControl();
            security.AddAccessRule(new FileSystemAccessRule(Everyone, FileSystemRights.FullControl,
                InheritanceFlags.ContainerInherit | InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow));
            folder.SetAccessControl(security);
        }

        /// <summary>
        /// The key must be open for writing; the rule is inherited by its subkeys.
        /// </summary>
        public static void SetRegistryFullControl(RegistryKey key)
        {
            if (RecordedOnly("full control for Everyone on registry key " + (key == null ? "(none)" : key.Name))) return;
            RegistrySecurity security = key.GetAccessControl();
            security.AddAccessRule(new RegistryAccessRule(Everyone, RegistryRights.FullControl,
                InheritanceFlags.ContainerInherit, PropagationFlags.None, AccessControlType.Allow));
            key.SetAccessControl(security);
        }
    }
}
