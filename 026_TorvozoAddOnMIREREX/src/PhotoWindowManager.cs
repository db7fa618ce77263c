using TorvoZo.Resources;
using TorvoZo.Windows.Forms;
using Torvozo.WebCam;
using Torvozo.Internationalization;

namespace Torvozo.AddOnMIREREX
{
    /// <summary>
    /// WindowManager for the Camera.
    /// </summary>
    public class PhotoWindowManager : SecondaryWindowManager
    {
        // text source number of the localization database
        private const int _cLocalizationDomain = 0;

        // corresponds with the text table of the localization database
        private enum LocalizationEnum
        {
            TitleBar = 0, // Picture Editor
            Definition = 1, // Edit Picture
        }
        
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        #region fields
        /// <summary>
        /// Icon of the FormWindow
        /// </summary>
        private System.Drawing.Icon _defaultIcon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.Picture-New");

        private System.Drawing.Image _defaultImage = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Picture-New", 32, 32);
        #endregion

        #region ctor

        /// <summary>
        /// Initializes a new instance of the WindowManager
        /// </summary>
        public PhotoWindowManager():
            base()
        {
            TitleIcon = _defaultIcon;
            TitleText = FindMessage(LocalizationEnum.TitleBar);
            // No header text is set for the editor window.
            ControlHeader = string.Empty;
            DefinitionImage = _defaultImage;
            DefinitionText = FindMessage(LocalizationEnum.Definition);
        }
        #endregion

        #region protected methods

        protected override void Dispose(bool disposing)
        {
            // The icon and image are disposed only once, on an explicit Dispose, and only if they
            // were loaded.
            if (!Disposed)
            {
                if (disposing)
                {
                    // Dispose managed resources
                    if (_defaultIcon != null)
                    {
                        _defaultIcon.Dispose();
                    }
                    if (_defaultImage != null)
                    {
                        _defaultImage.Dispose();
                    }
                }
            }
            base.Dispose(disposing);
        }

        #endregion
    }
}
