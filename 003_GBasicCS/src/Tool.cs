using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using System.Security.Principal;
using System.Drawing;
using System.Runtime.InteropServices;
using Microsoft.Win32;

namespace GBasicCS
{
    /// <summary>
    /// Some tools can be use in this program.
    /// </summary>
    public static partial class Tool
    {
        /// <summary>
        /// The predefined handle value for HKEY_LOCAL_MACHINE, for use with the native registry
        /// calls.
        /// </summary>
        static UIntPtr HKEY_LOCAL_MACHINE = (UIntPtr)0x80000002;
        const int KEY_READ = 0x20019;

        // advapi32's RegQueryValueExW/RegOpenKeyEx/RegCloseKey, done with Microsoft.Win32.Registry:
        // a key handle is a GCHandle of the open RegistryKey.
        static int RegQueryValueEx(
                UIntPtr hKey,
                string lpValueName,
                int lpReserved,
                out uint lpType,
                System.Text.StringBuilder lpData,
                ref uint lpcbData)
        {
            object value = ((RegistryKey)GCHandle.FromIntPtr(new IntPtr((long)hKey.ToUInt64())).Target).GetValue(lpValueName);
            lpType = 1; // REG_SZ
            if (value == null) return 2; // ERROR_FILE_NOT_FOUND
            lpData.Append(value);
            return 0;
        }

        static int RegOpenKeyEx(
                UIntPtr hKey,
                string subKey,
                int lpReserved,
                int samDesired,
                out UIntPtr hkResult)
        {
            RegistryKey key = RegistryKey.OpenBaseKey((RegistryHive)(int)hKey.ToUInt32(), RegistryView.Default).OpenSubKey(subKey);
            hkResult = key == null ? UIntPtr.Zero : new UIntPtr((ulong)GCHandle.ToIntPtr(GCHandle.Alloc(key)).ToInt64());
            return key == null ? 2 : 0;
        }

        static int RegCloseKey(
                UIntPtr hKey)
        {
            GCHandle handle = GCHandle.FromIntPtr(new IntPtr((long)hKey.ToUInt64()));
            ((RegistryKey)handle.Target).Close();
            handle.Free();
            return 0;
        }

        static string ReadRegKey(UIntPtr rootKey, string keyPath, string valueName)
        {
            try
            {
                UIntPtr lhKey;

                if (RegOpenKeyEx(rootKey, keyPath, 0, KEY_READ, out lhKey) != 0)
                {
                    return null;
                }
                // The API receives the buffer size in bytes and overwrites it with the number of
                // bytes written.
                uint length = 1024;
                uint dwType;
                string result = null;
                StringBuilder pValueBuilder = new StringBuilder((int)(length / 2));

                if (RegQueryValueEx(lhKey, valueName, 0, out dwType, pValueBuilder, ref length) == 0)
                {
                    result = pValueBuilder.ToString();
                }
                // The handle opened above is closed on both the success and the failure path of
                // the query.
                RegCloseKey(lhKey);

                return result;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Check the Required RomId with the Luhn (mod 10) formula.
        /// </summary>
        /// <param name="chipID">The first 24 bits of RomId to check the serialNumber.</param>
        /// <param name="serialNumber">The last 48 bits of RomId </param>
        /// <returns>Check code</returns>
        public static int LuhnCheck(int chipID, ulong serialNumber)
        {
            return LuhnCheck(chipID.ToString(), serialNumber.ToString());
        }

        /// <summary>
        /// Check the Required RomId with the Luhn (mod 10) formula.
        /// </summary>
        /// <param name="chipID">The first 24 bits of RomId to check the serialNumber.</param>
        /// <param name="serialNumber">The last 48 bits of RomId </param>
        /// <returns>Check code</returns>
        public static int LuhnCheck(string chipID, string serialNumber)
        {
            // An empty serial yields check digit 0 without computing anything.
            if (string.IsNullOrEmpty(serialNumber)) return 0;
            
            // Leading zeros are removed from each part before joining them. Example: chip "12" and
            // serial "0034" give "1234".
            string serialNo = chipID.TrimStart('0') + serialNumber.TrimStart('0');

            int sum = 0;
            for (int i = 1; i <= serialNo.Length; i++)
            {
                // A non-digit character makes int.Parse throw.
                int n = int.Parse(serialNo.Substring(serialNo.Length - i, 1));
                // Doubling starts at the rightmost digit, because the result is a check digit to
                // be appended. Example "1234": 8+3+4+1 = 16, giving check digit 4.
                if (i % 2 == 1)
                {
                    n *= 2;
                    sum += (n / 10) + (n % 10);
                }
                else
                {
                    sum += n;
                }
            }
            sum %= 10;
            // This maps the sum to a digit from 0 to 9, so that appending it makes the total a
            // multiple of 10.
            sum = (sum == 0) ? 0 : 10 - sum;
            return sum;
        }

        /// <summary>
        /// Determines whether the current user is administrator.
        /// </summary>
        /// <returns>
        /// <c>true</c> if the current user is administrator; otherwise, <c>false</c>.
        /// </returns>
        public static bool IsUserAdministrator()
        {
            try
            {
                //get the currently logged in user
                WindowsIdentity user = WindowsIdentity.GetCurrent();
                WindowsPrincipal principle = new WindowsPrincipal(user);
                // Any failure while reading the identity is reported as not an administrator.
                return principle.IsInRole(WindowsBuiltInRole.Administrator);
            }
            catch (Exception)
            {
                //Lets assume they are not an admin.
                return false;
            }
        }

        /// <summary>
        /// Trims the bitmap.
        /// </summary>
        /// <param name="image">The image to trim.</param>
        /// <param name="left">The left.</param>
        /// <param name="right">The right.</param>
        /// <param name="top">The top.</param>
        /// <param name="bottom">The bottom.</param>
        /// <returns>The trimed image.</returns>
        public static Bitmap TrimBitmap(Image image, int left, int right, int top, int bottom)
        {
            // The arguments are margins removed from each side. Example: a 100x50 image with
            // margins 10, 20, 5, 5 gives a 70x40 crop starting at (10,5).
            Rectangle cropRect = new Rectangle(left, top, image.Width - left-right, image.Height - top-bottom);

            Bitmap target;
            using (Graphics gr = Graphics.FromImage(target = new Bitmap(cropRect.Size.Width, cropRect.Size.Height)))
            {
                gr.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
                // Copies the crop region to the origin of the new bitmap.
                gr.DrawImage(image, 0, 0, cropRect, GraphicsUnit.Pixel);
            }
            return target;
        }

        /// <summary>
        /// Create a Bitmap from a file.
        /// </summary>
        /// <param name="path">The image file path.</param>
        /// <returns>A Bitmap.</returns>
        public static Bitmap BitmapFromFile(string path)
        {
            // The file stream is closed when the method returns.
            using (FileStream stream = new FileStream(path, FileMode.Open, FileAccess.Read))
            {
                using (Bitmap loaded = new Bitmap(stream))
                {
                    return new Bitmap(loaded);
                }
            }
        }

        /// <summary>
        /// Convert a bmp file in a byte array into a Bitmap.
        /// </summary>
        /// <param name="bmpdata">byte[] from a bmp file.</param>
        /// <returns>A Bitmap</returns>
        /// <exception cref="Exception">parm bmpdata contain no bmp file header.</exception>
        public static Bitmap BitmapFromByteArray(byte[] bmpdata)
        {
            if (bmpdata == null || bmpdata.Length == 0) return null;
            using (MemoryStream inBmp = new MemoryStream(bmpdata))
            {
                // The bitmap is copied so that the result no longer reads from the MemoryStream,
                // which is disposed on return.
                return new Bitmap(new Bitmap(inBmp));
            }
        }

        /// <summary>
        /// Gets the serial ports name of the system.
        /// </summary>
        /// <returns>String array of name of the serial ports.</returns>
        public static string[] GetSerialPortNames()
        {
            const string subkey = @"HARDWARE\DEVICEMAP\SERIALCOMM";
            RegistryKey rk = Registry.LocalMachine.OpenSubKey(subkey);
            if (rk == null)
            {
                return new string[0];
            }
            List<string> serialPortNames = new List<string>();
            foreach (string sValueName in rk.GetValueNames())
            {
                // The value names are device names. The port name is the value data, which is read
                // through the native call.
                string sPortName = ReadRegKey(HKEY_LOCAL_MACHINE, subkey, sValueName);
                int dummyInt;
                // Only "COM" followed by an integer is kept, so ComparePortName can always parse
                // the text after the prefix.
                if (!string.IsNullOrEmpty(sPortName)
                    && sPortName.StartsWith("COM", StringComparison.OrdinalIgnoreCase)
                    && int.TryParse(sPortName.Substring(3), out dummyInt))
                {
                    serialPortNames.Add(sPortName);
                }
            }
            string[] sPortNames = serialPortNames.ToArray();
            Array.Sort(sPortNames, new ComparePortName());
            return sPortNames;
        }

        /// <summary>
        /// Gets the parallel ports name of the system.
        /// </summary>
        /// <returns>String array of name of the parallel ports.</returns>
        public static string[] GetParallelPortNames()
        {
            using (RegistryKey rk = Registry.LocalMachine.OpenSubKey(@"HARDWARE\DEVICEMAP\PARALLEL PORTS"))
            {
                if (rk == null)
                {
                    return new string[0];
                }
                List<string> parallelPortName = new List<string>();
                foreach (string sValueName in rk.GetValueNames())
                {
                    string sPortName = rk.GetValue(sValueName) as string;
                    if (sPortName != null && sPortName.Contains("LPT"))
                    {
                        // Drops anything before "LPT". Example: "\DosDevices\LPT1" becomes "LPT1".
                        string sLPTPort = sPortName.Substring(sPortName.IndexOf("LPT"));
                        int dummyInt;
                        if (int.TryParse(sLPTPort.Substring(3), out dummyInt))
                        {
                            parallelPortName.Add(sLPTPort);
                        }
                    }
                }
                string[] sLPTPortNames = parallelPortName.ToArray();
                Array.Sort(sLPTPortNames, new ComparePortName());
                return sLPTPortNames;
            }
        }

        /// <summary>
        /// Gets the type of the drive which contains specified path. 
        /// </summary>
        /// <param name="path">The path where the file is.</param>
        public static DriveType GetDriveType(string path)
        {
            try
            {
                if (!Path.IsPathRooted(path))
                    return DriveType.Unknown;
                // Paths starting with a backslash are reported as network without querying a
                // drive.
                if (path.StartsWith("\\"))
                    return DriveType.Network;

                // The root name, for example "C:\", identifies the drive to query.
                return new DriveInfo(new DirectoryInfo(path).Root.Name).DriveType;
            }
            catch
            {
                return DriveType.Unknown;
            }
        }


        private class ComparePortName : IComparer<string>
        {
            public int Compare(string x, string y)
            {
                // Sorts by port number, so COM2 comes before COM10.
                return int.Parse(x.Substring(3)).CompareTo(int.Parse(y.Substring(3)));
            }
        }
    }
}
