using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using DirectShowLib;

namespace Torvozo.WebCam
{
    /// <summary>
    /// The video inputs of a capture device, read from the crossbar upstream of its filter. A device
    /// without a crossbar has no inputs to choose from: the collection is empty and CurrentSource null.
    /// </summary>
    public class SourceCollection : IEnumerable<Source>, IDisposable
    {
        /// <summary>Physical connector types below this one are video connectors, the others audio.</summary>
        private const int AudioConnectorTypes = 0x1000;

        private readonly List<Source> _sources = new List<Source>();
        private IAMCrossbar _crossbar;
        private int _videoOutput = -1;

        public SourceCollection()
        {
        }

        public SourceCollection(ICaptureGraphBuilder2 graphBuilder, IBaseFilter deviceFilter)
        {
            object found;
            if (graphBuilder.FindInterface(FindDirection.UpstreamOnly, MediaType.Video, deviceFilter, typeof(IAMCrossbar).GUID, out found) != 0)
                return;
            _crossbar = found as IAMCrossbar;
            if (_crossbar == null)
                return;

            int outputs, inputs, related;
            PhysicalConnectorType type;
            DsError.ThrowExceptionForHR(_crossbar.get_PinCounts(out outputs, out inputs));
            for (int i = 0; i < outputs && _videoOutput < 0; i++)
            {
                DsError.ThrowExceptionForHR(_crossbar.get_CrossbarPinInfo(false, i, out related, out type));
                if ((int)type < AudioConnectorTypes)
                    _videoOutput = i;
            }
            for (int i = 0; i < inputs; i++)
            {
                DsError.ThrowExceptionForHR(_crossbar.get_CrossbarPinInfo(true, i, out related, out type));
                if ((int)type < AudioConnectorTypes)
                    _sources.Add(new Source(i, type));
            }
        }

        /// <summary>The crossbar the sources are read from, or null.</summary>
        internal IAMCrossbar Crossbar { get { return _crossbar; } }

        /// <summary>The input routed to the video output; setting it routes the given input there.</summary>
        public Source CurrentSource
        {
            get
            {
                if (_crossbar == null || _videoOutput < 0)
                    return null;
                int input;
                DsError.ThrowExceptionForHR(_crossbar.get_IsRoutedTo(_videoOutput, out input));
                return _sources.Find(s => s.InputPin == input);
            }
            set
            {
                DsError.ThrowExceptionForHR(_crossbar.Route(_videoOutput, value.InputPin));
            }
        }

        public IEnumerator<Source> GetEnumerator()
        {
            return _sources.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        public void Dispose()
        {
            _sources.Clear();
            if (_crossbar != null && Marshal.IsComObject(_crossbar))
                Marshal.ReleaseComObject(_crossbar);
            _crossbar = null;
        }
    }
}
