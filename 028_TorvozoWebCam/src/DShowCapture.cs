using System;
using System.Diagnostics;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using System.Runtime.InteropServices;

using System.IO;
using DirectShowLib;

namespace Torvozo.WebCam
{
	/// <summary>
    /// Summary description for DShowCapture.
    /// Current only supports one capture device per applicaiton (Refer IsSingleton)
	/// </summary>
	public class DShowCapture :  IWebCam
	{
        /// <summary>Window message used by the filter graph for event notifications</summary>
        const int WM_GRAPHNOTIFY = 0x8001;

        /// <summary>State of the internal filter graph</summary>
        protected enum GraphState
        {
            /// <summary>Uninitialized</summary>
            Null,
            /// <summary>Created, but not initialized</summary>
            Created,
            /// <summary>Rendered and ready to capture</summary>
            Rendered
        };

        /// <summary>
        /// Copies Length bytes from the native frame buffer into our own buffer.
        /// </summary>
        // Kernel32 RtlMoveMemory, mended at its declaration with the managed copy (no Kernel32 here).
        private static void CopyMemory(IntPtr Destination, IntPtr Source, int Length)
        {
            byte[] bytes = new byte[Length];
            Marshal.Copy(Source, bytes, 0, Length);
            Marshal.Copy(bytes, 0, Destination, Length);
        }

        /// <summary>
        /// Static, so every instance raises the same event; the sender is always null and the level
        /// is always Verbose.
        /// </summary>
        static public event EventHandler<TraceEventArgs> Trace;
        static private void OnTrace(string message) { if (Trace != null) Trace(null, new TraceEventArgs(TraceLevel.Verbose, message)); }
        static public void OnTrace(string format, params object[] args) { OnTrace(String.Format(format, args)); }
        
        #region Callbacks

        /// <summary>
        /// The message is passed by reference, so the callback sees the same struct that
        /// base.WndProc then handles.
        /// </summary>
        private delegate void MessageCallBack(ref Message m);

        /// <summary>
        /// Call back support from our window to us
        /// </summary>
        private class Listener : Control
        {
            private MessageCallBack _callBack = null;

            public Listener(MessageCallBack callBack)
            {
                _callBack = callBack;
            }

            protected override void WndProc(ref Message m)
            {
                // The callback runs before the default window processing, for every message.
                _callBack(ref m);
                base.WndProc(ref m);
            }
        }

        /// <summary>
        /// Callback support from the SampleGrabber to us
        /// </summary>
        private class Grabber : ISampleGrabberCB, IDisposable
        {
            // Event to block on, while waiting for photo
            private ManualResetEvent m_PictureReady;

            // Dimensions of the image, calculated in SaveGrabberVideoSizeInfo
            private bool m_WantOne = false;
            /// <summary>
            /// These stay zero until SaveGrabberVideoSizeInfo runs, and CaptureBitmap sizes its
            /// buffer from them, so StartPreview must run before any capture.
            /// </summary>
            private int m_videoWidth;
            private int m_videoHeight;
            private int m_stride;

            /// <summary>
            /// Non-zero only while CaptureBitmap is running; BufferCB writes into it only while
            /// m_WantOne is true.
            /// </summary>
            private IntPtr m_ipBuffer = IntPtr.Zero;
            private ISampleGrabber sampleGrabber;

            public Grabber(ISampleGrabber sampleGrabber)
            {
                this.sampleGrabber = sampleGrabber;
                m_PictureReady = new ManualResetEvent(false);
            }
            /// <summary>
            /// Retrieve the Grabber media type info from the specified sampleGrabber instance
            /// </summary>
            public void SaveGrabberVideoSizeInfo()
            {
                // GetConnectedMediaType fails until the grabber's input pin is connected.
                AMMediaType mediaType = new AMMediaType();
                int hr = sampleGrabber.GetConnectedMediaType(mediaType);
                DsError.ThrowExceptionForHR(hr);

                // Only a VIDEOINFOHEADER format block is parsed; any other format type, or a
                // missing block, is rejected before it is read.
                if ((mediaType.formatType != FormatType.VideoInfo) || (mediaType.formatPtr == IntPtr.Zero)) throw new NotSupportedException("Unknown Grabber Media Format : " + DsToString.AMMediaTypeToString(mediaType));

                // The header is copied into managed memory, so the values stay valid after the
                // native block is freed below.
                VideoInfoHeader videoInfo = (VideoInfoHeader)Marshal.PtrToStructure(mediaType.formatPtr, typeof(VideoInfoHeader));
                m_videoWidth = videoInfo.BmiHeader.Width;
                m_videoHeight = videoInfo.BmiHeader.Height;
                // Bytes per row, with no padding added; for example 640 × (24 / 8) = 1920.
                m_stride = m_videoWidth * (videoInfo.BmiHeader.BitCount / 8);
                
                OnTrace("SaveGrabberVideoSizeInfo : Width={0} Height={1} BitCount={2} ImageSize={3} Compression={4}",
                    videoInfo.BmiHeader.Width, 
                    videoInfo.BmiHeader.Height, 
                    videoInfo.BmiHeader.BitCount, 
                    videoInfo.BmiHeader.ImageSize,
                    videoInfo.BmiHeader.Compression);
                DsUtils.FreeAMMediaType(mediaType);
                mediaType = null;
            }

            // These two are required by ISampleGrabberCB
            int ISampleGrabberCB.SampleCB(double SampleTime, IMediaSample pSample)
            {
                // Never called, because SetCallback(grabber, 1) selects BufferCB; the sample is
                // still released.
                Marshal.ReleaseComObject(pSample);
                return 0;
            }

            /// <summary>
            /// Called by the sample grabber for every buffer it receives
            /// </summary>
            /// <param name="SampleTime">sample time in seconds (not used)</param>
            /// <param name="pBuffer">video buffer as taken by the grabber</param>
            /// <param name="BufferLen">buffer length</param>
            /// <returns>S_OK if successful</returns>
            int ISampleGrabberCB.BufferCB(double SampleTime, IntPtr pBuffer, int BufferLen)
            {
                // Runs on the graph's streaming thread for every frame; m_WantOne is set from the
                // thread calling CaptureBitmap.
                if (m_WantOne)
                {
                    // Cleared before the copy so that exactly one buffer is taken per request;
                    // later frames pass through untouched.
                    m_WantOne = false;

                    //copy the buffer given by the grabber into our (global) video buffer
                    CopyMemory(m_ipBuffer, pBuffer, Math.Min(BufferLen, Math.Abs(m_stride) * m_videoHeight));
                    // Signalled only after the copy has finished, so the waiting caller always
                    // sees a complete frame.
                    m_PictureReady.Set();
                }

                // Returns S_OK even for frames that are skipped, so streaming never stops because
                // of this callback.
                return 0;
            }

            /// <summary>Capture a still picture</summary>
            /// <returns>Bitmap encapsulating a frame</returns>
            public Bitmap CaptureBitmap()
            {
                // Reset comes before m_WantOne is raised, so a signal left from an earlier capture
                // cannot end this wait before a new frame is copied.
                m_PictureReady.Reset();

                //create a new video buffer which can hold the bitmap areas needed, and one blank row
                //more: libgdiplus reads past the end of a 24-bit frame that fills its buffer
                m_ipBuffer = Marshal.AllocCoTaskMem(Math.Abs(m_stride) * (m_videoHeight + 1));
                Marshal.Copy(new byte[Math.Abs(m_stride)], 0, IntPtr.Add(m_ipBuffer, Math.Abs(m_stride) * m_videoHeight), Math.Abs(m_stride));
                // Buffer size example: |1920| × 481 = 923,520 bytes. The finally block frees it on
                // every path, including a timeout.
                try
                {
                    // Ask the grabber for the next buffer
                    m_WantOne = true;

                    // make sure we got it
                    if (!m_PictureReady.WaitOne(9000, false))
                        throw new Exception("Timeout waiting to get picture");

                    //create a bitmap image using the video buffer directly
                    //the Bitmap image must be rotated because it is stored
                    //upside-down in memory
                    using (Bitmap bitmap = new Bitmap(m_videoWidth, m_videoHeight, m_stride,
                        System.Drawing.Imaging.PixelFormat.Format24bppRgb, m_ipBuffer))
                    {
                        // RGB24 frames arrive with the bottom row first, so this flips the image
                        // vertically; rotating 180° and then flipping on X equals a flip on Y
                        // alone.
                        bitmap.RotateFlip(RotateFlipType.Rotate180FlipX);
                        // The bitmap above only wraps m_ipBuffer, which the finally block frees,
                        // so its pixels are copied into a bitmap that owns its own memory before
                        // returning.
                        return bitmap.Clone(new Rectangle(Point.Empty, bitmap.Size), bitmap.PixelFormat);
                    }
                }
                finally
                {
                    // stop waiting for a buffer before the global buffer is freed
                    m_WantOne = false;

                    // always free the global buffer
                    Marshal.FreeCoTaskMem(m_ipBuffer);
                    m_ipBuffer = IntPtr.Zero;
                }
            }

            #region IDisposable Members

            /// <summary>
            /// disposes unmanaged resources
            /// </summary>
            public void Dispose()
            {
                // Only the wait handle is closed here; the sample grabber is not released.
                if (m_PictureReady != null)
                    m_PictureReady.Close();
            }

            #endregion
        }

        #endregion

        #region Members

        /// <summary>State of the interanl filter graph/state object</summary>
        protected GraphState graphState = GraphState.Null;

        #region Members set by the constructor

        private DShowDevice _device = null;
        private DsDevice videoDevice = null;
        private IFilterGraph2 graphBuilder = null;
        /// <summary>
        /// mediaControl, videoWindow and mediaEventEx are casts of graphBuilder, the same COM
        /// object, so destroyGraph releases graphBuilder only and just nulls the others.
        /// </summary>
        private IMediaControl mediaControl = null;
        private IVideoWindow videoWindow = null;
        private IMediaEventEx mediaEventEx = null;
        private ICaptureGraphBuilder2 captureGraphBuilder = null;
        private IAMStreamConfig videoStreamConfig = null;
        private IBaseFilter videoDeviceFilter = null;

        private SourceCollection videoSources = null;
        private PropertyPageCollection propertyPages = null;

        #endregion

        #region Callback members

        private ISampleGrabber sampleGrabber = null;
        private Listener listener;
        private Grabber grabber = null;
        private bool isPreviewRendered = false;
        
        #endregion
        #region State members

        /// <summary>Control to show video in</summary>
        private Control ctrlPreview = null;
        /// <summary>Position to show the video in</summary>
        private Rectangle rectPreview = Rectangle.Empty;

        private int eventCounter = 0;

        /// <summary>True if the current graph includes a preview (IVideoWindow)</summary>
        public bool IsPreviewing
        {
            get { return isPreviewRendered; }
        }
        #endregion
        #endregion
        #region Constructors
        /// <summary>
        /// Initializes the DShowCapture object (without Preview)
        /// </summary>
        public DShowCapture(DShowDevice dShowDevice,Control control)
        {
            // The control's handle is first used when the graph is rendered, not here.
            _device = dShowDevice;
            videoDevice = dShowDevice.Device;
            ctrlPreview = control;

           // Callbacks, etc
           listener = new Listener(new MessageCallBack(WndProc));

            // Make Graph but don't wire it up yet
            try
            {
                createGraph();
            }
            catch (Exception ex)
            {
                // Dispose null-checks each member, so it can release a partly built graph.
                Dispose();
                throw ex;
            }
 
        }

        #endregion
        #region IWebCam Implementation

        public IWebCamDevice WebCamDevice { get { return _device; } }

        public void SetPreviewPosition(Rectangle rect)
        {
            // Read only in SetupVideoWindow, so it takes effect at the next render; an empty
            // rectangle fills the control's client area.
            rectPreview = rect;
        }

        /// <summary>Make sure the filter graph interfaces are cleanly created</summary>
        private void createGraph()
        {
            // We already have a graph, bail out
            if ((graphState == GraphState.Created) || (graphState == GraphState.Rendered))
                return;

            //get a new instance of the initialized filter
            graphBuilder = (IFilterGraph2)new FilterGraph();
            captureGraphBuilder = (ICaptureGraphBuilder2)new CaptureGraphBuilder2();

            // Get the IMediaControl interface so we can play / pause / stop
            mediaControl = (IMediaControl)graphBuilder;

            // Get the IVideoWindow interface, so we can show/hide in the preview window and position within ctrlPreview
            videoWindow = (IVideoWindow)graphBuilder;

            // Get the IMediaEventEx interface, so we can get state change notifications
            mediaEventEx = (IMediaEventEx)graphBuilder;

            // Have it notify us of changes
            int hr = mediaEventEx.SetNotifyWindow(listener.Handle, DShowCapture.WM_GRAPHNOTIFY, IntPtr.Zero);
            // From here on the graph posts WM_GRAPHNOTIFY to the listener window; the listener has
            // to exist first, and reading Handle creates its window.
            DsError.ThrowExceptionForHR(hr);
            
            // Create empty SampleGrabber to be used for still image capture
            sampleGrabber = new SampleGrabber() as ISampleGrabber;
            // The grabber's media type has to be set before it is connected, so that the
            // connection negotiates RGB24, which is what CaptureBitmap assumes.
            ConfigureSampleGrabber();

            // Set Filter Graph to be used by CaptureGraphBuilder2
            hr = captureGraphBuilder.SetFiltergraph(graphBuilder);
            DsError.ThrowExceptionForHR(hr);

            // Create video source filter
            hr = graphBuilder.AddSourceFilterForMoniker(videoDevice.Mon, null, videoDevice.Name, out videoDeviceFilter);
            DsError.ThrowExceptionForHR(hr);

            // Get Stream Configuration (used for setting video sizes, channels)
            IPin pinOut = DsFindPin.ByCategory(videoDeviceFilter, PinCategory.Capture, 0 /* First */);
            // Null if the capture pin does not support IAMStreamConfig; FrameSize needs it.
            videoStreamConfig = pinOut as IAMStreamConfig;

            //add the grabber filter
            hr = graphBuilder.AddFilter(sampleGrabber as IBaseFilter, "Ds.NET Grabber");
            // Added before rendering so that RenderStream can connect the capture pin to it.
            DsError.ThrowExceptionForHR(hr);

            // Resetting the collections for this instance
            if (videoSources != null)
            {
                // Collections from an earlier graph refer to its filters, so they are dropped and
                // rebuilt on their next access.
                videoSources.Dispose();
            }
            videoSources = null;

            if (propertyPages != null)
            {
                propertyPages.Dispose();
            }
            propertyPages = null;

            // State is now "Created"
            graphState = GraphState.Created;
        }
        
        /// <summary>Connects the output streams of the videoSourceFilter to the renderer</summary>
        /// <remarks>We render the preview pin on the video filter, then connect
        /// the capture pin to the sample grabber</remarks>
        private void RenderGraph()
        {
            if (graphState == GraphState.Rendered)
                return;

            // Render Preview pin (from the Video Filter)
            int hr = captureGraphBuilder.RenderStream(PinCategory.Preview, MediaType.Video, videoDeviceFilter, null, null);
            // With no renderer given, the default video renderer is used, and the graph's
            // IVideoWindow drives it; if a device has no preview pin, the capture graph builder
            // splits the capture pin with a Smart Tee.
            DsError.ThrowExceptionForHR(hr);

            //render the capture pin from the video source filter and
            //connect the output of this pin to the Sample Grabber
            hr = captureGraphBuilder.RenderStream(PinCategory.Capture, MediaType.Video, videoDeviceFilter, null, sampleGrabber as IBaseFilter);
            // The grabber is passed as the sink, so the capture stream is connected through to it.
            DsError.ThrowExceptionForHR(hr);
            
            // Once the graph is rendered, we can set up the IVideoWindow
            SetupVideoWindow();

            // Set only after every step has succeeded; a failure leaves the state at Created, so
            // the next call renders again.
            graphState = GraphState.Rendered;
        }

        /// <summary>Setup the video window for preview</summary>
        /// <remarks>We want the window to capture the WM_GRAPHNOTIFY messages produced
        /// by DirectShow</remarks>
        private void SetupVideoWindow()
        {
            int hr = 0;

            // Set the video window to be a child of the main window
            hr = videoWindow.put_Owner(ctrlPreview.Handle);
            DsError.ThrowExceptionForHR(hr);

            // Set video window style
            hr = videoWindow.put_WindowStyle(WindowStyle.Child | WindowStyle.ClipSiblings | WindowStyle.ClipChildren);
            DsError.ThrowExceptionForHR(hr);
            
            // Position the video in the preview control
            if (rectPreview.IsEmpty)
            {
                // Uses the client size at render time; later resizes of the control do not move
                // the video.
                videoWindow.SetWindowPosition(0, 0, ctrlPreview.ClientSize.Width, ctrlPreview.ClientSize.Height);
            }
            else
            {
                videoWindow.SetWindowPosition(rectPreview.Left, rectPreview.Top, rectPreview.Width, rectPreview.Height);
            }

            //make the video window visible
            hr = videoWindow.put_Visible(OABool.True);
            DsError.ThrowExceptionForHR(hr);
        }
        /// <summary>
        /// Starts the still image preview
        /// </summary>
        public void StartPreview()
        {
            // Repeated calls do nothing until StopPreview has run.
            if (isPreviewRendered) return;
            RenderGraph();

            // Must follow RenderGraph, because the grabber only has a connected media type once
            // its input pin is connected.
            grabber.SaveGrabberVideoSizeInfo();
            int hr = mediaControl.Run();
            DsError.ThrowExceptionForHR(hr);
            // Set only after Run has succeeded.
            isPreviewRendered = true;
        }
        /// <summary>
        /// Stops the still image preview
        /// </summary>
        public void StopPreview()
        {
            if (!isPreviewRendered)
                return;

            if (mediaControl != null)
                mediaControl.Stop();

            // The graph stays rendered, so the next StartPreview runs it again without rebuilding
            // it and reads the frame size again.
            isPreviewRendered = false;
        }
        /// <summary>Frame rate and video size can only be adjusted while the driver is stopped</summary>
        public Size FrameSize
        {
            get 
            {
                return GetVideoSize();
            }
            set
            {
                SetVideoSize(value);
            }
        }
        /// <summary>
        /// Changes the device pin's format. The summary on FrameSize says the driver must be
        /// stopped; the grabber size is only read again at StartPreview.
        /// </summary>
        private void SetVideoSize(Size size)
        {
            int hr;

            // Get the current format info
            AMMediaType media;
            hr = videoStreamConfig.GetFormat(out media);
            DsError.ThrowExceptionForHR(hr);

            try
            {
                VideoInfoHeader v = new VideoInfoHeader();
                Marshal.PtrToStructure(media.formatPtr, v);

                v.BmiHeader.Width = size.Width;
                v.BmiHeader.Height = size.Height;
                // false overwrites the block in place; FreeAMMediaType in the finally block frees
                // it.
                Marshal.StructureToPtr(v, media.formatPtr, false);

                // Set the new format
                hr = videoStreamConfig.SetFormat(media);
                DsError.ThrowExceptionForHR(hr);
            }
            finally
            {
                // Frees the format block that GetFormat returned, even if SetFormat fails.
                DsUtils.FreeAMMediaType(media);
                media = null;
            }
        }

        private Size GetVideoSize()
        {
            int hr;

            // Get the current format info
            AMMediaType media;
            hr = videoStreamConfig.GetFormat(out media);
            DsError.ThrowExceptionForHR(hr);

            try
            {
                VideoInfoHeader v = new VideoInfoHeader();
                Marshal.PtrToStructure(media.formatPtr, v);
                return new Size(v.BmiHeader.Width, v.BmiHeader.Height);
            }
            finally
            {
                DsUtils.FreeAMMediaType(media);
                media = null;
            }
        }

        /// <summary>
        /// Setup the Sample grabber to capture still images from the device
        /// </summary>
        private void ConfigureSampleGrabber()
        {
            // Set the media type to Video/RBG24
            AMMediaType media = new AMMediaType();
            int hr;

            // A partial media type with no format block, so the grabber accepts RGB24 video of any
            // frame size.
            media.majorType = MediaType.Video;
            media.subType = MediaSubType.RGB24;
            media.formatType = FormatType.VideoInfo;
            hr = sampleGrabber.SetMediaType(media);
            DsError.ThrowExceptionForHR(hr);

            DsUtils.FreeAMMediaType(media);
            media = null;

            // Configure the samplegrabber
            grabber = new Grabber(sampleGrabber);
            // 1 selects BufferCB, which receives a raw pointer to each frame.
            hr = sampleGrabber.SetCallback(grabber, 1);
            DsError.ThrowExceptionForHR(hr);
        }

        /// <summary>Returns an image containing the current captured content of the current video source</summary>
        /// <returns>A System.Drawing.Bitmap of the current captured still image</returns>
        public Bitmap CaptureBitmap()
        {
            // Blocks for up to 9 seconds and needs a running preview; without one it ends in a
            // timeout exception.
            return grabber.CaptureBitmap();
        }
        #endregion

        /// <summary>
        /// Called when a message is posted to the proxy window from DirectShow
        /// Use:
        ///   1: Allows our preview window to process window messages
        ///   2: Gets notification of GraphEvents (Video removed, etc)
        /// </summary>
        /// <param name="m">Win32 window message</param>
        private void WndProc(ref Message m)
        {
            // Runs on the listener's thread. Every message is forwarded to the video window, not
            // only graph notifications.
            switch (m.Msg)
            {
                case WM_GRAPHNOTIFY:
                    HandleGraphEvent();
                    break;
            }
            // Pass this message to the video window
            if (videoWindow != null)
                videoWindow.NotifyOwnerMessage(m.HWnd, m.Msg, m.WParam, m.LParam);
        }   

        /// <summary>Examine any events generated by the Graph</summary>
        public void HandleGraphEvent()
        {
            int hr = 0;

            // Make sure that we don't access the media event interface
            // after it has already been released.
            if (mediaEventEx == null)
                return;

            // Counted per notification message, not per event; it only prefixes the trace lines.
            eventCounter++;
            EventCode eventCode;
            IntPtr param1, param2;
            bool hadEvent = false;

            // Process all queued events
            while (mediaEventEx.GetEvent(out eventCode, out param1, out param2, 0) == 0)
            {
                hadEvent = true;
                // Free memory associated w/ callback, since we're not using it
                OnTrace("{0,3} - MediaEventEx : {1,-20}  {2,10} {3,10}", eventCounter, eventCode, param1, param2);
                // Every event returned by GetEvent has its parameters freed, whether or not they
                // are used.
                hr = mediaEventEx.FreeEventParams(eventCode, param1, param2);
                DsError.ThrowExceptionForHR(hr);
            }
            // The preview control is refreshed once per batch, and only if an event was read.
            if (hadEvent && (ctrlPreview != null))
                ctrlPreview.Refresh();
        }

        #region Source/Property Accessors
        /// <summary>
        ///  Retrieves the PropertyPageCollection of the source 
        /// </summary>
        public PropertyPageCollection PropertyPages
        {
            get 
            {
                // Stays null if construction throws, and construction is tried again on the next
                // access.
                if (propertyPages==null)
                {
                    try
                    {
                        // get the property pages
                        propertyPages = new PropertyPageCollection(captureGraphBuilder, videoDeviceFilter, VideoSources);
                    }
                    catch (Exception)
                    {
                        // Support exceptions should be thrown by source properties
                    }
                }
                return propertyPages;
            }
        }

        /// <summary>
        /// Gets/sets the current video source
        /// </summary>
        public Source VideoSource
        {
            get { return VideoSources.CurrentSource; }
            set { VideoSources.CurrentSource = value; }
        }

        /// <summary>
        /// Gets the collection of available video sources
        /// </summary>
        public SourceCollection VideoSources
        {
            get
            {
                if (videoSources==null)
                {
                    try
                    {
                        // get the source collection
                        if (captureGraphBuilder != null)
                        {
                            videoSources = new SourceCollection(captureGraphBuilder, videoDeviceFilter);
                        }
                        else
                        {
                            // With no capture graph builder the collection is empty.
                            videoSources = new SourceCollection();
                        }
                    }
                    catch (Exception)
                    {
                        // Support exceptions should be thrown by the VideoSource.Demux
                    }
                }
                return videoSources;
            }
        }
        #endregion

        #region Cleanup Members

        /// <summary>Clean up interfaces</summary>
        protected void destroyGraph()
        {
            // Derender the graph
            try
            {
                derenderGraph();
            }
            catch { }

            // Even if the above call failed, try to clean up as much as we can
            // The user may have disconnected their USB camera, which would
            // cause a subsequent derender to fail.  Thus we need to clean up
            // as much as we can

            graphState = GraphState.Null;

            if (mediaEventEx != null)
            {
                // Detaches the notify window so the graph stops posting to the listener that
                // Dispose has already destroyed.
                mediaEventEx.SetNotifyWindow(IntPtr.Zero, DShowCapture.WM_GRAPHNOTIFY, IntPtr.Zero);
            }

            if (videoDeviceFilter != null)
            {
                graphBuilder.RemoveFilter(videoDeviceFilter);
            }
            // Dispose the source and property page collections
            if (videoSources != null)
            {
                videoSources.Dispose();
            }
            videoSources = null;

            if (propertyPages != null)
            {
                propertyPages.Dispose();
            }
            propertyPages = null;

            // Release and zero pointers
            if (graphBuilder != null)
            {
                // This release also covers mediaControl, videoWindow and mediaEventEx, which are
                // the same object.
                if (Marshal.IsComObject(graphBuilder)) Marshal.ReleaseComObject(graphBuilder);
            }
            graphBuilder = null;

            if (captureGraphBuilder != null)
            {
                if (Marshal.IsComObject(captureGraphBuilder)) Marshal.ReleaseComObject(captureGraphBuilder);
            }
            captureGraphBuilder = null;

            if (videoDeviceFilter != null)
            {
                if (Marshal.IsComObject(videoDeviceFilter)) Marshal.ReleaseComObject(videoDeviceFilter);
            }
            videoDeviceFilter = null;

            mediaControl = null;
            videoWindow = null;
            mediaEventEx = null;

            // Collect ourselves
            GC.Collect();
            // COM objects still held by wrappers that were not released explicitly are let go now,
            // rather than at some later collection.
            GC.WaitForPendingFinalizers();
        }

        /// <summary>Tear down everything downstream of the capture filter</summary>
        protected void derenderGraph()
        {
            // Stop the graph
            if (mediaControl != null)
                mediaControl.Stop();

            // Free our video window
            if (videoWindow != null)
            {
                // The window is hidden and detached from ctrlPreview before the graph is torn
                // down; nulling it stops WndProc from forwarding messages.
                videoWindow.put_Visible(OABool.False);
                videoWindow.put_Owner(IntPtr.Zero);
                videoWindow = null;
            }

            // Destroy the graph downstream of our capture filters
            if (graphState == GraphState.Rendered)
            {
                graphState = GraphState.Created;

                if (videoDeviceFilter != null)
                {
                    // Removes the renderer, the grabber and any filters in between; the device
                    // filter itself stays in the graph.
                    removeDownstream(videoDeviceFilter, true);
                }
            }
        }

        /// <summary>Remove and release everything downstream of the given filter</summary>
        /// <param name="filter">Filter which has downstream filters to remove</param>
        /// <param name="removeFirstFilter">Not used</param>
        /// <remarks>I can't figure out why, but I need to release and re-create the Video source filter
        /// every time I run the graph.  If don't, then I get a lot of frames with the same timestamp,
        /// in addition to the black areas.
        /// </remarks>
        protected void removeDownstream(IBaseFilter filter, bool removeFirstFilter)
        {
            // Remove and release anything connected to this filter

            // Get pins
            IEnumPins iePins;
            int hr = filter.EnumPins(out iePins);

            // Reset the enumerator just to be safe
            iePins.Reset();

            // Walk the pins looking for connections
            if ((hr == 0) && (iePins != null))
            {
                // Next fetches one pin per call; the loop ends when it stops returning S_OK.
                IPin[] oPins = new IPin[1];

                // Walk the list of pins
                do
                {
                    // Get the next pin
                    hr = iePins.Next(1, oPins, IntPtr.Zero);

                    // Did we get one?
                    if ((hr == 0) && (oPins[0] != null))
                    {
                        IPin pinTo = null;

                        // Is this pin connected to anything?
                        oPins[0].ConnectedTo(out pinTo);

                        if (pinTo != null)
                        {
                            // Get info on the pin we are connected to
                            PinInfo pInfo = new PinInfo();
                            // Only connections to input pins are followed, so the walk only goes
                            // downstream.
                            hr = pinTo.QueryPinInfo(out pInfo);

                            // And there was much rejoicing
                            if ((hr == 0) && pInfo.dir == PinDirection.Input)
                            {
                                // Remove everything downstream from this filter
                                removeDownstream(pInfo.filter, true);

                                // Remove and release this filter
                                graphBuilder.Disconnect(pinTo);
                                // The recursion above runs first, so filters are removed from the
                                // far end back. Disconnect acts on one pin, so both ends are
                                // disconnected.
                                graphBuilder.Disconnect(oPins[0]);
                                graphBuilder.RemoveFilter(pInfo.filter);
                                
                            }

                            // QueryPinInfo adds a reference to the filter, so it is released for
                            // every connected pin.
                            if (Marshal.IsComObject(pInfo.filter)) Marshal.ReleaseComObject(pInfo.filter);
                            if (Marshal.IsComObject(pinTo)) Marshal.ReleaseComObject(pinTo);
                        }

                        // And release the pin
                        if (Marshal.IsComObject(oPins[0])) Marshal.ReleaseComObject(oPins[0]);
                    }

                    // Clean up
                } while (hr == 0);

                // Release the enumerator
                if (Marshal.IsComObject(iePins)) Marshal.ReleaseComObject(iePins);
                iePins = null;
            }
        }

        /// <summary>
        /// Releases all which our capture filter requires
        /// </summary>
        public void Dispose()
        {
            // Cleared first so that a graph event handled during cleanup does not refresh the
            // control.
            ctrlPreview = null;

            if (listener != null)
            {
                listener.Dispose();
                listener = null;
            }

            if (grabber != null)
            {
                grabber.Dispose();
                grabber = null;
            }

            // Clean up after the filter graph
            destroyGraph();
        }

        #endregion
    }

}
