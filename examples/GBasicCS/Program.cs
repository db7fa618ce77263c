using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using GBasicCS;
using Microsoft.Win32;

namespace GBasicCSExample
{
    /// <summary>
    /// Example of GBasicCS on a workstation of its own (the suite's registry folders point at a
    /// temporary folder and are restored at the end): traces, Luhn check, 2-of-5 barcode,
    /// dithering and GG7's folders. Usage: GBasicCSExample.exe [barcode digits]
    /// </summary>
    static class Program
    {
        const string General = @".Default\Software\IXNOREL\GENERAL";
        static readonly string[] Folders = { "G7Path", "GLocalPath", "GPath", "GCurrentPath", "GSharedPath" };

        static void Main(string[] args)
        {
            string root = Path.Combine(Path.GetTempPath(), "gbasiccs-example");
            Dictionary<string, object> saved = new Dictionary<string, object>();
            using (RegistryKey key = Registry.Users.CreateSubKey(General))
                foreach (string name in Folders)
                {
                    saved[name] = key.GetValue(name);
                    key.SetValue(name, Path.Combine(root, name));
                }
            try
            {
                Console.WriteLine("GG7: G7Path={0} GLocalPath={1} GPath={2} GCurrentPath={3} GSharedPath={4} ServicePack={5}",
                    GG7.GetG7Path(), GG7.GetGLocalPath(), GG7.GetGPath(), GG7.GetGCurrentPath(), GG7.GetGSharedPath(), GG7.GetServicePackFolder());

                // The "Databases Manager" source writes errors whatever the registry says; verbose lines only when its level is raised.
                GTrace trace = new GTrace(TraceSourceEnum.GMDB);
                trace.DeleteTraceFile();
                trace.Print(TraceLevel.Error, "an error line");
                trace.Print(TraceLevel.Verbose, "a verbose line");
                Console.WriteLine("Trace file {0}:", trace.TraceFilename);
                foreach (string line in File.ReadAllLines(trace.TraceFilename)) Console.WriteLine("  " + line);

                // A card number is its chip and serial followed by the Luhn check digit of both.
                foreach (string number in new[] { "12-3456782", "12-3457682" })
                {
                    string chip = number.Split('-')[0], serial = number.Split('-')[1];
                    int check = Tool.LuhnCheck(chip, serial.Substring(0, serial.Length - 1));
                    Console.WriteLine("Luhn: {0} is {1} (check digit {2})", number, check == serial[serial.Length - 1] - '0' ? "valid" : "invalid", check);
                }

                string digits = args.Length > 0 ? args[0] : "1234567";
                using (Bitmap barcode = Barcode.DrawBarcode2Of5Interleaved(digits, 10, 1, 3))
                {
                    Console.WriteLine("2-of-5 interleaved barcode of {0}: {1}x{2} pixels", digits, barcode.Width, barcode.Height);
                    Console.WriteLine("  " + string.Concat(Enumerable.Range(0, barcode.Width).Select(x => barcode.GetPixel(x, 0).GetBrightness() < 0.5f ? '#' : '.')));
                }

                using (Bitmap grey = new Bitmap(8, 8))
                {
                    for (int y = 0; y < 8; y++)
                        for (int x = 0; x < 8; x++)
                            grey.SetPixel(x, y, Color.FromArgb(x * 32, 128, 255 - y * 32));
                    BitmapDither.FloydSteinbergDither(grey, 1);
                    HashSet<string> colours = new HashSet<string>();
                    for (int y = 0; y < 8; y++)
                        for (int x = 0; x < 8; x++)
                            colours.Add(ColorTranslator.ToHtml(grey.GetPixel(x, y)));
                    Console.WriteLine("Colours of an 8x8 gradient dithered to 1 bit: {0}", string.Join(", ", colours.OrderBy(c => c)));
                }
            }
            finally
            {
                using (RegistryKey key = Registry.Users.CreateSubKey(General))
                    foreach (string name in Folders)
                        if (saved[name] == null) key.DeleteValue(name, false); else key.SetValue(name, saved[name]);
                if (Directory.Exists(root)) Directory.Delete(root, true);
            }
        }
    }
}
