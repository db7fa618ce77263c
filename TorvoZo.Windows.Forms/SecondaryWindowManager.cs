using System;
using System.Drawing;

namespace TorvoZo.Windows.Forms
{
    /// <summary>
    /// Describes a secondary window of the application: the icon and text of its title bar, the
    /// header over its control, and the image and text that define it. A derived manager sets them
    /// and releases what it made in Dispose(bool).
    /// </summary>
    public class SecondaryWindowManager : IDisposable
    {
        public Icon TitleIcon { get; set; }
        public string TitleText { get; set; }
        public string ControlHeader { get; set; }
        public Image DefinitionImage { get; set; }
        public string DefinitionText { get; set; }

        /// <summary>True once Dispose has run.</summary>
        public bool Disposed { get; private set; }

        public void Dispose()
        {
            Dispose(true);
        }

        protected virtual void Dispose(bool disposing)
        {
            Disposed = true;
        }
    }
}
