/*
 * A user control for getting a 210 by 240 pixel photo from a live camera preview, an image file,
 * the clipboard or drag and drop, and then copying, saving or clearing it. StartCamera picks a
 * capture device from the shared static Camera settings and renders its preview into panelPreview.
 * SetVideoSize then shifts that panel so the middle 210x240 part of the frame shows through
 * panelCapture. Camera captures are cropped to that area, while images from files, the clipboard
 * or drag and drop are scaled by ResizePhoto. Every image reaches the Photo setter, which disposes
 * the previous image, refreshes the shown copy and caption, and raises PhotoChanged. StopCamera
 * releases the device when the parent form closes, when the control loses its form, and on
 * disposal.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using Torvozo.WebCam;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using TorvoZo.Windows.Forms;
using GDevice;
using Torvozo.Internationalization;

namespace Torvozo.AddOnMIREREX
{
    public class ControlPhoto : UserControl
    {
        #region constants

        // text source number of the localization database
        private const int _cLocalizationDomain = 1;

        // corresponds with the text table of the localization database
        private enum LocalizationEnum
        {
            Video = 0, // Video
            Photo = 1, // Photo
            Capture = 2, // Capture
            Load = 3, // Load
            SaveAs = 4, // Save As...
            Copy = 5, // Copy
            Paste = 6, // Paste
            Remove = 7, // Remove
            OpenFileDialogTitle = 8, // Loading Picture
            SaveFileDialogTitle = 9, // Saving Picture
            ImageFiles = 10, // Image Files
        };
        /// <summary>
        /// Casts the enum member to its text number and looks it up in domain _cLocalizationDomain
        /// of the database that MyLocalization names, so adding a member needs a matching entry in
        /// that table.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        /// <summary>
        /// Target photo size in pixels. It is used for the capture crop, as the bounds in
        /// ResizePhoto, and for the designer height of the button panel.
        /// </summary>
        private const int _cPhotoWidth = 210;
        private const int _cPhotoHeight = 240;

        #endregion constants

        #region private fields

        /// <summary>
        /// Static, so it is created once when the class is first used and shared by every instance.
        /// </summary>
        private static GGDevice GDev = new GDevGlobal().GDev;
        private static GCamera _camera = null;
        /// <summary>
        /// Built on first access and then shared by all instances. It falls back to a default
        /// GCamera when GDev.Init fails or FindCamera returns false, so later reads never repeat
        /// the device search.
        /// </summary>
        private static GCamera Camera
        {
            get
            {
                if (_camera != null) { return _camera; }
                _camera = new GCamera();
                if (GDev.Init())
                {
                    if (GDev.FindCamera(ref _camera) == false)
                    {
                        _camera = new GCamera();
                    }
                }
                return _camera;
            }
        }

        /// <summary>
        /// An optional image given when created new.
        /// If not set an empty image is shown.
        /// </summary>
        private Image _originalPhoto;
        /// <summary>
        /// The area of the video frame that is captured.
        /// </summary>
        private Rectangle _rectCapture;
        /// <summary>
        /// The parent window for shutting down the camera on closing.
        /// </summary>
        private Form _myParent;
        /// <summary>
        /// For capturing.
        /// </summary>
        private IWebCam _cam;
        /// <summary>
        /// Informs if the photo has changed.
        /// </summary>
        public event EventHandler PhotoChanged;
        /// <summary>
        /// The current photo of this control.
        /// </summary>
        private Image _photo;

        #endregion private fields

        #region properties

        /// <summary>
        /// Outside code can only read this; all assignments go through the private setter, which
        /// also keeps the panel and caption in step.
        /// </summary>
        public Image Photo
        {
            get { return _photo; }
            private set
            {
                // The outgoing image is disposed unless it is the one passed to the constructor,
                // which the caller still owns and may go on using.
                if (Photo != null)
                {
                    if (_originalPhoto != null && Photo == _originalPhoto)
                    {
                        // original is disposed by owner.
                    }
                    else
                    {
                        Photo.Dispose();
                    }
                }

                _photo = value;

                // The panel gets its own Bitmap copy, so Photo can be disposed or replaced without
                // the panel drawing a disposed image; the old copy is freed first.
                if (panelCapturedPhoto.BackgroundImage != null)
                {
                    panelCapturedPhoto.BackgroundImage.Dispose();
                    panelCapturedPhoto.BackgroundImage = null;
                }
                if (Photo != null)
                {
                    panelCapturedPhoto.BackgroundImage = new Bitmap(Photo);
                }
                else
                {
                    panelCapturedPhoto.BackgroundImage = null;
                }
                // For example, a 210x240 photo at 300 by 300 dpi appends " 210x240 [300dpi]", and
                // at 300 by 96 dpi it appends " 210x240 [300x96 dpi]".
                labelPicture.Text = FindMessage(LocalizationEnum.Photo) + LocalizedText.Colon;
                if (Photo != null)
                {
                    labelPicture.Text += ' ' + Photo.Width.ToString() + 'x' + Photo.Height.ToString();
                    labelPicture.Text += " [" + Photo.HorizontalResolution.ToString("0");
                    if (Photo.HorizontalResolution != Photo.VerticalResolution)
                    {
                        labelPicture.Text += 'x' + Photo.VerticalResolution.ToString("0") + " ";
                    }
                    labelPicture.Text += "dpi]";
                }
                // Raised after every assignment, including null and the constructor's original
                // image.
                if (PhotoChanged != null) PhotoChanged(this, EventArgs.Empty);
            }
        }

        #endregion properties

        #region public methods

        /// <summary>
        /// Can be called again while a camera is open; after the panel checks, it returns at once
        /// when _cam is already set.
        /// </summary>
        public void StartCamera()
        {
            CheckPanelSize(panelCapture);
            CheckPanelSize(panelCapturedPhoto);

            if (_cam != null) return;
            // Capture stays disabled while the device opens. When no device is listed, the method
            // returns here with _cam null and the button still disabled.
            buttonCapture.Enabled = false;
            try
            {
                IWebCamDevice[] devices;
                if (Camera.DirectShow)
                {
                    devices = DShowDevice.GetAllDevices();
                }
                else
                {
                    devices = VfwDevice.GetAllDevices();
                }
                if (devices == null || devices.Length == 0) return;
                IWebCamDevice dev = null;
                // Prefers the device whose Index equals the configured NumDriver and otherwise
                // takes the first one listed.
                foreach (IWebCamDevice device in devices)
                {
                    if (device.Index == Camera.NumDriver)
                    {
                        dev = device;
                        break;
                    }
                }
                if (dev == null)
                {
                    dev = devices[0];
                }
                // The preview is drawn into panelPreview. The frame size is set, and the crop
                // rectangle derived, before the preview starts.
                _cam = dev.CreateWebCam(panelPreview);
                SetVideoSize();
                _cam.StartPreview();
            }
            catch
            {
                // Any failure while creating or starting the camera disposes whatever was opened,
                // leaving _cam null and Capture disabled.
                StopCamera();
            }
            buttonCapture.Enabled = _cam != null;
        }
        /// <summary>
        /// With no open camera this only disables Capture. Errors from Dispose are swallowed, so
        /// _cam is cleared either way.
        /// </summary>
        public void StopCamera()
        {
            if (_cam != null)
            {
                try
                {
                    _cam.Dispose();
                }
                catch
                {
                }
                _cam = null;
            }
            buttonCapture.Enabled = false;
        }
        #endregion public methods

        #region private methods

        private void CheckPanelSize(Control ctrl)
        {
        }

        /// <summary>
        /// Only DirectShow captures are asked for a size: 320x240 first, then 360x288. The size
        /// actually read back decides the crop, with 320x240 assumed if it cannot be read.
        /// </summary>
        private void SetVideoSize()
        {
            if (_cam is DShowCapture)
            {
                try
                {
                    _cam.FrameSize = new Size(320, _cPhotoHeight);
                }
                catch
                {
                    try
                    {
                        _cam.FrameSize = new Size(360, 288);
                    }
                    catch
                    {
                    }
                }
            }
            Size sze;
            try
            {
                sze = _cam.FrameSize;
            }
            catch
            {
                sze = new Size(320, _cPhotoHeight);
            }
            // Centres the photo area in the frame. For 320x240 the rectangle is (55,0,210,240) and
            // the preview sits at (-55,0); for 360x288 it is (75,24), so the preview moves to
            // (-75,-24).
            _rectCapture = new Rectangle((sze.Width - _cPhotoWidth) / 2, (sze.Height - _cPhotoHeight) / 2, _cPhotoWidth, _cPhotoHeight);
            panelPreview.Size = sze;
            panelPreview.Location = new Point(-_rectCapture.Left, -_rectCapture.Top);
        }
        #endregion private methods

        #region eventhandler

        /// <summary>
        /// Unhooks the previous form before hooking the new one, so a control moved between forms
        /// is neither notified by the old form nor subscribed twice. With no form, the camera is
        /// stopped.
        /// </summary>
        protected override void OnParentChanged(EventArgs e)
        {
            base.OnParentChanged(e);
            if (_myParent != null)
            {
                _myParent.FormClosed -= new FormClosedEventHandler(MyParent_FormClosed);
            }
            _myParent = ParentForm;
            if (_myParent != null)
            {
                _myParent.FormClosed += new FormClosedEventHandler(MyParent_FormClosed);
            }
            else
            {
                StopCamera();
            }
        }
        void MyParent_FormClosed(object sender, FormClosedEventArgs e)
        {
            StopCamera();
        }

        /// <summary>
        /// Any failure, including no open camera, leaves img null, and the photo stays unchanged.
        /// </summary>
        private void buttonCapture_Click(object sender, EventArgs e)
        {
            Bitmap img = null;
            try
            {
                img = _cam.CaptureBitmap();
            }
            catch
            {
            }
            if (img == null) return;
            // The source rectangle and target are both 210x240, so this copies the centred area
            // one to one rather than scaling it.
            Bitmap img2 = new Bitmap(_cPhotoWidth, _cPhotoHeight);
            using (Graphics gr = Graphics.FromImage(img2))
            {
                gr.InterpolationMode = InterpolationMode.HighQualityBicubic;
                gr.DrawImage(img, new Rectangle(0, 0, img2.Width, img2.Height), _rectCapture, GraphicsUnit.Pixel);
            }
            // 300 dpi, the same resolution that ResizePhoto gives, so every new photo carries it.
            img2.SetResolution(300.0f, 300.0f);
            Photo = img2;
        }
        private void buttonCopy_Click(object sender, EventArgs e)
        {
            if (Photo == null) return;
            // Clears the clipboard first so that no older formats stay beside the new image.
            Clipboard.Clear();
            Clipboard.SetImage(Photo);
        }
        private void buttonPaste_Click(object sender, EventArgs e)
        {
            // Image data takes precedence over a file list, and only the first listed file is
            // used. The clipboard image is disposed after ResizePhoto has drawn it into a new
            // bitmap.
            if (Clipboard.ContainsImage())
            {
                using (Image img = Clipboard.GetImage())
                {
                    Photo = ResizePhoto(img);
                }
            }
            else if (Clipboard.ContainsFileDropList())
            {
                System.Collections.Specialized.StringCollection strs = Clipboard.GetFileDropList();
                if (strs != null && strs.Count > 0)
                {
                    UpdatePhotoFromFile(strs[0]);
                }
            }
        }
        private void buttonLoad_Click(object sender, EventArgs e)
        {
            using (OpenFileDialog openfiledialog = new OpenFileDialog())
            {
                openfiledialog.Multiselect = false;
                openfiledialog.Filter =
                      "Bitmap (*.bmp)|*.bmp"
                    + "|Jpeg (*.jpg)|*.jpg"
                    + "|Gif (*.gif)|*.gif"
                    + "|Png (*.png)|*.png"
                    + '|' + FindMessage(LocalizationEnum.ImageFiles) + " (*.bmp,*.jpg,*.gif,*.png)|*.bmp;*.jpg;*.gif;*.png";
                // FilterIndex is 1-based, so 2 preselects Jpeg in the filter list above.
                openfiledialog.FilterIndex = 2;
                openfiledialog.Title = FindMessage(LocalizationEnum.OpenFileDialogTitle);
                if (openfiledialog.ShowDialog() == DialogResult.OK)
                {
                    UpdatePhotoFromFile(openfiledialog.FileName);
                }
            }
        }

        /// <summary>
        /// The encoder follows the chosen filter rather than the typed extension, so "a.png" saved
        /// with the Jpeg filter gets JPEG data.
        /// </summary>
        private void buttonSaveAs_Click(object sender, EventArgs e)
        {
            using (SaveFileDialog savefiledialog = new SaveFileDialog())
            {
                savefiledialog.Filter =
                      "Bitmap (*.bmp)|*.bmp"
                    + "|Jpeg (*.jpg)|*.jpg"
                    + "|Gif (*.gif)|*.gif"
                    + "|Png (*.png)|*.png";
                savefiledialog.FilterIndex = 2;
                savefiledialog.Title = FindMessage(LocalizationEnum.SaveFileDialogTitle);
                if (savefiledialog.ShowDialog() != DialogResult.OK || string.IsNullOrEmpty(savefiledialog.FileName)) return;

                // OpenFile creates or truncates the chosen file before anything is written.
                FileStream fs = (FileStream)savefiledialog.OpenFile();
                try
                {
                    switch (savefiledialog.FilterIndex)
                    {
                        case 1: Photo.Save(fs, ImageFormat.Bmp);
                            break;
                        case 2: Photo.Save(fs, ImageFormat.Jpeg);
                            break;
                        case 3: Photo.Save(fs, ImageFormat.Gif);
                            break;
                        case 4: Photo.Save(fs, ImageFormat.Png);
                            break;
                    }
                    fs.Close();
                }
                catch (Exception ex)
                {
                    StandardMessageBoxParameter par = new StandardMessageBoxParameter();
                    par.Owner = ParentForm;
                    if (ParentForm != null)
                    {
                        par.Caption = ParentForm.Text;
                    }
                    par.StandardMessageBoxIcon = StandardMessageBoxIcon.Information;
                    par.Text = ex.Message;
                    par.StandardMessageBoxButtons = StandardMessageBoxButtons.OK;
                    par.StandardDefaultButton = StandardMessageBoxButtons.OK;
                    StandardMessageBox.Show(par);
                }
                finally
                {
                    // Runs after the Close in the try block too; closing an already closed
                    // FileStream has no effect.
                    if (fs != null)
                    {
                        fs.Close();
                        fs.Dispose();
                    }
                }
            }
        }
        /// <summary>
        /// Through the setter this disposes the current image unless it is the original, clears the
        /// panel and raises PhotoChanged.
        /// </summary>
        private void buttonRemove_Click(object sender, EventArgs e)
        {
            Photo = null;
        }

        /// <summary>
        /// Only bitmaps and file lists are accepted. Anything else gets no drop effect, so DragDrop
        /// is not raised for it.
        /// </summary>
        private void panelCapturedPhoto_DragEnter(object sender, DragEventArgs e)
        {
            if (e.Data.GetDataPresent(DataFormats.Bitmap) || e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                e.Effect = DragDropEffects.Copy;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }
        }
        /// <summary>
        /// Bitmap data is preferred over a file list, as in buttonPaste_Click.
        /// </summary>
        private void panelCapturedPhoto_DragDrop(object sender, DragEventArgs e)
        {
            if (e.Data.GetDataPresent(DataFormats.Bitmap))
            {
                Image picBox = (Image)e.Data.GetData(DataFormats.Bitmap);
                using (picBox)
                {
                    Photo = ResizePhoto(picBox);
                }
            }
            else if (e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                // FileDrop data may be one string or an array, and only its first path is used.
                // Other types leave the path empty, which UpdatePhotoFromFile ignores.
                string filePath = string.Empty;
                object obj = e.Data.GetData(DataFormats.FileDrop);

                if (obj is string)
                {
                    filePath = obj.ToString();
                }
                else if (obj is string[])
                {
                    filePath = ((string[])obj)[0];
                }
                UpdatePhotoFromFile(filePath);
            }
        }

        /// <summary>
        /// Empty or missing paths are ignored. Read or decode errors are swallowed and leave Photo
        /// unchanged. The stream stays open until ResizePhoto has copied the image, because an
        /// image loaded from a stream needs that stream while it is in use.
        /// </summary>
        private void UpdatePhotoFromFile(string filePath)
        {
            if (!String.IsNullOrEmpty(filePath) && System.IO.File.Exists(filePath))
            {
                try
                {
                    using (FileStream fs = new FileStream(filePath, FileMode.Open, FileAccess.Read))
                    {
                        using (Image img = Image.FromStream(fs))
                        {
                            Photo = ResizePhoto(img);
                        }
                        fs.Close();
                    }
                }
                catch
                {
                    return;
                }
            }
        }

        /// <summary>
        /// Fits the image inside 210x240 keeping its aspect ratio, using integer division. 640x480
        /// gives 210x157; 300x400 gives 180x240; 500x500 first gives 240x240, then 210x210. The
        /// input is left untouched and the caller owns the new 300 dpi bitmap.
        /// </summary>
        public static Image ResizePhoto(Image photo)
        {
            int h = 0;
            int w = 0;
            if (photo.Width > photo.Height)
            {
                w = _cPhotoWidth;
                h = photo.Height * _cPhotoWidth / photo.Width;
                if (h > _cPhotoHeight)
                {
                    w = w * _cPhotoHeight / h;
                    h = _cPhotoHeight;
                }
            }
            else
            {
                h = _cPhotoHeight;
                w = photo.Width * _cPhotoHeight / photo.Height;
                if (w > _cPhotoWidth)
                {
                    h = h * _cPhotoWidth / w;
                    w = _cPhotoWidth;
                }
            }
            Bitmap b = new Bitmap(w, h);
            b.SetResolution(300.0f, 300.0f);
            using (Graphics g = Graphics.FromImage(b))
            {
                g.InterpolationMode = InterpolationMode.HighQualityBilinear;
                g.DrawImage(photo, 0, 0, w, h);
            }
            return b;
        }

        /// <summary>
        /// Space triggers a capture while the Capture button is enabled; other keys are handled as
        /// usual.
        /// </summary>
        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            if ((e.KeyChar == ' ') && buttonCapture.Enabled)
            {
                buttonCapture_Click(this, EventArgs.Empty);
            }
            else
            {
                base.OnKeyPress(e);
            }
        }

        #endregion eventhandler

        #region ctor

        public ControlPhoto() :
            this(null)
        {
        }
        /// <summary>
        /// Localized texts and replacement icons are applied only outside the designer. Each
        /// designer image is disposed before its replacement is assigned.
        /// </summary>
        public ControlPhoto(Image originalPhoto)
        {
            InitializeComponent();
            if (!DesignMode)
            {
                labelPicture.Text = FindMessage(LocalizationEnum.Photo) + LocalizedText.Colon;
                labelVideo.Text = FindMessage(LocalizationEnum.Video) + LocalizedText.Colon;
                buttonCapture.ToolTipText = FindMessage(LocalizationEnum.Capture);
                if (buttonLoad.Image != null) buttonLoad.Image.Dispose();
                buttonLoad.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Load", 32, 32);
                buttonLoad.ToolTipText = FindMessage(LocalizationEnum.Load);
                if (buttonSaveAs.Image != null) buttonSaveAs.Image.Dispose();
                buttonSaveAs.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.SaveAs", 32, 32);
                buttonSaveAs.ToolTipText = FindMessage(LocalizationEnum.SaveAs);
                if (buttonCopy.Image != null) buttonCopy.Image.Dispose();
                buttonCopy.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Copy", 32, 32);
                buttonCopy.ToolTipText = FindMessage(LocalizationEnum.Copy);
                if (buttonPaste.Image != null) buttonPaste.Image.Dispose();
                buttonPaste.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Paste", 32, 32);
                buttonPaste.ToolTipText = FindMessage(LocalizationEnum.Paste);
                if (buttonRemove.Image != null) buttonRemove.Image.Dispose();
                buttonRemove.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Delete", 32, 32);
                buttonRemove.ToolTipText = FindMessage(LocalizationEnum.Remove);
            }
            // Kept so that the Photo setter does not dispose the caller's image. It is shown as
            // given, not passed through ResizePhoto.
            _originalPhoto = originalPhoto;
            Photo = _originalPhoto;
        }

        /// <summary>
        /// Besides the designer components, this closes the camera and frees the panel's bitmap
        /// copy.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
            StopCamera();
            if (panelCapturedPhoto.BackgroundImage != null)
            {
                panelCapturedPhoto.BackgroundImage.Dispose();
            }
        }

        #endregion ctor

        #region Component Designer generated code

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panelPhoto;
        private System.Windows.Forms.Panel panelButtonPicture;
        private System.Windows.Forms.ToolStrip toolStripButtonPicture;
        private System.Windows.Forms.Label labelPicture;
        private System.Windows.Forms.Label labelVideo;
        private System.Windows.Forms.ToolStripButton buttonCapture;
        private System.Windows.Forms.ToolStripButton buttonLoad;
        private System.Windows.Forms.ToolStripButton buttonCopy;
        private System.Windows.Forms.ToolStripButton buttonRemove;
        private System.Windows.Forms.ToolStripButton buttonPaste;
        private System.Windows.Forms.Panel panelCapturedPhoto;
        private System.Windows.Forms.ToolStripButton buttonSaveAs;
        private System.Windows.Forms.Panel panelCapture;
        private System.Windows.Forms.Panel panelPreview;

        /// <summary>
        /// panelCapture is 212x242 with a 1-pixel border and panelCapturedPhoto is 214x244 with a
        /// 3D border, which leaves a 210x240 client area in each to match the photo size.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ControlPhoto));
            this.panelPhoto = new System.Windows.Forms.Panel();
            this.panelCapture = new System.Windows.Forms.Panel();
            this.panelPreview = new System.Windows.Forms.Panel();
            this.panelCapturedPhoto = new System.Windows.Forms.Panel();
            this.panelButtonPicture = new System.Windows.Forms.Panel();
            this.toolStripButtonPicture = new System.Windows.Forms.ToolStrip();
            this.buttonCapture = new System.Windows.Forms.ToolStripButton();
            this.buttonLoad = new System.Windows.Forms.ToolStripButton();
            this.buttonSaveAs = new System.Windows.Forms.ToolStripButton();
            this.buttonCopy = new System.Windows.Forms.ToolStripButton();
            this.buttonPaste = new System.Windows.Forms.ToolStripButton();
            this.buttonRemove = new System.Windows.Forms.ToolStripButton();
            this.labelPicture = new System.Windows.Forms.Label();
            this.labelVideo = new System.Windows.Forms.Label();
            this.panelPhoto.SuspendLayout();
            this.panelCapture.SuspendLayout();
            this.panelButtonPicture.SuspendLayout();
            this.toolStripButtonPicture.SuspendLayout();
            this.SuspendLayout();
            //
            // panelPhoto
            //
            this.panelPhoto.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right);
            this.panelPhoto.Controls.Add(this.panelCapture);
            this.panelPhoto.Controls.Add(this.panelCapturedPhoto);
            this.panelPhoto.Controls.Add(this.panelButtonPicture);
            this.panelPhoto.Controls.Add(this.labelPicture);
            this.panelPhoto.Controls.Add(this.labelVideo);
            this.panelPhoto.Location = new System.Drawing.Point(1, 0);
            this.panelPhoto.Name = "panelPhoto";
            this.panelPhoto.Size = new System.Drawing.Size(617, 470);
            this.panelPhoto.TabIndex = 15;
            //
            // panelCapture
            //
            this.panelCapture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelCapture.Controls.Add(this.panelPreview);
            this.panelCapture.Location = new System.Drawing.Point(33, 30);
            this.panelCapture.Name = "panelCapture";
            this.panelCapture.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.panelCapture.Size = new System.Drawing.Size(212, 242);
            this.panelCapture.TabIndex = 21;
            //
            // panelPreview
            //
            this.panelPreview.Location = new System.Drawing.Point(49, 76);
            this.panelPreview.Name = "panelPreview";
            this.panelPreview.Size = new System.Drawing.Size(98, 79);
            this.panelPreview.TabIndex = 0;
            //
            // panelCapturedPhoto
            //
            this.panelCapturedPhoto.AllowDrop = true;
            this.panelCapturedPhoto.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.panelCapturedPhoto.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panelCapturedPhoto.Location = new System.Drawing.Point(375, 30);
            this.panelCapturedPhoto.Name = "panelCapturedPhoto";
            this.panelCapturedPhoto.Size = new System.Drawing.Size(214, 244);
            this.panelCapturedPhoto.TabIndex = 20;
            this.panelCapturedPhoto.DragDrop += new System.Windows.Forms.DragEventHandler(this.panelCapturedPhoto_DragDrop);
            this.panelCapturedPhoto.DragEnter += new System.Windows.Forms.DragEventHandler(this.panelCapturedPhoto_DragEnter);
            //
            // panelButtonPicture
            //
            this.panelButtonPicture.Controls.Add(this.toolStripButtonPicture);
            this.panelButtonPicture.Location = new System.Drawing.Point(290, 30);
            this.panelButtonPicture.Name = "panelButtonPicture";
            this.panelButtonPicture.Size = new System.Drawing.Size(40, ControlPhoto._cPhotoHeight);
            this.panelButtonPicture.TabIndex = 15;
            //
            // toolStripButtonPicture
            //
            this.toolStripButtonPicture.AutoSize = false;
            this.toolStripButtonPicture.BackColor = System.Drawing.Color.Transparent;
            this.toolStripButtonPicture.Dock = System.Windows.Forms.DockStyle.None;
            this.toolStripButtonPicture.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripButtonPicture.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.buttonCapture,
            this.buttonLoad,
            this.buttonSaveAs,
            this.buttonCopy,
            this.buttonPaste,
            this.buttonRemove});
            this.toolStripButtonPicture.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
            this.toolStripButtonPicture.Location = new System.Drawing.Point(0, 0);
            this.toolStripButtonPicture.Name = "toolStripButtonPicture";
            this.toolStripButtonPicture.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            this.toolStripButtonPicture.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.toolStripButtonPicture.Size = new System.Drawing.Size(40, 308);
            this.toolStripButtonPicture.Stretch = true;
            this.toolStripButtonPicture.TabIndex = 0;
            //
            // buttonCapture
            //
            this.buttonCapture.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.buttonCapture.Image = ((System.Drawing.Image)(resources.GetObject("buttonCapture.Image")));
            this.buttonCapture.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.buttonCapture.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.buttonCapture.Name = "buttonCapture";
            this.buttonCapture.Size = new System.Drawing.Size(38, 36);
            this.buttonCapture.Click += new System.EventHandler(this.buttonCapture_Click);
            //
            // buttonLoad
            //
            this.buttonLoad.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.buttonLoad.Image = ((System.Drawing.Image)(resources.GetObject("buttonLoad.Image")));
            this.buttonLoad.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.buttonLoad.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.buttonLoad.Name = "buttonLoad";
            this.buttonLoad.Size = new System.Drawing.Size(38, 36);
            this.buttonLoad.Click += new System.EventHandler(this.buttonLoad_Click);
            //
            // buttonSaveAs
            //
            this.buttonSaveAs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.buttonSaveAs.Image = ((System.Drawing.Image)(resources.GetObject("buttonSaveAs.Image")));
            this.buttonSaveAs.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.buttonSaveAs.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.buttonSaveAs.Name = "buttonSaveAs";
            this.buttonSaveAs.Size = new System.Drawing.Size(38, 36);
            this.buttonSaveAs.Click += new System.EventHandler(this.buttonSaveAs_Click);
            //
            // buttonCopy
            //
            this.buttonCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.buttonCopy.Image = ((System.Drawing.Image)(resources.GetObject("buttonCopy.Image")));
            this.buttonCopy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.buttonCopy.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.buttonCopy.Name = "buttonCopy";
            this.buttonCopy.Size = new System.Drawing.Size(38, 36);
            this.buttonCopy.Click += new System.EventHandler(this.buttonCopy_Click);
            //
            // buttonPaste
            //
            this.buttonPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.buttonPaste.Image = ((System.Drawing.Image)(resources.GetObject("buttonPaste.Image")));
            this.buttonPaste.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.buttonPaste.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.buttonPaste.Name = "buttonPaste";
            this.buttonPaste.Size = new System.Drawing.Size(38, 36);
            this.buttonPaste.Click += new System.EventHandler(this.buttonPaste_Click);
            //
            // buttonRemove
            //
            this.buttonRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.buttonRemove.Image = ((System.Drawing.Image)(resources.GetObject("buttonRemove.Image")));
            this.buttonRemove.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.buttonRemove.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.buttonRemove.Name = "buttonRemove";
            this.buttonRemove.Size = new System.Drawing.Size(38, 36);
            this.buttonRemove.Click += new System.EventHandler(this.buttonRemove_Click);
            //
            // labelPicture
            //
            this.labelPicture.AutoSize = true;
            this.labelPicture.Location = new System.Drawing.Point(375, 14);
            this.labelPicture.Name = "labelPicture";
            this.labelPicture.Size = new System.Drawing.Size(43, 13);
            this.labelPicture.TabIndex = 16;
            this.labelPicture.Text = "Picture:";
            //
            // labelVideo
            //
            this.labelVideo.AutoSize = true;
            this.labelVideo.Location = new System.Drawing.Point(30, 14);
            this.labelVideo.Name = "labelVideo";
            this.labelVideo.Size = new System.Drawing.Size(37, 13);
            this.labelVideo.TabIndex = 13;
            this.labelVideo.Text = "Video:";
            //
            // ControlPhoto
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.panelPhoto);
            this.Name = "ControlPhoto";
            this.Size = new System.Drawing.Size(618, 471);
            this.panelPhoto.ResumeLayout(false);
            this.panelPhoto.PerformLayout();
            this.panelCapture.ResumeLayout(false);
            this.panelButtonPicture.ResumeLayout(false);
            this.toolStripButtonPicture.ResumeLayout(false);
            this.toolStripButtonPicture.PerformLayout();
            this.ResumeLayout(false);
        }
        #endregion Component Designer generated code
    }
}
