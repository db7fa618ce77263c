/*
 * Runs the update checker's version search and install preparation on a workstation built in a
 * temporary folder. The constructor points four registry path values at subfolders of _root, sets
 * the installed version, creates the empty service-pack folder and gives Program its trace;
 * Dispose restores every registry value changed and deletes the folder. Program's private static
 * members are reached by reflection through Field and Call, so tests can set its state and run its
 * steps in turn. Packs drops small update files whose names carry the versions into the
 * service-pack folder, and Versions turns a search result into a comparable string.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Reflection;
using GBasicCS;
using GUICheckUpdate;
using GUIUpdate;
using Microsoft.Win32;
using Xunit;

// The tests share the suite's registry settings, so they run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace GUICheckUpdate.Tests
{
    /// <summary>
    /// A workstation of its own (registry folders and installed version 12.3.0-SP2, restored at the end)
    /// with an empty service-pack folder; Program's trace is set as Main sets it.
    /// </summary>
    public class UpdateTests : IDisposable
    {
        private const string Ixnorel = @".Default\Software\IXNOREL\";
        private readonly string _root = Path.Combine(Path.GetTempPath(), "GUICheckUpdate.Tests." + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Keyed "key|name" to the value before the test changed it; null means the value did not
        /// exist.
        /// </summary>
        private readonly Dictionary<string, object> _saved = new Dictionary<string, object>();
        private readonly Type _program = typeof(FlexUpdate).Assembly.GetType("GUICheckUpdate.Program");
        private readonly FlexVersion _installed;

        public UpdateTests()
        {
            foreach (string name in new[] { "G7Path", "GPath", "GLocalPath", "GSharedPath" })
                Set("GENERAL", name, Path.Combine(_root, name));
            Set("Installation", "Version", "12.3.0-SP2");
            // GetServicePackFolder is read only after the path values are set, so the folder lands
            // under _root.
            Directory.CreateDirectory(GG7.GetServicePackFolder());
            Field("Trace", new GTrace(TraceSourceEnum.GuiCheckUpdate));
            _installed = GG7.GetInstalledVersion();
        }

        public void Dispose()
        {
            // A saved null deletes the value again; anything else is written back under the key
            // and name split out of the dictionary key.
            foreach (KeyValuePair<string, object> v in _saved)
                using (RegistryKey key = Registry.Users.CreateSubKey(Ixnorel + v.Key.Split('|')[0]))
                    if (v.Value == null) key.DeleteValue(v.Key.Split('|')[1], false); else key.SetValue(v.Key.Split('|')[1], v.Value);
            Directory.Delete(_root, true);
        }

        private void Set(string key, string name, string value)
        {
            using (RegistryKey k = Registry.Users.CreateSubKey(Ixnorel + key))
            {
                // Only the first change is saved, so a test that sets the same value twice still
                // gets the original back at the end.
                if (!_saved.ContainsKey(key + "|" + name)) _saved[key + "|" + name] = k.GetValue(name);
                k.SetValue(name, value);
            }
        }

        private object Field(string name, object value)
        {
            FieldInfo f = _program.GetField(name, BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic);
            f.SetValue(null, value);
            return value;
        }

        private object Call(string name)
        {
            BindingFlags all = BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic;
            MethodInfo m = _program.GetMethod(name, all);
            // With no method of that name the member is read as a static property, such as
            // LatestServicePack or NewServicePackAvailable.
            return m != null ? m.Invoke(null, null) : _program.GetProperty(name, all).GetValue(null);
        }

        private string Packs(params string[] versions)
        {
            foreach (string v in versions)
                File.WriteAllText(Path.Combine(GG7.GetServicePackFolder(), "Flexible-" + v + ".exe"), v);
            return GG7.GetServicePackFolder();
        }

        private static string Versions(FlexUpdate[] updates)
        {
            // A null result, which FindUpdates gives when nothing is newer, becomes an empty
            // string.
            return updates == null ? "" : string.Join(" ", updates.Select(u => u.Version.ToString()));
        }

        [Fact]
        public void CountMonoInstances_ProcessesEndingMeanwhile_PassedOver()
        {
            MethodInfo count = _program.GetMethod("CountMonoInstances", BindingFlags.Static | BindingFlags.NonPublic);
            // The shell starts and ends 2000 short processes while CountMonoInstances runs over
            // and over; the test passes as long as no call throws for a process that ended while
            // being looked at.
            using (Process shell = Process.Start(new ProcessStartInfo("sh", "-c \"for i in $(seq 2000); do /bin/true; done\"") { UseShellExecute = false }))
                while (!shell.HasExited)
                    count.Invoke(null, new object[] { "xunit.console.exe" });
        }

        [Fact]
        public void FindUpdates_ServicePackThenPatchesThenHotfix_StopsAtGap()
        {
            string folder = Packs("ServicePack-V12.3.0-SP1", "ServicePack-V12.3.0-SP3", "Patch-V12.3.0-SP3a", "Patch-V12.3.0-SP3b",
                "Patch-V12.3.0-SP4a", "HotFix-V12.3.0-SP4b", "ServicePack-V12.4.0-SP1");
            // From 12.3.0-SP2, SP1 is older and 12.4.0 another release, so both are dropped; of
            // SP3's patches only the later SP3b is listed, and SP4's patch and hotfix follow
            // though SP4 has no service-pack file.
            Assert.Equal("12.3.0-SP3 12.3.0-SP3b 12.3.0-SP4a 12.3.0-SP4b", Versions(FlexUpdate.FindUpdates(folder, _installed)));

            Packs("Patch-V12.3.0-SP6a");
            // Adding SP6a, with nothing for SP5, leaves only the service pack SP3 in the result.
            Assert.Equal("12.3.0-SP3", Versions(FlexUpdate.FindUpdates(folder, _installed)));
        }

        [Fact]
        public void FindUpdates_InstalledProductTag_PacksOfTheStandardProductIgnored()
        {
            Packs("ServicePack-V12.3.0-SP3");
            Set("Installation", "Version", "12.3.0-SP2-ACME");
            Field("ServicePacks", null);
            // CurrentVersion must carry the product tag before FindUpdates runs, which then offers
            // no pack of the untagged 12.3.0 release.
            Field("CurrentVersion", GG7.GetInstalledVersion());

            Call("FindUpdates");

            Assert.Null(Call("LatestServicePack"));
            Assert.False((bool)Call("NewServicePackAvailable"));
        }

        [Fact]
        public void FindLatestUpdate_HighestOfTheRelease_NullWithoutFolder()
        {
            string folder = Packs("ServicePack-V12.3.0-SP3", "Patch-V12.3.0-SP3a", "HotFix-V12.3.0-SP3b", "ServicePack-V12.4.0-SP4");
            // 12.4.0-SP4 is higher but belongs to another release, so the hotfix SP3b is the
            // latest.
            Assert.Equal("12.3.0-SP3b", FlexUpdate.FindLatestUpdate(folder, _installed).ToString());
            // A folder that does not exist gives null, not an exception.
            Assert.Null(FlexUpdate.FindLatestUpdate(Path.Combine(_root, "none"), _installed));
        }

        [Fact]
        public void FindUpdatesFromHttp_ListingOfPythonServer_SameAsFolder()
        {
            string folder = Packs("ServicePack-V12.3.0-SP3", "Patch-V12.3.0-SP3a", "Patch-V12.3.0-SP4a", "HotFix-V12.3.0-SP4b");
            TcpListener free = new TcpListener(System.Net.IPAddress.Loopback, 0);
            free.Start();
            int port = ((System.Net.IPEndPoint)free.LocalEndpoint).Port;
            // Port 0 lets the system pick a free port; the listener is stopped so the Python
            // server can bind it.
            free.Stop();
            using (Process server = Process.Start(new ProcessStartInfo("python3", "-m http.server " + port + " --bind 127.0.0.1 --directory \"" + folder + "\"") { UseShellExecute = false, RedirectStandardError = true }))
            {
                try
                {
                    FlexUpdate[] fromHttp = null;
                    // Up to 50 tries 200 ms apart, about 10 seconds, while the server starts; a
                    // refused connection surfaces as WebException.
                    for (int i = 0; i < 50 && fromHttp == null; i++)
                    {
                        try { fromHttp = FlexUpdate.FindUpdatesFromHttp("http://127.0.0.1:" + port, _installed); }
                        catch (System.Net.WebException) { System.Threading.Thread.Sleep(200); }
                    }
                    Assert.Equal(Versions(FlexUpdate.FindUpdates(folder, _installed)), Versions(fromHttp));
                    // Paths found over HTTP are URLs made from the base address and the file names
                    // of the listing.
                    Assert.StartsWith("http://127.0.0.1:" + port + "/Flexible-ServicePack-V12.3.0-SP3.exe", fromHttp[0].Path);
                }
                finally
                {
                    // Killed in finally so a failed assertion does not leave the server running on
                    // the port.
                    server.Kill();
                }
            }
        }

        [Fact]
        public void UpToDate_NothingOffered_DownloadOntoPackInFolderGoesOn()
        {
            string folder = Packs("ServicePack-V12.3.0-SP3", "Patch-V12.3.0-SP3b", "HotFix-V12.3.0-SP3c");
            FlexUpdate[] all = FlexUpdate.FindUpdates(folder, _installed);
            // Nothing is newer than the last hotfix, and the result is null rather than an empty
            // array.
            Assert.Null(FlexUpdate.FindUpdates(folder, all[2].Version));

            Field("CurrentVersion", _installed);
            Assert.True((bool)Call("InitUI"));
            // Downloading updates that already sit in the service-pack folder succeeds, and the
            // folder still holds the same 3 files.
            Assert.True((bool)_program.GetMethod("DownloadUpdates").Invoke(null, new object[] { null, all, false }));
            Assert.Equal(3, Directory.GetFiles(folder).Length);
        }

        [Fact]
        public void FromFilenameOrUri_RefusesBadName_FindUpdatesPassesOverIt()
        {
            Assert.Throws<FormatException>(() => FlexVersion.FromFilenameOrUri("Flexible-ServicePack-V12.3.0_SP4.exe"));
            string folder = Packs("ServicePack-V12.3.0_SP4", "ServicePack-V12.3.0-SP3");
            // The underscore name is passed over, not fatal, and SP3 is still found.
            Assert.Equal("12.3.0-SP3", Versions(FlexUpdate.FindUpdates(folder, _installed)));
        }

        [Fact]
        public void LaunchInstall_WritesUpdateXml_ThatUpdateParamReadsBack()
        {
            Packs("ServicePack-V12.3.0-SP1", "ServicePack-V12.3.0-SP3", "Patch-V12.3.0-SP3a");
            Field("CurrentVersion", _installed);
            Assert.True((bool)Call("InitUI"));
            // FindUpdates runs first so Program's state holds the found updates when LaunchInstall
            // writes update.xml.
            Call("FindUpdates");

            Call("LaunchInstall");

            string local = Path.Combine(_root, "GLocalPath", "G7Update");
            UpdateParam param = UpdateParam.Get(Path.Combine(local, "update.xml"));
            // SP1 is below the installed SP2 and left out; the other two packs are listed in
            // version order, as copies in G7Update under GLocalPath.
            Assert.Equal(new[] { "Flexible-ServicePack-V12.3.0-SP3.exe", "Flexible-Patch-V12.3.0-SP3a.exe" }.Select(f => Path.Combine(local, f)), param.ServicePacks);
            Assert.All(param.ServicePacks, p => Assert.True(File.Exists(p)));
            // The done message ends with the highest version installed, SP3a.
            Assert.EndsWith(" 12.3.0-SP3a", param.MsgUpdateDone);
            // The installer (stand-in) started by LaunchInstall ends before the folder is removed.
            for (int i = 0; i < 100 && !File.Exists(Path.Combine(local, "GuiUpdate.log")); i++) System.Threading.Thread.Sleep(100);
        }
    }
}
