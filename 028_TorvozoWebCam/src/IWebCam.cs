/*
 * Declares a disposable webcam contract for frame size, preview state and still bitmaps, plus a
 * device contract that builds one for a Windows Forms control.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Torvozo.WebCam
{
    public interface IWebCam : IDisposable
    {
        IWebCamDevice WebCamDevice { get;}
        
        Size FrameSize { get; set;}

        bool IsPreviewing { get; }
        void StartPreview();

        Bitmap CaptureBitmap();
    }

    public interface IWebCamDevice
    {
        int Index { get; }

        string Name { get; }

        IWebCam CreateWebCam(Control control);
    }
}
