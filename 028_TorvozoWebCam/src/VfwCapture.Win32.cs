// The Video for Windows calls of VfwCapture (avicap32 and user32 on its capture window), mended at their
// declarations: there is no Video for Windows here and no camera, so these managed bodies stand in for
// the capture window and the driver of one camera. It offers a fixed set of RGB24 frame sizes, previews
// as a black child window of the parent that names the frame size, and grabs blank (black) frames.
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;

namespace Torvozo.WebCam
{
    public partial class VfwCapture
    {
        /// <summary>
        /// Uses the sequential layout of the Win32 BITMAPINFOHEADER. Receive fills it for
        /// WM_CAP_GET_VIDEOFORMAT and checks it for WM_CAP_SET_VIDEOFORMAT.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        internal struct BITMAPINFOHEADER
        {
            public int biSize;
            public int biWidth;
            public int biHeight;
            public short biPlanes;
            public short biBitCount;
            public int biCompression;
            public int biSizeImage;
            public int biXPelsPerMeter;
            public int biYPelsPerMeter;
            public int biClrUsed;
            public int biClrImportant;
        }

        /// <summary>
        /// Grab sets only lpData, dwBufferLength and dwBytesUsed; the other fields stay zero.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        internal struct VIDEOHDR
        {
            public IntPtr lpData;
            public int dwBufferLength;
            public int dwBytesUsed;
            public int dwTimeCaptured;
            public IntPtr dwUser;
            public int dwFlags;
            public IntPtr dwReserved0, dwReserved1, dwReserved2, dwReserved3;
        }

        /// <summary>
        /// Takes the capture window's handle and the frame header by reference. Grab ignores the
        /// int result.
        /// </summary>
        internal delegate int FrameCallback(IntPtr hWnd, ref VIDEOHDR lpVHdr);

        /// <summary>avicap32: only driver slot 0 holds a driver.</summary>
        internal static bool capGetDriverDescriptionA(short wDriverIndex, StringBuilder lpszName, int cbName, StringBuilder lpszVer, int cbVer)
        {
            // Any index other than 0 reports no driver, so enumerating drivers upward from 0 finds
            // exactly one. The names are appended, so the builders should arrive empty.
            if (wDriverIndex != 0) return false;
            lpszName.Append(CaptureWindow.DriverName);
            lpszVer.Append("1.0");
            return true;
        }

        /// <summary>avicap32: the capture window is a child control of the parent window.</summary>
        private static IntPtr capCreateCaptureWindowA(string lpszWindowName, int dwStyle, int x, int y, int nWidth, int nHeight, IntPtr hWndParent, int nID)
        {
            // Returns IntPtr.Zero when the parent handle is not a control of this process, because
            // Control.FromHandle then gives null.
            Control parent = Control.FromHandle(hWndParent);
            if (parent == null) return IntPtr.Zero;
            CaptureWindow window = new CaptureWindow();
            window.Text = lpszWindowName;
            window.Bounds = new Rectangle(x, y, nWidth, nHeight);
            window.Visible = (dwStyle & WS_VISIBLE) != 0;
            parent.Controls.Add(window);
            // Brings the window to the front so it paints over the parent's other children.
            window.BringToFront();
            // Reading Handle creates the native window, which lets the later Control.FromHandle
            // lookups in SendMessage and DestroyWindow find this control.
            return window.Handle;
        }

        /// <summary>user32</summary>
        private static bool DestroyWindow(IntPtr hWnd)
        {
            Control window = Control.FromHandle(hWnd);
            if (window == null) return false;
            window.Dispose();
            return true;
        }

        /// <summary>user32 SendMessage to the capture window, in its three forms of lParam.</summary>
        private static int SendMessage(IntPtr hWnd, int wMsg, int wParam, int lParam)
        {
            // A handle that is not a CaptureWindow answers 0, the failure value of every message.
            CaptureWindow window = Control.FromHandle(hWnd) as CaptureWindow;
            return window == null ? 0 : window.Receive(wMsg, wParam);
        }

        private static int SendMessage(IntPtr hWnd, int wMsg, int wParam, ref BITMAPINFOHEADER lParam)
        {
            CaptureWindow window = Control.FromHandle(hWnd) as CaptureWindow;
            return window == null ? 0 : window.Receive(wMsg, ref lParam);
        }

        private static int SendMessage(IntPtr hWnd, int wMsg, int wParam, FrameCallback lParam)
        {
            CaptureWindow window = Control.FromHandle(hWnd) as CaptureWindow;
            // This overload accepts only WM_CAP_SET_CALLBACK_FRAME. Passing a null delegate clears
            // the callback, and Grab then skips the call.
            if (window == null || wMsg != WM_CAP_SET_CALLBACK_FRAME) return 0;
            window.FrameCallback = lParam;
            return 1;
        }

        private class CaptureWindow : Control
        {
            internal const string DriverName = "Stand-in Video Capture (Video for Windows)";
            private static readonly Size[] FrameSizes = { new Size(160, 120), new Size(320, 240), new Size(352, 288), new Size(640, 480), new Size(720, 576) };

            private bool _connected;
            private bool _preview;
            /// <summary>
            /// Starts at 640x480, one of FrameSizes, so WM_CAP_GET_VIDEOFORMAT works right after
            /// connecting.
            /// </summary>
            private Size _frameSize = new Size(640, 480);
            internal FrameCallback FrameCallback;

            internal CaptureWindow()
            {
                BackColor = Color.Black;
            }

            internal int Receive(int wMsg, int wParam)
            {
                if (wMsg == WM_CAP_DRIVER_CONNECT)
                {
                    // Connecting succeeds only for driver index 0, matching
                    // capGetDriverDescriptionA. Any other index leaves the window disconnected and
                    // returns 0.
                    _connected = wParam == 0;
                    return _connected ? 1 : 0;
                }
                // Every other message fails with 0 until a connect has succeeded.
                if (!_connected) return 0;
                switch (wMsg)
                {
                    case WM_CAP_DRIVER_DISCONNECT:
                        // Disconnecting also ends preview, so a later reconnect starts without the
                        // preview label.
                        _connected = _preview = false;
                        break;
                    case WM_CAP_SET_PREVIEW:
                        _preview = wParam != 0;
                        // Repaints so OnPaint shows or removes the label at once.
                        Invalidate();
                        break;
                    case WM_CAP_SET_SCALE:
                    // These are accepted with no effect and still return 1, so callers see
                    // success.
                    case WM_CAP_SET_PREVIEWRATE:
                        break;
                    case WM_CAP_GRAB_FRAME_NOSTOP:
                        Grab();
                        break;
                    case WM_CAP_DLG_VIDEOFORMAT:
                        MessageBox.Show(this, "RGB24 " + _frameSize.Width + "x" + _frameSize.Height + "\r\nSizes: " +
                            string.Join(", ", Array.ConvertAll(FrameSizes, s => s.Width + "x" + s.Height)), "Video Format");
                        break;
                    case WM_CAP_DLG_VIDEOSOURCE:
                        MessageBox.Show(this, DriverName + "\r\nInput: Video Composite", "Video Source");
                        break;
                    default:
                        return 0;
                }
                return 1;
            }

            internal int Receive(int wMsg, ref BITMAPINFOHEADER format)
            {
                if (!_connected) return 0;
                if (wMsg == WM_CAP_GET_VIDEOFORMAT)
                {
                    // Marshal.SizeOf gives 40 bytes here: nine ints and two shorts. The nonzero
                    // result signals success.
                    format.biSize = Marshal.SizeOf(format);
                    format.biWidth = _frameSize.Width;
                    format.biHeight = _frameSize.Height;
                    format.biPlanes = 1;
                    format.biBitCount = 24;
                    format.biCompression = 0;
                    format.biSizeImage = Stride(format) * _frameSize.Height;
                    return format.biSize;
                }
                if (wMsg != WM_CAP_SET_VIDEOFORMAT) return 0;
                Size size = new Size(format.biWidth, format.biHeight);
                // Rejects anything but uncompressed 24-bit data at one of FrameSizes. For example,
                // 320x240 is accepted, while 800x600 returns 0 and keeps the current size.
                if (format.biBitCount != 24 || format.biCompression != 0 || Array.IndexOf(FrameSizes, size) < 0) return 0;
                _frameSize = size;
                Invalidate();
                return 1;
            }

            /// <summary>Hands one blank frame of the current format to the frame callback.</summary>
            private void Grab()
            {
                BITMAPINFOHEADER format = new BITMAPINFOHEADER();
                // Grab is called only from Receive after the connection check, so the format comes
                // back filled.
                Receive(WM_CAP_GET_VIDEOFORMAT, ref format);
                VIDEOHDR header = new VIDEOHDR();
                header.dwBufferLength = header.dwBytesUsed = format.biSizeImage;
                // One blank row more than the frame: libgdiplus reads past the end of a 24-bit frame that fills its buffer.
                int room = format.biSizeImage + format.biSizeImage / format.biHeight;
                header.lpData = Marshal.AllocCoTaskMem(room);
                try
                {
                    // Zeroes the whole block, extra row included, because AllocCoTaskMem does not
                    // clear memory. All-zero bytes make a black RGB24 frame.
                    Marshal.Copy(new byte[room], 0, header.lpData, room);
                    // The callback runs synchronously, and the buffer is freed as soon as it
                    // returns, so it must copy any pixels it keeps.
                    if (FrameCallback != null) FrameCallback(Handle, ref header);
                }
                finally
                {
                    Marshal.FreeCoTaskMem(header.lpData);
                }
            }

            protected override void OnPaint(PaintEventArgs e)
            {
                base.OnPaint(e);
                // While preview is on, the driver name and current frame size are drawn in grey at
                // the top left. Otherwise only the black BackColor shows.
                if (_preview)
                    TextRenderer.DrawText(e.Graphics, DriverName + " " + _frameSize.Width + "x" + _frameSize.Height, Font, new Point(4, 4), Color.Gray);
            }
        }
    }
}
