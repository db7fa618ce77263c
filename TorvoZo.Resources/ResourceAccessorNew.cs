using System.Drawing;

namespace TorvoZo.Resources
{
    /// <summary>
    /// Gives the suite's shared icons and images by name (e.g. "TorvoZo.Resources.Actions.Load").
    /// Placeholder: the images are not in the repository, so each name gives a blank (transparent)
    /// image of the asked size. Each call gives a new image, which the caller disposes.
    /// </summary>
    public class ResourceAccessorNew
    {
        private const int _cIconSize = 32;

        public static ResourceAccessorNew MyInstance { get; } = new ResourceAccessorNew();

        private ResourceAccessorNew()
        {
        }

        public Bitmap GetBitmap(string name, int width, int height)
        {
            return new Bitmap(width, height);
        }

        public Icon GetIcon(string name)
        {
            using (Bitmap bitmap = GetBitmap(name, _cIconSize, _cIconSize))
            {
                return Icon.FromHandle(bitmap.GetHicon());
            }
        }
    }
}
