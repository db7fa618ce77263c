/*
 * Wraps a capture device so it can preview into a WinForms control and hand back single frames as
 * Bitmaps. It drives the device with capture-window messages in the style of Video for Windows,
 * but implements those functions in managed code. SendMessage turns each message into a call on
 * the VfwCapture held in a static dictionary that all instances share. Callers get instances from
 * GetAllDevices and call ShowWindow before CaptureBitmap or the dialog methods. Stop then disposes
 * the capture and drops its window id.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Runtime.InteropServices;

namespace GBasicCS
{
    public class WebCamDevice
    {
        #region Fields
        /// <summary>
        /// Message ids are offsets from this base. SendMessage compares incoming values against
        /// these constants, so only the ones it lists have any effect.
        /// </summary>
        private const short WM_CAP = 1024;

        // Window messages for capture device
        private const Int32 WM_CAP_DRIVER_CONNECT = WM_CAP + 10;
        private const Int32 WM_CAP_DRIVER_DISCONNECT = WM_CAP + 11;
        private const Int32 WM_CAP_EDIT_COPY = WM_CAP + 30;
        private const Int32 WM_CAP_SET_PREVIEW = WM_CAP + 50;
        private const Int32 WM_CAP_SET_OVERLAY = WM_CAP + 51;
        private const Int32 WM_CAP_SET_PREVIEWRATE = WM_CAP + 52;
        private const Int32 WM_CAP_SET_SCALE = WM_CAP + 53;
        private const Int32 WM_CAP_DLG_VIDEOFORMAT = WM_CAP + 41;
        private const Int32 WM_CAP_DLG_VIDEOSOURCE = WM_CAP + 42;
        private const Int32 WM_CAP_DLG_VIDEODISPLAY = WM_CAP + 43;
        private const Int32 WM_CAP_GET_VIDEOFORMAT = WM_CAP + 44;
        private const Int32 WM_CAP_SET_VIDEOFORMAT = WM_CAP + 45;
        /// <summary>
        /// Passed to capCreateCaptureWindowA, which reads only the parent handle and ignores style,
        /// position and size.
        /// </summary>
        private const Int32 WS_CHILD = 1073741824;
        private const Int32 WS_VISIBLE = 268435456;

        // Private data members
        private Int32 _index;
        private String _name;
        private String _version;
        /// <summary>
        /// Window id returned by capCreateCaptureWindowA, or 0 when creation failed. It keeps its
        /// value after Stop, and every message sent with a stale or zero id answers 0.
        /// </summary>
        private Int32 deviceHandle;
        #endregion

        #region Structures
        /// <summary>
        /// Init fills only the header, and the SET_VIDEOFORMAT handler reads only biWidth and
        /// biHeight from it.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        private struct BITMAPINFO
        {
            public BITMAPINFOHEADER bmiHeader;
            public Int32 bmiColors;
        }

        [StructLayout(LayoutKind.Sequential)]
        private struct BITMAPINFOHEADER
        {
            public UInt32 biSize;
            public Int32 biWidth;
            public Int32 biHeight;
            public UInt16 biPlanes;
            public UInt16 biBitCount;
            public UInt32 biCompression;
            public UInt32 biSizeImage;
            public Int32 biXPelsPerMeter;
            public Int32 biYPelsPerMeter;
            public UInt32 biClrUsed;
            public UInt32 biClrImportant;
        }
        #endregion

        #region Declaration of WIN32 functions
        // Video for Windows (avicap32) and user32 on the capture window, mended at their declarations:
        // there is no Video for Windows here, so they hand on to Torvozo.WebCam's VfwCapture over its
        // stand-in driver (028_TorvozoWebCam/src/VfwCapture.Win32.cs). A capture window is a number
        // standing for its parent control and, once connected, the VfwCapture previewing in it.
        private class CaptureWindow
        {
            public Control Parent;
            public Torvozo.WebCam.VfwCapture Capture;
        }
        /// <summary>
        /// Static, so windows created by every WebCamDevice instance share one table and one id
        /// counter.
        /// </summary>
        private static readonly Dictionary<Int32, CaptureWindow> captureWindows = new Dictionary<Int32, CaptureWindow>();
        /// <summary>
        /// Ids are pre-incremented from 0, so the first id is 1 and 0 is never a key. The 0 that
        /// capCreateCaptureWindowA returns on failure therefore always misses in the table.
        /// </summary>
        private static Int32 lastCaptureWindow;

        /// <summary>
        /// Scans every device the library reports and matches on Index, not on array position.
        /// Returns null when no device carries that index.
        /// </summary>
        private static Torvozo.WebCam.VfwDevice FindDriver(Int32 index)
        {
            return Array.Find(Torvozo.WebCam.VfwDevice.GetAllDevices(), device => device.Index == index);
        }

        /// <summary>
        /// Returns 0 when hWndParent is not the handle of a WinForms control. Otherwise it
        /// registers a new window that is not yet connected and returns its id.
        /// </summary>
        protected static Int32 capCreateCaptureWindowA(ref String lpszWindowName, Int32 dwStyle, Int32 x, Int32 y, Int32 nWidth, Int32 nHeight, Int32 hWndParent, Int32 nID)
        {
            Control parent = Control.FromHandle(new IntPtr(hWndParent));
            if (parent == null) return 0;
            captureWindows.Add(++lastCaptureWindow, new CaptureWindow { Parent = parent });
            return lastCaptureWindow;
        }

        /// <summary>The capture messages that WebCamDevice sends; any other answers 0.</summary>
        protected static Int32 SendMessage(Int32 hwnd, Int32 wMsg, Int32 wParam, object lParam)
        {
            CaptureWindow window;
            // Ids that are unknown or already destroyed answer 0 without doing anything.
            if (!captureWindows.TryGetValue(hwnd, out window)) return 0;
            // Connect is handled before the null check because it creates the capture. wParam is
            // the device index. Connecting a window that is already connected answers 0 and keeps
            // the existing capture.
            if (wMsg == WM_CAP_DRIVER_CONNECT)
            {
                Torvozo.WebCam.VfwDevice driver = FindDriver(wParam);
                if (driver == null || window.Capture != null) return 0;
                window.Capture = new Torvozo.WebCam.VfwCapture(driver, window.Parent);
                return 1;
            }
            // Until a connect succeeds, every other message answers 0.
            if (window.Capture == null) return 0;
            try
            {
                switch (wMsg)
                {
                    case WM_CAP_DRIVER_DISCONNECT:
                        window.Capture.Dispose();
                        window.Capture = null;
                        break;
                    case WM_CAP_SET_VIDEOFORMAT:
                        // lParam must be a boxed BITMAPINFO, otherwise the cast throws and the
                        // catch below answers 0. Init's 320 by 240 header, for example, sets
                        // FrameSize to 320 by 240.
                        BITMAPINFOHEADER format = ((BITMAPINFO)lParam).bmiHeader;
                        window.Capture.FrameSize = new Size(format.biWidth, format.biHeight);
                        break;
                    case WM_CAP_SET_PREVIEW:
                        // A zero wParam leaves the preview as it is and does not stop it. Init
                        // passes -1.
                        if (wParam != 0) window.Capture.StartPreview();
                        break;
                    case WM_CAP_SET_SCALE:
                    // Accepted with no effect, so Init's calls with these messages still answer 1.
                    case WM_CAP_SET_PREVIEWRATE:
                        break;
                    case WM_CAP_EDIT_COPY:
                        // Under the format name that CaptureBitmap asks for: Mono's clipboard gives back
                        // no image put as Windows' Bitmap format.
                        Clipboard.SetData(typeof(Bitmap).FullName, window.Capture.CaptureBitmap());
                        break;
                    case WM_CAP_DLG_VIDEOFORMAT:
                        window.Capture.ShowDialogVideoFormat();
                        break;
                    case WM_CAP_DLG_VIDEOSOURCE:
                        window.Capture.ShowDialogVideoSource();
                        break;
                    default:
                        // Every message not listed above, such as DLG_VIDEODISPLAY or
                        // GET_VIDEOFORMAT, answers 0.
                        return 0;
                }
                return 1;
            }
            catch (Exception)
            {
                return 0;
            }
        }

        /// <summary>The capture window already has the size of its parent control.</summary>
        protected static Int32 SetWindowPos(Int32 hwnd, Int32 hWndInsertAfter, Int32 x, Int32 y, Int32 cx, Int32 cy, Int32 wFlags)
        {
            return captureWindows.ContainsKey(hwnd) ? 1 : 0;
        }

        /// <summary>
        /// Disposes a capture that is still connected before removing the id, so it is released
        /// even if no disconnect was sent. Returns false for unknown ids.
        /// </summary>
        protected static bool DestroyWindow(Int32 hwnd)
        {
            CaptureWindow window;
            if (!captureWindows.TryGetValue(hwnd, out window)) return false;
            if (window.Capture != null) window.Capture.Dispose();
            return captureWindows.Remove(hwnd);
        }

        /// <summary>
        /// Only the name is filled in. lpszVer, cbName and cbVer are never read or written, and
        /// wDriverIndex is matched against each device's Index.
        /// </summary>
        protected static bool capGetDriverDescriptionA(Int16 wDriverIndex, 
                                                            ref String lpszName, 
                                                            Int32 cbName, 
                                                            ref String lpszVer,
                                                            Int32 cbVer)
        {
            Torvozo.WebCam.VfwDevice driver = FindDriver(wDriverIndex);
            if (driver == null) return false;
            lpszName = driver.Name;
            return true;
        }
        #endregion

        #region Constructor, Properties
        /// <summary>
        /// Private, so instances come only from GetAllDevices, with an index that was found when
        /// they were created.
        /// </summary>
        private WebCamDevice(Int32 index,String name,String version)
        {
            _index = index;
            _version = version;
            _name = name;
        }
        public Int32 Index { get { return _index; } }
        public String Name { get { return _name; } }
        public String Version { get { return _version; } }
        public override string ToString()
        {
 	         return Name;
        }
        #endregion

        #region Public Control Methods
        /// <summary>
        /// The connect must succeed before the other messages, because until then SendMessage
        /// answers 0 to all of them. Returns false when the handle is not a control or when the
        /// device is missing or already connected. Note that height is passed before width.
        /// </summary>
        private bool Init(Int32 windowHeight, Int32 windowWidth, Int32 handle)
        {
            String str = Convert.ToString(_index);
            deviceHandle = capCreateCaptureWindowA(ref str, WS_VISIBLE | WS_CHILD, 0, 0, windowWidth, windowHeight, handle, 0);

            // connect to the video device
            if (SendMessage(deviceHandle, WM_CAP_DRIVER_CONNECT, _index, 0) <= 0)
                return false;

            // Set the video stream format
            BITMAPINFO bitMapStruct = new BITMAPINFO();
            bitMapStruct.bmiHeader = new BITMAPINFOHEADER();
            // Gives 40 bytes: the header's nine 4-byte fields and two 2-byte fields laid out in
            // sequence.
            bitMapStruct.bmiHeader.biSize = (UInt32)Marshal.SizeOf(bitMapStruct.bmiHeader);
            bitMapStruct.bmiHeader.biWidth = 320;
            bitMapStruct.bmiHeader.biHeight = 240;
            bitMapStruct.bmiHeader.biPlanes = 1;
            bitMapStruct.bmiHeader.biBitCount = 24;
            // The wParam value, 44 bytes, is not read by SendMessage. Only the boxed struct in
            // lParam matters.
            SendMessage(deviceHandle, WM_CAP_SET_VIDEOFORMAT, Marshal.SizeOf(bitMapStruct), bitMapStruct);

            // scale the video stream to given window size
            SendMessage(deviceHandle, WM_CAP_SET_SCALE, -1, 0);
            SendMessage(deviceHandle, WM_CAP_SET_PREVIEWRATE, 15, 0);
            SendMessage(deviceHandle, WM_CAP_SET_PREVIEW, -1, 0);
            // Only checks that the id is still registered, and its result is ignored.
            SetWindowPos(deviceHandle, 1, 0, 0, windowWidth, windowHeight, 2 | 4);
            return true;
        }
        public bool ShowWindow(Control windowsControl)
        {
            // The handle goes through Int32 here. capCreateCaptureWindowA turns it back into an
            // IntPtr to find the control.
            Int32 handle = windowsControl.Handle.ToInt32();
            return Init(windowsControl.Height, windowsControl.Width, handle);
        }
        /// <summary>
        /// Calling ShowWindow again after Stop creates a new window id and a new connection.
        /// </summary>
        public void Stop()
        {
            // disconnect from the video device and destroy all objects
            SendMessage(deviceHandle, WM_CAP_DRIVER_DISCONNECT, _index, 0);
            DestroyWindow(deviceHandle);
        }
        /// <summary>
        /// The copy is stored under the full name of the Bitmap type, which is the same format name
        /// that GetDataPresent(Type) and GetData(Type) look up. Returns null when the clipboard
        /// holds no data in that format.
        /// </summary>
        public Bitmap CaptureBitmap()
        {
            // Copy the current video frame to the Clipboard
            SendMessage(deviceHandle, WM_CAP_EDIT_COPY, _index, 0);

            // Get the frame from the Clipboard, its returned as an IDataObject
            IDataObject iData = Clipboard.GetDataObject();

            // convert the IDataObject into a Bitmap object
            if(iData.GetDataPresent(typeof(System.Drawing.Bitmap)))
                return (Bitmap) iData.GetData(typeof(System.Drawing.Bitmap));
            return null;
        }
        /// <summary>
        /// Like ShowDialogVideoSource, this has no effect unless ShowWindow has connected the
        /// device.
        /// </summary>
        public void ShowDialogVideoFormat()
        {
            SendMessage(deviceHandle, WM_CAP_DLG_VIDEOFORMAT, _index, 0);
        }
        public void ShowDialogVideoSource()
        {
            SendMessage(deviceHandle, WM_CAP_DLG_VIDEOSOURCE, _index, 0);
        }
        #endregion

        #region Static Methods
        /// <summary>
        /// Probes device indexes 0 to 9 and skips indexes with no device, so Index values can have
        /// gaps. Devices at 0 and 2, for example, give two entries with Index 0 and 2. The version
        /// buffer is never written, so its 256 NULs are all trimmed away.
        /// </summary>
        public static WebCamDevice[] GetAllDevices()
        {
            List<WebCamDevice> result = new List<WebCamDevice>();
            for (Int16 i = 0; i < 10; i++)
            {
                String name = new string((char)0, 256), version = new string((char)0, 256);
                if (WebCamDevice.capGetDriverDescriptionA(i, ref name, name.Length, ref version, version.Length))
                    result.Add(new WebCamDevice(i, name.TrimEnd(new char[] { (char)0}), version.TrimEnd(new char[] { (char)0})));
            }
            return result.ToArray();
        }
        #endregion
    }
}
