using System.Drawing;
using System.Windows.Forms;

namespace Torvozo.AddOnMIREREX
{
    /// <summary>
    /// The add-on's entry, as the host application (not in the repository) calls it: opens the
    /// "Picture Editor" window that PhotoWindowManager describes, with a ControlPhoto showing the
    /// photo given (or none), and starts its camera. Closing the window stops the camera and
    /// releases the manager. The host reads the control's Photo and PhotoChanged.
    /// </summary>
    public static class PhotoAddOn
    {
        public static ControlPhoto ShowPhotoWindow(IWin32Window owner, Image originalPhoto)
        {
            PhotoWindowManager manager = new PhotoWindowManager();
            ControlPhoto control = new ControlPhoto(originalPhoto);
            control.Dock = DockStyle.Fill;
            Form window = new Form();
            window.Icon = manager.TitleIcon;
            window.Text = manager.TitleText;
            window.ClientSize = control.Size;
            window.Controls.Add(control);
            window.Disposed += delegate { manager.Dispose(); };
            window.Show(owner);
            control.StartCamera();
            return control;
        }
    }
}
