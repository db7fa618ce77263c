/*
 * Opens the first device that DShowDevice.GetAllDevices lists as a DShowCapture that previews into
 * a new Panel. The tests check setting the frame size, capturing a bitmap, and the static Trace
 * event. Each test disposes its panel and capture through using blocks.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Torvozo.WebCam;
using Xunit;

namespace TorvozoWebCam.Tests
{
    /// <summary>DShowCapture through the DirectShowLib stand-in (one camera); needs a display (Xvfb).</summary>
    public class DShowCaptureTests
    {
        private static DShowCapture Open(Panel panel)
        {
            // Indexing at 0 throws if no device is listed.
            return new DShowCapture(DShowDevice.GetAllDevices()[0], panel);
        }

        [Fact]
        public void CaptureAtSetFrameSizeGivesBitmapOfThatSize()
        {
            using (Panel panel = new Panel())
            using (DShowCapture cam = Open(panel))
            {
                // The frame size is set before StartPreview, and the capture is taken after it.
                cam.FrameSize = new Size(320, 240);
                cam.StartPreview();
                using (Bitmap photo = cam.CaptureBitmap())
                {
                    Assert.Equal(new Size(320, 240), photo.Size);
                    // The stand-in's frame is blank: so is the photo, to its last row.
                    for (int y = 0; y < 240; y++)
                        for (int x = 0; x < 320; x++)
                            Assert.Equal(Color.Black.ToArgb(), photo.GetPixel(x, y).ToArgb());
                }
            }
        }

        [Fact]
        public void FrameSizeTheDeviceDoesNotOfferFails()
        {
            using (Panel panel = new Panel())
            using (DShowCapture cam = Open(panel))
            {
                Size before = cam.FrameSize;
                // 360x240 is not offered by the device, so setting it throws COMException and the
                // next line checks that the earlier size stays.
                Assert.Throws<COMException>(() => cam.FrameSize = new Size(360, 240));
                Assert.Equal(before, cam.FrameSize);
            }
        }

        [Fact]
        public void TraceReportsGraphBuilding()
        {
            List<string> lines = new List<string>();
            EventHandler<TraceEventArgs> handler = (s, e) => lines.Add(e.Message);
            // Trace is static, so the handler is removed in finally; otherwise captures in later
            // tests would keep adding to this list.
            DShowCapture.Trace += handler;
            try
            {
                using (Panel panel = new Panel())
                using (DShowCapture cam = Open(panel))
                {
                    cam.FrameSize = new Size(640, 480);
                    cam.StartPreview();
                }
            }
            finally
            {
                DShowCapture.Trace -= handler;
            }
            // StartsWith matches only the leading text, so anything after BitCount=24 does not
            // affect the check.
            Assert.Contains(lines, l => l.StartsWith("SaveGrabberVideoSizeInfo : Width=640 Height=480 BitCount=24"));
        }
    }
}
