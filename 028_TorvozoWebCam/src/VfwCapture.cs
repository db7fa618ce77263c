/*
 * Runs a Video for Windows capture window as a child of a WinForms control, sized to the control's
 * client area. The constructor creates the window and connects it to the device's driver index; if
 * either step fails it throws, and a failed connect destroys the window first. Frame size,
 * preview, still capture and the driver dialogs all work by sending capture messages to that one
 * window handle. A still is taken by installing a frame callback only for the length of one grab.
 * Dispose stops the preview, disconnects, destroys the window and zeroes the handle, which makes a
 * second call do nothing.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Torvozo.WebCam
{
    /// <summary>
    /// Video for Windows capture: a capture window (avicap32) inside the control, connected to the
    /// device's driver, previews; a still is grabbed through the frame callback.
    /// </summary>
    public partial class VfwCapture : IWebCam
    {
        /// <summary>
        /// The capture messages are offsets from WM_USER (0x400), as avicap32 numbers them.
        /// </summary>
        private const int WM_CAP = 0x400;
        private const int WM_CAP_SET_CALLBACK_FRAME = WM_CAP + 5;
        private const int WM_CAP_DRIVER_CONNECT = WM_CAP + 10;
        private const int WM_CAP_DRIVER_DISCONNECT = WM_CAP + 11;
        private const int WM_CAP_DLG_VIDEOFORMAT = WM_CAP + 41;
        private const int WM_CAP_DLG_VIDEOSOURCE = WM_CAP + 42;
        private const int WM_CAP_GET_VIDEOFORMAT = WM_CAP + 44;
        private const int WM_CAP_SET_VIDEOFORMAT = WM_CAP + 45;
        private const int WM_CAP_SET_PREVIEW = WM_CAP + 50;
        private const int WM_CAP_SET_PREVIEWRATE = WM_CAP + 52;
        private const int WM_CAP_SET_SCALE = WM_CAP + 53;
        private const int WM_CAP_GRAB_FRAME_NOSTOP = WM_CAP + 61;
        private const int WS_CHILD = 0x40000000;
        private const int WS_VISIBLE = 0x10000000;

        /// <summary>Static, like DShowCapture.Trace: the sender is always null and the level Verbose.</summary>
        static public event EventHandler<TraceEventArgs> Trace;
        static private void OnTrace(string format, params object[] args)
        {
            // The message is formatted only when someone is subscribed, so tracing costs nothing
            // otherwise.
            if (Trace != null) Trace(null, new TraceEventArgs(TraceLevel.Verbose, String.Format(format, args)));
        }

        private readonly VfwDevice _device;
        private IntPtr _hWnd;
        private bool _previewing;

        public VfwCapture(VfwDevice device, Control control)
        {
            _device = device;
            _hWnd = capCreateCaptureWindowA(device.Name, WS_CHILD | WS_VISIBLE, 0, 0,
                control.ClientSize.Width, control.ClientSize.Height, control.Handle, 0);
            if (_hWnd == IntPtr.Zero)
                throw new Exception("Unable to create the capture window");
            // A zero reply means the driver did not connect. The window is destroyed before
            // throwing so that no child window is left behind in the control.
            if (SendMessage(_hWnd, WM_CAP_DRIVER_CONNECT, device.Index, 0) == 0)
            {
                DestroyWindow(_hWnd);
                _hWnd = IntPtr.Zero;
                throw new Exception("Unable to connect to driver " + device.Index + " <" + device.Name + ">");
            }
            OnTrace("Connected to driver {0} <{1}>", device.Index, device.Name);
        }

        public IWebCamDevice WebCamDevice { get { return _device; } }

        public bool IsPreviewing { get { return _previewing; } }

        /// <summary>The driver's video format; a size the driver refuses throws.</summary>
        public Size FrameSize
        {
            get
            {
                BITMAPINFOHEADER format = GetVideoFormat();
                return new Size(format.biWidth, format.biHeight);
            }
            set
            {
                // The current header is read first so that the bit depth and the other fields stay
                // as the driver has them; only the size fields change.
                BITMAPINFOHEADER format = GetVideoFormat();
                format.biWidth = value.Width;
                format.biHeight = value.Height;
                // For example, 640x480 at 24 bits gives a stride of 1920 and an image size of 1920
                // * 480 = 921600 bytes.
                format.biSizeImage = Stride(format) * value.Height;
                if (SendMessage(_hWnd, WM_CAP_SET_VIDEOFORMAT, Marshal.SizeOf(format), ref format) == 0)
                    throw new Exception(String.Format("The driver refuses the frame size {0}x{1}", value.Width, value.Height));
                OnTrace("SetVideoFormat : Width={0} Height={1}", value.Width, value.Height);
            }
        }

        private BITMAPINFOHEADER GetVideoFormat()
        {
            BITMAPINFOHEADER format = new BITMAPINFOHEADER();
            // The header's own size must be set before the request, and the same size goes in the
            // message's wParam.
            format.biSize = Marshal.SizeOf(format);
            if (SendMessage(_hWnd, WM_CAP_GET_VIDEOFORMAT, format.biSize, ref format) == 0)
                throw new Exception("Unable to read the video format");
            return format;
        }

        /// <summary>Bytes per row of a DIB: rows are padded to 4 bytes.</summary>
        private static int Stride(BITMAPINFOHEADER format)
        {
            // For example, a width of 641 at 24 bits: 641 * 3 = 1923, plus 3 is 1926, masked down
            // to 1924.
            return (format.biWidth * format.biBitCount / 8 + 3) & ~3;
        }

        public void StartPreview()
        {
            SendMessage(_hWnd, WM_CAP_SET_SCALE, 1, 0);
            // The preview rate is in milliseconds: 66 gives about 15 frames a second.
            SendMessage(_hWnd, WM_CAP_SET_PREVIEWRATE, 66, 0);
            if (SendMessage(_hWnd, WM_CAP_SET_PREVIEW, 1, 0) == 0)
                throw new Exception("Unable to start the preview");
            // The flag is set only once the preview has actually started.
            _previewing = true;
            OnTrace("Preview started");
        }

        /// <summary>Grabs one frame; the driver hands it to the frame callback before the grab returns.</summary>
        public Bitmap CaptureBitmap()
        {
            BITMAPINFOHEADER format = GetVideoFormat();
            // The callback wraps the frame as Format24bppRgb using the header's stride, so any
            // other depth would be read wrongly.
            if (format.biBitCount != 24)
                throw new NotSupportedException("Unsupported video format : " + format.biBitCount + " bits per pixel");
            Bitmap result = null;
            // The driver calls the callback during the grab, so result is filled in by the time
            // the grab message returns.
            FrameCallback callback = delegate(IntPtr hWnd, ref VIDEOHDR header)
            {
                // DIB rows are stored bottom-up, so the copy is flipped vertically.
                using (Bitmap frame = new Bitmap(format.biWidth, format.biHeight, Stride(format), PixelFormat.Format24bppRgb, header.lpData))
                {
                    frame.RotateFlip(RotateFlipType.RotateNoneFlipY);
                    // The frame only wraps the driver's buffer (lpData) and is disposed at the end
                    // of the using block. The clone owns its own pixels, so it stays valid after
                    // the callback returns.
                    result = frame.Clone(new Rectangle(Point.Empty, frame.Size), frame.PixelFormat);
                }
                return 1;
            };
            SendMessage(_hWnd, WM_CAP_SET_CALLBACK_FRAME, 0, callback);
            try
            {
                // The grab does not stop the preview. A failed grab, or a callback that never ran,
                // throws.
                if (SendMessage(_hWnd, WM_CAP_GRAB_FRAME_NOSTOP, 0, 0) == 0 || result == null)
                    throw new Exception("Unable to grab a frame");
            }
            finally
            {
                // Clearing the callback in finally means the driver no longer holds this delegate
                // once CaptureBitmap returns, even when the grab throws.
                SendMessage(_hWnd, WM_CAP_SET_CALLBACK_FRAME, 0, (FrameCallback)null);
            }
            return result;
        }

        public void ShowDialogVideoFormat()
        {
            SendMessage(_hWnd, WM_CAP_DLG_VIDEOFORMAT, 0, 0);
        }

        public void ShowDialogVideoSource()
        {
            SendMessage(_hWnd, WM_CAP_DLG_VIDEOSOURCE, 0, 0);
        }

        public void Dispose()
        {
            if (_hWnd == IntPtr.Zero)
                return;
            // The preview is stopped before the driver is disconnected, and the window is
            // destroyed last.
            SendMessage(_hWnd, WM_CAP_SET_PREVIEW, 0, 0);
            SendMessage(_hWnd, WM_CAP_DRIVER_DISCONNECT, 0, 0);
            DestroyWindow(_hWnd);
            _hWnd = IntPtr.Zero;
            _previewing = false;
            OnTrace("Disconnected from driver {0}", _device.Index);
        }
    }
}
