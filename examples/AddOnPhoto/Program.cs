using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using Microsoft.Win32;
using Torvozo.AddOnMIREREX;
using Torvozo.Internationalization;

namespace AddOnPhotoExample
{
    /// <summary>
    /// The host's part of the photo add-on: on a workstation of its own (a folder in the temporary
    /// folder) whose camera GDevice gives as the DirectShow camera 0 (the stand-in of
    /// stubs/DirectShowLib), a form opens the add-on's window, captures a photo, saves it to the file
    /// given, loads it back through Paste of a file list, and prints each PhotoChanged with the
    /// photo's size and resolution. With --show the windows stay open.
    /// Usage: AddOnPhotoExample.exe photo.png [--show]
    /// </summary>
    internal static class Program
    {
        private const string General = @".Default\Software\IXNOREL\GENERAL";
        private const string Dsn = "AddOnPhotoExample";

        [STAThread]
        private static int Main(string[] args)
        {
            if (args.Length == 0) { Console.WriteLine("Usage: AddOnPhotoExample.exe <photo file> [--show]"); return 2; }
            string file = Path.GetFullPath(args[0]);
            bool show = Array.IndexOf(args, "--show") > 0;
            string root = Path.Combine(Path.GetTempPath(), "addonphoto-example");
            if (Directory.Exists(root)) Directory.Delete(root, true);
            Dictionary<string, object> saved = new Dictionary<string, object>();
            using (RegistryKey key = Registry.Users.CreateSubKey(General))
            {
                foreach (string name in new[] { "G7Path", "GPath", "GLocalPath" })
                {
                    saved[name] = key.GetValue(name);
                    key.SetValue(name, root);
                }
            }
            try
            {
                // The workstation's settings: GDevice.ini as shipped, with its camera.
                Directory.CreateDirectory(Path.Combine(root, "LocalIni"));
                string ini = Path.Combine(root, "LocalIni", "GDevice.ini");
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GDevice.ini"), ini);
                GBasic.GConfig config = new GBasic.GConfig(ini);
                config.WriteString("Database", "DSN", Dsn);
                config.WriteString("Camera", "Exist", "1");
                config.WriteString("Camera", "NumDriver", "0");
                config.WriteString("Camera", "DirectShow", "1");

                Form host = new Form { Text = "Host", Size = new Size(300, 120) };
                bool ok = false;
                host.Shown += delegate { ok = Run(host, file); if (!show) host.Close(); };
                Application.Run(host);
                return ok ? 0 : 1;
            }
            finally
            {
                using (RegistryKey key = Registry.Users.CreateSubKey(General))
                {
                    foreach (KeyValuePair<string, object> value in saved)
                    {
                        if (value.Value == null) key.DeleteValue(value.Key, false); else key.SetValue(value.Key, value.Value);
                    }
                }
                new GDevice.GDevGlobal().GDev.DisconnectDB();
                GBasic.GDsn dsn = GBasic.GDsn.GetDSN(Dsn);
                if (dsn != null) dsn.Delete();
                ResourceFileManager.MyInstance.Dispose();
            }
        }

        private static bool Run(Form host, string file)
        {
            ControlPhoto photo = PhotoAddOn.ShowPhotoWindow(host, null);
            Console.WriteLine("Window \"" + photo.ParentForm.Text + "\"");
            photo.PhotoChanged += delegate { Console.WriteLine("PhotoChanged: " + Describe(photo.Photo)); };
            ToolStrip buttons = (ToolStrip)photo.Controls.Find("toolStripButtonPicture", true)[0];

            buttons.Items["buttonCapture"].PerformClick();
            if (photo.Photo == null) { Console.WriteLine("No photo captured (no camera?)"); return false; }
            photo.Photo.Save(file, ImageFormat.Png);
            Console.WriteLine("Saved to " + file);

            buttons.Items["buttonRemove"].PerformClick();
            Clipboard.SetFileDropList(new System.Collections.Specialized.StringCollection { file });
            buttons.Items["buttonPaste"].PerformClick();
            Console.WriteLine("Loaded back: " + Describe(photo.Photo));
            return photo.Photo != null && photo.Photo.Size == new Size(210, 240) && photo.Photo.HorizontalResolution == 300;
        }

        private static string Describe(Image image)
        {
            if (image == null) return "no photo";
            return image.Width + "x" + image.Height + " at " + image.HorizontalResolution + "x" + image.VerticalResolution + " dpi";
        }
    }
}
