/*
 * Gathers the property pages of a capture device's DirectShow objects in a fixed order. The device
 * filter comes first, then the video capture pin if the graph builder finds one, then the crossbar
 * when a source collection is given. Add keeps an object only if it implements
 * ISpecifyPropertyPages, so the list holds between zero and three pages.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using DirectShowLib;

namespace Torvozo.WebCam
{
    /// <summary>
    /// The driver's property pages of a capture device: those of its filter, of its video capture pin
    /// and of its crossbar, each where it offers pages.
    /// </summary>
    public class PropertyPageCollection : IEnumerable<PropertyPage>, IDisposable
    {
        private readonly List<PropertyPage> _pages = new List<PropertyPage>();

        public PropertyPageCollection(ICaptureGraphBuilder2 graphBuilder, IBaseFilter videoDeviceFilter, SourceCollection videoSources)
        {
            Add("Video Capture Device", videoDeviceFilter);

            object capturePin;
            // FindInterface returns 0 (S_OK) on success. Any other result skips the pin without
            // throwing.
            if (graphBuilder.FindInterface(PinCategory.Capture, MediaType.Video, videoDeviceFilter, typeof(IAMStreamConfig).GUID, out capturePin) == 0)
                Add("Video Capture Pin", capturePin);

            if (videoSources != null)
                Add("Video Crossbar", videoSources.Crossbar);
        }

        private void Add(string name, object owner)
        {
            // A null owner, such as the Crossbar of a SourceCollection that found none, fails the
            // cast and is left out.
            ISpecifyPropertyPages pages = owner as ISpecifyPropertyPages;
            if (pages != null)
                _pages.Add(new PropertyPage(name, pages));
        }

        public IEnumerator<PropertyPage> GetEnumerator()
        {
            return _pages.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        public void Dispose()
        {
            _pages.Clear();
        }
    }
}
