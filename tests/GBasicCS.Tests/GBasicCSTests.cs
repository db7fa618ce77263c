/*
 * Checks the shared GBasicCS helpers against a private temporary folder: registry-driven tracing
 * and path lookup, version parsing and ordering of update file names, the Luhn check digit and the
 * interleaved 2 of 5 barcode. Registry values are changed through RegValue, which puts each one
 * back when disposed, so nested using blocks restore them in reverse order. Each test gets its own
 * _root because xUnit creates the class anew for every test, and Dispose deletes that folder.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.Win32;
using GBasicCS;
using Xunit;

// The tests share the suite's registry settings, so they run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace GBasicCS.Tests
{
    public class GBasicCSTests : IDisposable
    {
        const string General = @".Default\Software\IXNOREL\GENERAL";
        /// <summary>
        /// A new GUID per instance keeps tests and leftover runs from sharing a folder; Dispose
        /// deletes it only if a test created it.
        /// </summary>
        readonly string _root = Path.Combine(Path.GetTempPath(), "GBasicCS.Tests." + Guid.NewGuid().ToString("N"));

        /// <summary>
        /// Sets a registry value under HKEY_USERS for the test, as setup does, and puts back the
        /// previous one afterwards.
        /// </summary>
        sealed class RegValue : IDisposable
        {
            readonly string _key, _name;
            readonly object _old;
            public RegValue(string key, string name, object value)
            {
                _key = key; _name = name;
                using (RegistryKey k = Registry.Users.CreateSubKey(key))
                {
                    // _old stays null when the value was absent, and Dispose then deletes the
                    // value instead of writing one back.
                    _old = k.GetValue(name);
                    // A null value removes the setting so a test can check behaviour without it;
                    // DeleteValue is told not to throw if the value is already absent.
                    if (value == null) k.DeleteValue(name, false); else k.SetValue(name, value);
                }
            }
            public void Dispose()
            {
                using (RegistryKey k = Registry.Users.CreateSubKey(_key))
                {
                    if (_old == null) k.DeleteValue(_name, false); else k.SetValue(_name, _old);
                }
            }
        }

        public void Dispose()
        {
            if (Directory.Exists(_root)) Directory.Delete(_root, true);
        }

        [Fact]
        public void Trace_WritesAtOrAboveRegistryLevel_UnderGLocalPathLog()
        {
            using (new RegValue(General, "GLocalPath", _root))
            using (new RegValue(@".Default\Software\IXNOREL\Trace\GInvoicing", "Level", (int)TraceLevel.Warning))
            {
                GTrace trace = new GTrace(TraceSourceEnum.GInvoicing);
                trace.Print(TraceLevel.Error, "first {0}", 1);
                trace.Print(TraceLevel.Warning, "second\r\nnext");
                // Info ranks below the Warning level set in the registry, so this line must not
                // reach the file, while the Error and Warning lines do.
                trace.Print(TraceLevel.Info, "skipped");

                string file = Path.Combine(Path.Combine(_root, "Log"), "GInvoicing.log");
                Assert.Equal(file, trace.TraceFilename);
                // Each entry ends with CRLF, so splitting leaves an empty last part: two entries,
                // one with a continuation line, give 4 parts.
                string[] lines = File.ReadAllText(file).Split(new[] { "\r\n" }, StringSplitOptions.None);
                Assert.Equal(4, lines.Length);
                Assert.Matches(@"^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3} E first 1$", lines[0]);
                Assert.EndsWith(" W second", lines[1]);
                // A continuation line is indented by the width of the prefix: a 10-character date,
                // a space, a 12-character time, a space, the level letter and a space make 26.
                Assert.Equal(new string(' ', 26) + "next", lines[2]);
                Assert.Equal("", lines[3]);
            }
        }

        [Fact]
        public void GG7_PathsFromRegistry_SharedPathAndServicePackFolder()
        {
            string shared = Path.Combine(_root, "Shared");
            using (new RegValue(General, "GPath", _root))
            using (new RegValue(General, "GCurrentPath", _root))
            using (new RegValue(General, "GSharedPath", _root))
            {
                Assert.Equal(_root, GG7.GetGPath());
                Assert.Equal(_root, GG7.GetGCurrentPath());
                Assert.Equal(_root, GG7.GetGSharedPath());

                // Setting the shared path changes what GetGSharedPath returns and moves the
                // service-pack folder with it, to Shared\ServicePack.
                GG7.SetGSharedPath(shared);
                Assert.Equal(shared, GG7.GetGSharedPath());
                Assert.Equal(Path.Combine(shared, "ServicePack"), GG7.GetServicePackFolder());
            }
        }

        [Fact]
        public void GG7_InstalledVersion_FromModelIniWithoutRegistryVersion()
        {
            string ini = Path.Combine(Path.Combine(_root, "ModelLocalIni"), "GDevice.ini");
            Directory.CreateDirectory(Path.GetDirectoryName(ini));
            // Only the Version of the second section counts, with the spaces around the equals
            // sign dropped; the 1.0.0 under [Other] must be ignored.
            File.WriteAllText(ini, "[Other]\r\nVersion=1.0.0\r\n[Ixnorel]\r\nVersion = 12.3.0\r\n");
            // With the Installation Version value removed, the installed version has to come from
            // the ini file under G7Path\ModelLocalIni.
            using (new RegValue(General, "G7Path", _root))
            using (new RegValue(@".Default\Software\IXNOREL\Installation", "Version", null))
            {
                Assert.Equal("12.3.0", GG7.GetInstalledVersion().ToString());
            }
        }

        [Fact]
        public void FlexVersion_FromUpdateNames_OrdersByServicePackThenLetter()
        {
            FlexVersion sp2 = FlexVersion.FromFilenameOrUri(@"c:\sp\Flexible-ServicePack-V12.3.0-SP2.exe");
            FlexVersion sp2a = FlexVersion.FromFilenameOrUri("https://host/V12.3.0/Update/Flexible-Patch-V12.3.0-SP2a.exe");
            FlexVersion sp10 = FlexVersion.FromFilenameOrUri("Flexible-ServicePack-V12.3.0-SP10.exe");

            Assert.Equal("12.3.0-SP2a", sp2a.ToString());
            Assert.Equal("12.3.0", sp2a.ToStringWithoutServicePack());
            Assert.Equal(2, sp2a.ServicePack);
            // SP2a sorts after SP2 because CompareTo counts the letter, while
            // CompareToWithoutServicePackLetter sees the two as equal.
            Assert.True(sp2a.CompareTo(sp2) > 0);
            Assert.Equal(0, sp2a.CompareToWithoutServicePackLetter(sp2));
            // SP10 is above SP2a, so the service pack is compared as a number; compared as text,
            // 10 would sort before 2.
            Assert.True(sp10.CompareTo(sp2a) > 0);
            // A name without a version throws rather than yielding a default version.
            Assert.Throws<FormatException>(() => FlexVersion.FromFilenameOrUri("Flexible-Setup.exe"));
        }

        [Fact]
        public void Luhn_AcceptsValidNumber_RejectsChangedDigit()
        {
            // 7992739871 has the check digit 3.
            Assert.Equal(3, Tool.LuhnCheck("79927", "39871"));
            // The overload taking an int and a ulong must agree with the string form.
            Assert.Equal(3, Tool.LuhnCheck(79927, 39871UL));
            // Changing the last digit from 1 to 2 must give another check digit.
            Assert.NotEqual(3, Tool.LuhnCheck("79927", "39872"));
        }

        [Fact]
        public void Barcode2Of5Interleaved_DrawsStartPairsAndStop()
        {
            using (Bitmap bmp = Barcode.DrawBarcode2Of5Interleaved("1234", 5, 1, 3))
            {
                StringBuilder row = new StringBuilder();
                for (int x = 0; x < bmp.Width; x++)
                {
                    // Row 2 lies inside the bars; a pixel whose red is below 128 counts as dark
                    // and is written as 1.
                    row.Append(bmp.GetPixel(x, 2).R < 128 ? '1' : '0');
                }
                // start nnnn | 1 (bars) with 2 (spaces) | 3 with 4 | stop wnn | white margin
                string expected = "1010" + "111" + "0" + "1" + "000" + "1" + "0" + "1" + "0" + "111" + "000"
                    + "111" + "0" + "111" + "0" + "1" + "000" + "1" + "0" + "1" + "000" + "111" + "0" + "1" + "0000";
                // In the expected row a narrow element is one pixel and a wide one three; digit 1
                // forms the bars as wide, narrow, narrow, narrow, wide, and digit 2 the spaces
                // between them as narrow, wide, narrow, narrow, wide.
                Assert.Equal(expected, row.ToString());
            }
        }
    }
}
