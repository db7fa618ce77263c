// Stand-in for DirectShowLib: the interfaces, types and helpers that Torvozo.WebCam calls, with
// DirectShow's GUIDs and HRESULT values. DirectShow is Windows COM; here the objects behind these
// interfaces are the managed stand-ins of StandIn.cs.
using System;
using System.Runtime.InteropServices;

namespace DirectShowLib
{
    public interface IBaseFilter
    {
        int EnumPins(out IEnumPins ppEnum);
    }

    public interface IPin
    {
        int ConnectedTo(out IPin ppPin);
        int QueryPinInfo(out PinInfo pInfo);
    }

    public interface IEnumPins
    {
        int Next(int cPins, IPin[] ppPins, IntPtr pcFetched);
        int Reset();
    }

    public interface IFilterGraph2
    {
        int AddFilter(IBaseFilter pFilter, string pName);
        int RemoveFilter(IBaseFilter pFilter);
        int Disconnect(IPin ppin);
        int AddSourceFilterForMoniker(object pMoniker, object pCtx, string lpcwstrFilterName, out IBaseFilter ppFilter);
    }

    public interface IMediaControl
    {
        int Run();
        int Stop();
    }

    public interface IVideoWindow
    {
        int put_Owner(IntPtr Owner);
        int put_WindowStyle(WindowStyle WindowStyle);
        int SetWindowPosition(int Left, int Top, int Width, int Height);
        int put_Visible(OABool Visible);
        int NotifyOwnerMessage(IntPtr hwnd, int uMsg, IntPtr wParam, IntPtr lParam);
    }

    public interface IMediaEventEx
    {
        int GetEvent(out EventCode lEventCode, out IntPtr lParam1, out IntPtr lParam2, int msTimeout);
        int FreeEventParams(EventCode lEventCode, IntPtr lParam1, IntPtr lParam2);
        int SetNotifyWindow(IntPtr hwnd, int lMsg, IntPtr lInstanceData);
    }

    public interface ICaptureGraphBuilder2
    {
        int SetFiltergraph(IFilterGraph2 pfg);
        int FindInterface(Guid pCategory, Guid pType, IBaseFilter pf, Guid riid, out object ppint);
        int RenderStream(Guid PinCategory, Guid MediaType, object pSource, IBaseFilter pfCompressor, IBaseFilter pfRenderer);
    }

    [Guid("c6e13340-30ac-11d0-a18c-00a0c9118956")]
    public interface IAMStreamConfig
    {
        int GetFormat(out AMMediaType pmt);
        int SetFormat(AMMediaType pmt);
    }

    [Guid("c6e13380-30ac-11d0-a18c-00a0c9118956")]
    public interface IAMCrossbar
    {
        int get_PinCounts(out int OutputPinCount, out int InputPinCount);
        int Route(int OutputPinIndex, int InputPinIndex);
        int get_IsRoutedTo(int OutputPinIndex, out int InputPinIndex);
        int get_CrossbarPinInfo(bool IsInputPin, int PinIndex, out int PinIndexRelated, out PhysicalConnectorType PhysicalType);
    }

    [Guid("b196b28b-bab4-101a-b69c-00aa00341d07")]
    public interface ISpecifyPropertyPages
    {
        int GetPages(out DsCAUUID pPages);
    }

    public interface ISampleGrabber
    {
        int SetMediaType(AMMediaType pmt);
        int GetConnectedMediaType(AMMediaType pmt);
        int SetCallback(ISampleGrabberCB pCallback, int WhichMethodToCallback);
    }

    public interface ISampleGrabberCB
    {
        int SampleCB(double SampleTime, IMediaSample pSample);
        int BufferCB(double SampleTime, IntPtr pBuffer, int BufferLen);
    }

    /// <summary>Only passed to ISampleGrabberCB.SampleCB, which the stand-in never calls.</summary>
    public interface IMediaSample
    {
    }

    public enum PinDirection { Input, Output }

    public enum OABool { False = 0, True = -1 }

    [Flags]
    public enum WindowStyle
    {
        ClipChildren = 0x02000000,
        ClipSiblings = 0x04000000,
        Child = 0x40000000
    }

    public enum EventCode
    {
        VideoSizeChanged = 0x0A
    }

    public enum PhysicalConnectorType
    {
        Video_Composite = 2,
        Video_VideoDecoder = 12
    }

    public struct PinInfo
    {
        public IBaseFilter filter;
        public PinDirection dir;
        public string name;
    }

    /// <summary>A counted array of GUIDs in task memory; the receiver frees pElems.</summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct DsCAUUID
    {
        public int cElems;
        public IntPtr pElems;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct DsRect
    {
        public int left, top, right, bottom;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct BitmapInfoHeader
    {
        public int Size;
        public int Width;
        public int Height;
        public short Planes;
        public short BitCount;
        public int Compression;
        public int ImageSize;
        public int XPelsPerMeter;
        public int YPelsPerMeter;
        public int ClrUsed;
        public int ClrImportant;
    }

    [StructLayout(LayoutKind.Sequential)]
    public class VideoInfoHeader
    {
        public DsRect SrcRect;
        public DsRect TargetRect;
        public int BitRate;
        public int BitErrorRate;
        public long AvgTimePerFrame;
        public BitmapInfoHeader BmiHeader;
    }

    [StructLayout(LayoutKind.Sequential)]
    public class AMMediaType
    {
        public Guid majorType;
        public Guid subType;
        public bool fixedSizeSamples;
        public bool temporalCompression;
        public int sampleSize;
        public Guid formatType;
        public IntPtr unkPtr;
        public int formatSize;
        public IntPtr formatPtr;
    }

    public static class MediaType
    {
        public static readonly Guid Video = new Guid("73646976-0000-0010-8000-00aa00389b71");
    }

    public static class MediaSubType
    {
        public static readonly Guid RGB24 = new Guid("e436eb7d-524f-11ce-9f53-0020af0ba770");
    }

    public static class FormatType
    {
        public static readonly Guid VideoInfo = new Guid("05589f80-c356-11ce-bf01-00aa0055595a");
    }

    public static class PinCategory
    {
        public static readonly Guid Capture = new Guid("fb6c4281-0353-11d1-905f-0000c0cc16ba");
        public static readonly Guid Preview = new Guid("fb6c4282-0353-11d1-905f-0000c0cc16ba");
    }

    public static class FilterCategory
    {
        public static readonly Guid VideoInputDevice = new Guid("860bb310-5d01-11d0-bd3b-00a0c911ce86");
    }

    /// <summary>Categories of ICaptureGraphBuilder2.FindInterface that say where to search.</summary>
    public static class FindDirection
    {
        public static readonly Guid UpstreamOnly = new Guid("ac798be0-98e3-11d1-b3f1-00aa003761c5");
    }

    public static class DsError
    {
        public const int E_FAIL = unchecked((int)0x80004005);
        public const int E_NOINTERFACE = unchecked((int)0x80004002);
        public const int E_INVALIDARG = unchecked((int)0x80070057);
        public const int VFW_E_INVALIDMEDIATYPE = unchecked((int)0x80040200);
        public const int VFW_E_NOT_CONNECTED = unchecked((int)0x80040209);
        public const int VFW_E_NOT_STOPPED = unchecked((int)0x80040224);

        /// <summary>Throws a COMException with DirectShow's text for a failed HRESULT.</summary>
        public static void ThrowExceptionForHR(int hr)
        {
            if (hr >= 0) return;
            string text;
            switch (hr)
            {
                case VFW_E_INVALIDMEDIATYPE: text = "The specified media type is invalid."; break;
                case VFW_E_NOT_CONNECTED: text = "The operation cannot be performed because the pins are not connected."; break;
                case VFW_E_NOT_STOPPED: text = "The operation cannot be performed because the filter is not stopped."; break;
                case E_NOINTERFACE: text = "No such interface supported."; break;
                case E_INVALIDARG: text = "The parameter is incorrect."; break;
                default: text = "Unspecified error."; break;
            }
            throw new COMException(text, hr);
        }
    }

    public static class DsUtils
    {
        /// <summary>Frees the format block of a media type (task memory) and clears it.</summary>
        public static void FreeAMMediaType(AMMediaType mediaType)
        {
            if (mediaType == null) return;
            if (mediaType.formatPtr != IntPtr.Zero) Marshal.FreeCoTaskMem(mediaType.formatPtr);
            mediaType.formatPtr = IntPtr.Zero;
            mediaType.formatSize = 0;
        }
    }

    public static class DsToString
    {
        public static string AMMediaTypeToString(AMMediaType pmt)
        {
            return string.Format("MajorType: {0} SubType: {1} FormatType: {2} FormatSize: {3}",
                pmt.majorType, pmt.subType, pmt.formatType, pmt.formatSize);
        }
    }

    public static class DsFindPin
    {
        /// <summary>The index-th pin of the filter whose category (as a capture pin reports it) fits, or null.</summary>
        public static IPin ByCategory(IBaseFilter vSource, Guid PinCategory, int iIndex)
        {
            IEnumPins pins;
            if (vSource.EnumPins(out pins) != 0) return null;
            IPin[] one = new IPin[1];
            while (pins.Next(1, one, IntPtr.Zero) == 0)
            {
                Pin pin = one[0] as Pin;
                if (pin != null && pin.Category == PinCategory && iIndex-- == 0) return pin;
            }
            return null;
        }
    }

    /// <summary>A device of a DirectShow filter category, as the system device enumerator lists it.</summary>
    public class DsDevice
    {
        private DsDevice(string name, object moniker) { Name = name; Mon = moniker; }

        public string Name { get; private set; }

        /// <summary>The device's moniker: IFilterGraph2.AddSourceFilterForMoniker binds it to a capture filter.</summary>
        public object Mon { get; private set; }

        public static DsDevice[] GetDevicesOfCat(Guid FilterCategory)
        {
            if (FilterCategory != DirectShowLib.FilterCategory.VideoInputDevice) return new DsDevice[0];
            return new[] { new DsDevice(CaptureFilter.DeviceName, CaptureFilter.DeviceName) };
        }
    }
}
