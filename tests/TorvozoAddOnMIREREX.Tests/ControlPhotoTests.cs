/*
 * Builds a throwaway workstation for the tests: a temp folder, three registry values under
 * HKEY_USERS that point at it, and a GDevice.ini file. GDevice is then initialised on it once for
 * the whole test class. The tests open ControlPhoto through PhotoAddOn.ShowPhotoWindow, click
 * toolbar items by name, and check the photo's size and resolution. They read the private static
 * _camera and instance _cam fields by reflection to see which capture class was opened. Because
 * xUnit shares one fixture across a class's tests, the camera test puts the camera setting back
 * when it ends, and Dispose restores the saved registry values and deletes the folder.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.Win32;
using Torvozo.AddOnMIREREX;
using Torvozo.Internationalization;
using Torvozo.WebCam;
using Xunit;

namespace TorvozoAddOnMIREREX.Tests
{
    /// <summary>
    /// A workstation of its own (registry folders, GDevice.ini with a DirectShow camera 0, GDevice.MDB),
    /// on which GDevice is initialised as ControlPhoto does. The cameras are the stand-ins of 028.
    /// </summary>
    public class WorkstationFixture : IDisposable
    {
        private const string General = @".Default\Software\IXNOREL\GENERAL";
        /// <summary>
        /// The eight hex digits taken from a Guid in "N" format give each run its own folder, and
        /// the folder's name is also used as the DSN name.
        /// </summary>
        public readonly string Root = Path.Combine(Path.GetTempPath(), "addontest" + Guid.NewGuid().ToString("N").Substring(0, 8));
        /// <summary>
        /// Keeps each registry value as it was before the fixture ran, with null where the value
        /// did not exist, so that Dispose can restore it or delete it.
        /// </summary>
        private readonly Dictionary<string, object> _saved = new Dictionary<string, object>();

        public WorkstationFixture()
        {
            Directory.CreateDirectory(Path.Combine(Root, "LocalIni"));
            using (RegistryKey key = Registry.Users.CreateSubKey(General))
            {
                foreach (string name in new[] { "G7Path", "GPath", "GLocalPath" })
                {
                    // GetValue gives null for an absent value, and that null later makes Dispose
                    // delete the value instead of writing it back.
                    _saved[name] = key.GetValue(name);
                    key.SetValue(name, Root);
                }
            }
            // DSN is set to the folder's own name, which is the name Dispose uses to find and
            // delete the DSN.
            File.WriteAllText(Path.Combine(Root, "LocalIni", "GDevice.ini"), string.Join("\r\n",
                "[Database]", "DSN=" + Path.GetFileName(Root), "[Camera]", "Exist=1", "NumDriver=0", "DirectShow=1"));
            // If Init fails, the fixture fails and the test output shows GB.Error.
            Assert.True(new GDevice.GDevGlobal().GDev.Init(), GBasic.GBGlobal.GB.Error.ToString());
        }

        public void Dispose()
        {
            // Disconnects first, before the DSN and the folder are removed.
            new GDevice.GDevGlobal().GDev.DisconnectDB();
            GBasic.GDsn dsn = GBasic.GDsn.GetDSN(Path.GetFileName(Root));
            // GetDSN can give null, and in that case there is nothing to delete.
            if (dsn != null) dsn.Delete();
            using (RegistryKey key = Registry.Users.CreateSubKey(General))
            {
                foreach (KeyValuePair<string, object> value in _saved)
                {
                    // Passing false to DeleteValue keeps it from throwing when the value is
                    // already gone.
                    if (value.Value == null) key.DeleteValue(value.Key, false); else key.SetValue(value.Key, value.Value);
                }
            }
            ResourceFileManager.MyInstance.Dispose();
            // The recursive delete also removes first.png and second.png, which the paste test
            // writes into Root.
            Directory.Delete(Root, true);
        }
    }

    /// <summary>ControlPhoto in the add-on's window, as the host opens it; needs a display (Xvfb).</summary>
    public class ControlPhotoTests : IClassFixture<WorkstationFixture>
    {
        private readonly WorkstationFixture _workstation;

        public ControlPhotoTests(WorkstationFixture workstation)
        {
            _workstation = workstation;
        }

        private static void Click(ControlPhoto photo, string button)
        {
            // Searches all child controls and takes the first ToolStrip of that name; the item is
            // then looked up by its own name, and a wrong name makes this line throw.
            ToolStrip buttons = (ToolStrip)photo.Controls.Find("toolStripButtonPicture", true)[0];
            buttons.Items[button].PerformClick();
        }

        private static void Close(ControlPhoto photo)
        {
            // Closing the parent form ends the window that ShowPhotoWindow opened, so each test
            // leaves no window behind.
            photo.ParentForm.Close();
        }

        [Fact]
        public void CaptureGives210x240At300Dpi()
        {
            ControlPhoto photo = PhotoAddOn.ShowPhotoWindow(null, null);
            try
            {
                Click(photo, "buttonCapture");
                Assert.Equal(new Size(210, 240), photo.Photo.Size);
                Assert.Equal(300f, photo.Photo.HorizontalResolution);
                Assert.Equal(300f, photo.Photo.VerticalResolution);
            }
            finally { Close(photo); }
        }

        [Fact]
        public void ResizePhotoFitsLargeAndEnlargesSmallKeepingAspect()
        {
            using (Bitmap large = new Bitmap(800, 600))
            using (Image resized = ControlPhoto.ResizePhoto(large))
            {
                // 800x600 is scaled by the smaller ratio, 210/800 = 0.2625 rather than 240/600 =
                // 0.4, which gives 210 by 157.5, taken as 157.
                Assert.Equal(new Size(210, 157), resized.Size);
                Assert.Equal(300f, resized.HorizontalResolution);
            }
            // For 30x60 the ratios are 7 and 4, so the smaller one, 4, enlarges the image to
            // 120x240.
            using (Bitmap small = new Bitmap(30, 60))
            using (Image resized = ControlPhoto.ResizePhoto(small))
                Assert.Equal(new Size(120, 240), resized.Size);
        }

        [Fact]
        public void PasteOfFileListLoadsTheFirstImage()
        {
            string first = Path.Combine(_workstation.Root, "first.png"), second = Path.Combine(_workstation.Root, "second.png");
            using (Bitmap b = new Bitmap(420, 240)) b.Save(first, ImageFormat.Png);
            using (Bitmap b = new Bitmap(100, 100)) b.Save(second, ImageFormat.Png);
            ControlPhoto photo = PhotoAddOn.ShowPhotoWindow(null, null);
            try
            {
                Clipboard.SetFileDropList(new StringCollection { first, second });
                Click(photo, "buttonPaste");
                // 420x240 scales by 0.5 to 210x120, whereas the second file would give 210x210, so
                // this size shows that the first file was loaded.
                Assert.Equal(new Size(210, 120), photo.Photo.Size);
            }
            finally { Close(photo); }
        }

        [Fact]
        public void RemoveClearsThePhotoAndRaisesPhotoChangedLeavingTheOriginalToItsOwner()
        {
            using (Bitmap original = new Bitmap(210, 240))
            {
                ControlPhoto photo = PhotoAddOn.ShowPhotoWindow(null, original);
                try
                {
                    // Assert.Same shows that the control holds the caller's bitmap itself.
                    Assert.Same(original, photo.Photo);
                    int changed = 0;
                    photo.PhotoChanged += delegate { changed++; };
                    Click(photo, "buttonRemove");
                    Assert.Null(photo.Photo);
                    Assert.Equal(1, changed);
                    // Reading Width on a disposed Bitmap throws, so this line shows that Remove
                    // left the original undisposed.
                    Assert.Equal(210, original.Width);
                }
                finally { Close(photo); }
            }
        }

        [Fact]
        public void StartCameraPicksTheKindGDeviceSaysAndFallsBackToTheFirstDevice()
        {
            FieldInfo camera = typeof(ControlPhoto).GetField("_camera", BindingFlags.NonPublic | BindingFlags.Static);
            FieldInfo cam = typeof(ControlPhoto).GetField("_cam", BindingFlags.NonPublic | BindingFlags.Instance);
            GDevice.GGDevice gdev = new GDevice.GDevGlobal().GDev;
            try
            {
                // As GDevice.ini says (DirectShow camera 0), then as set through GDevice.
                foreach (Tuple<int, bool, Type> setting in new[] { Tuple.Create(-1, true, typeof(DShowCapture)),
                    Tuple.Create(0, false, typeof(VfwCapture)), Tuple.Create(3, false, typeof(VfwCapture)) })
                {
                    // -1 keeps the setting from GDevice.ini; otherwise Item2 picks DirectShow
                    // (true) or not (false), and index 3 still expects device 0.
                    if (setting.Item1 >= 0) gdev.AddNewCamera(setting.Item1, setting.Item2);
                    // Clearing the static _camera makes the next window choose its camera again
                    // instead of reusing the earlier one.
                    camera.SetValue(null, null);
                    ControlPhoto photo = PhotoAddOn.ShowPhotoWindow(null, null);
                    try
                    {
                        IWebCam opened = (IWebCam)cam.GetValue(photo);
                        Assert.IsType(setting.Item3, opened);
                        Assert.Equal(0, opened.WebCamDevice.Index);
                    }
                    finally { Close(photo); }
                }
            }
            finally
            {
                // Puts back DirectShow camera 0, as written in GDevice.ini, so later tests sharing
                // the fixture see the same setting.
                gdev.AddNewCamera(0, true);
                camera.SetValue(null, null);
            }
        }
    }
}
