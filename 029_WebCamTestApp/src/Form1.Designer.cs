using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace WebCamTestApp
{
	partial class Form1
	{
		private Button cmdTakePhoto;
		private PictureBox picPhoto;
		internal TextBox txtDisplay;
		private Button cmdStopPreview;
		private Button cmdStartPreview;
		private Panel panelPreview;
		private MenuStrip mnuMain;
		private ToolStripMenuItem mnuPropertyPages;
		private ToolStripComboBox cboDevices;
		private ToolStripComboBox cboVideoSize;
		private ToolStripMenuItem mnuMisc;
		private ToolStripMenuItem callGarbageCollectorToolStripMenuItem;
		private ToolStripMenuItem refreshPreviewToolStripMenuItem;
		private ToolStripMenuItem mnuLog;
		private ToolStripMenuItem resetLogToolStripMenuItem;
		private ToolStripMenuItem copyLogToClipboardToolStripMenuItem;
		private ToolStripMenuItem mnuVideoSources;
		private ToolStripComboBox cboVideoSources;
		private ToolStripComboBox cboMode;

		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(Form1));
			this.cmdTakePhoto = new Button();
			this.picPhoto = new PictureBox();
			this.txtDisplay = new TextBox();
			this.cmdStopPreview = new Button();
			this.cmdStartPreview = new Button();
			this.panelPreview = new Panel();
			this.mnuMain = new MenuStrip();
			this.cboMode = new ToolStripComboBox();
			this.cboDevices = new ToolStripComboBox();
			this.cboVideoSize = new ToolStripComboBox();
			this.mnuPropertyPages = new ToolStripMenuItem();
			this.mnuVideoSources = new ToolStripMenuItem();
			this.cboVideoSources = new ToolStripComboBox();
			this.mnuMisc = new ToolStripMenuItem();
			this.callGarbageCollectorToolStripMenuItem = new ToolStripMenuItem();
			this.refreshPreviewToolStripMenuItem = new ToolStripMenuItem();
			this.mnuLog = new ToolStripMenuItem();
			this.resetLogToolStripMenuItem = new ToolStripMenuItem();
			this.copyLogToClipboardToolStripMenuItem = new ToolStripMenuItem();
			((ISupportInitialize)this.picPhoto).BeginInit();
			this.mnuMain.SuspendLayout();
			this.SuspendLayout();
			// 
			// cmdTakePhoto
			// 
			this.cmdTakePhoto.Location = new Point(339, 117);
			this.cmdTakePhoto.Name = "cmdTakePhoto";
			this.cmdTakePhoto.Size = new Size(139, 23);
			this.cmdTakePhoto.TabIndex = 0;
			this.cmdTakePhoto.Text = "Take Photo";
			this.cmdTakePhoto.Click += new System.EventHandler(this.cmdTakePhoto_Click);
			// 
			// picPhoto
			// 
			this.picPhoto.BorderStyle = BorderStyle.Fixed3D;
			this.picPhoto.Location = new Point(484, 59);
			this.picPhoto.Name = "picPhoto";
			this.picPhoto.Size = new Size(320, 240);
			this.picPhoto.SizeMode = PictureBoxSizeMode.StretchImage;
			this.picPhoto.TabIndex = 1;
			this.picPhoto.TabStop = false;
			// 
			// txtDisplay
			// 
			this.txtDisplay.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.txtDisplay.BackColor = SystemColors.Window;
			this.txtDisplay.Font = new Font("Courier New", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
			this.txtDisplay.Location = new Point(12, 305);
			this.txtDisplay.Multiline = true;
			this.txtDisplay.Name = "txtDisplay";
			this.txtDisplay.ReadOnly = true;
			this.txtDisplay.ScrollBars = ScrollBars.Both;
			this.txtDisplay.Size = new Size(792, 207);
			this.txtDisplay.TabIndex = 48;
			// 
			// cmdStopPreview
			// 
			this.cmdStopPreview.Location = new Point(339, 88);
			this.cmdStopPreview.Name = "cmdStopPreview";
			this.cmdStopPreview.Size = new Size(139, 23);
			this.cmdStopPreview.TabIndex = 52;
			this.cmdStopPreview.Text = "Stop Preview";
			this.cmdStopPreview.UseVisualStyleBackColor = true;
			this.cmdStopPreview.Click += new System.EventHandler(this.cmdStopPreview_Click);
			// 
			// cmdStartPreview
			// 
			this.cmdStartPreview.Location = new Point(339, 59);
			this.cmdStartPreview.Name = "cmdStartPreview";
			this.cmdStartPreview.Size = new Size(139, 23);
			this.cmdStartPreview.TabIndex = 49;
			this.cmdStartPreview.Text = "Start Preview";
			this.cmdStartPreview.UseVisualStyleBackColor = true;
			this.cmdStartPreview.Click += new System.EventHandler(this.cmdStartPreview_Click);
			// 
			// panelPreview
			// 
			this.panelPreview.BorderStyle = BorderStyle.Fixed3D;
			this.panelPreview.Location = new Point(13, 59);
			this.panelPreview.Name = "panelPreview";
			this.panelPreview.Size = new Size(320, 240);
			this.panelPreview.TabIndex = 55;
			// 
			// mnuMain
			// 
			this.mnuMain.Items.AddRange(new ToolStripItem[] {
				this.cboMode,
				this.cboDevices,
				this.cboVideoSize,
				this.mnuPropertyPages,
				this.mnuVideoSources,
				this.mnuMisc,
				this.mnuLog});
			this.mnuMain.Location = new Point(0, 0);
			this.mnuMain.Name = "mnuMain";
			this.mnuMain.Size = new Size(816, 27);
			this.mnuMain.TabIndex = 60;
			this.mnuMain.Text = "mnuMain";
			// 
			// cboMode
			// 
			this.cboMode.DropDownStyle = ComboBoxStyle.DropDownList;
			this.cboMode.Name = "cboMode";
			this.cboMode.Size = new Size(121, 23);
			// 
			// cboDevices
			// 
			this.cboDevices.DropDownStyle = ComboBoxStyle.DropDownList;
			this.cboDevices.Name = "cboDevices";
			this.cboDevices.Size = new Size(300, 23);
			// 
			// cboVideoSize
			// 
			this.cboVideoSize.DropDownStyle = ComboBoxStyle.DropDownList;
			this.cboVideoSize.Name = "cboVideoSize";
			this.cboVideoSize.Size = new Size(80, 23);
			// 
			// mnuPropertyPages
			// 
			this.mnuPropertyPages.Name = "mnuPropertyPages";
			this.mnuPropertyPages.Size = new Size(130, 23);
			this.mnuPropertyPages.Text = "Show Property Pages";
			// 
			// mnuVideoSources
			// 
			this.mnuVideoSources.DropDownItems.AddRange(new ToolStripItem[] {
				this.cboVideoSources});
			this.mnuVideoSources.Name = "mnuVideoSources";
			this.mnuVideoSources.Size = new Size(93, 23);
			this.mnuVideoSources.Text = "Video Sources";
			// 
			// cboVideoSources
			// 
			this.cboVideoSources.DropDownStyle = ComboBoxStyle.DropDownList;
			this.cboVideoSources.Name = "cboVideoSources";
			this.cboVideoSources.Size = new Size(121, 23);
			this.cboVideoSources.SelectedIndexChanged += new System.EventHandler(this.cboVideoSources_SelectedIndexChanged);
			// 
			// mnuMisc
			// 
			this.mnuMisc.DropDownItems.AddRange(new ToolStripItem[] {
				this.callGarbageCollectorToolStripMenuItem,
				this.refreshPreviewToolStripMenuItem});
			this.mnuMisc.Name = "mnuMisc";
			this.mnuMisc.Size = new Size(44, 23);
			this.mnuMisc.Text = "Misc";
			// 
			// callGarbageCollectorToolStripMenuItem
			// 
			this.callGarbageCollectorToolStripMenuItem.Name = "callGarbageCollectorToolStripMenuItem";
			this.callGarbageCollectorToolStripMenuItem.Size = new Size(192, 22);
			this.callGarbageCollectorToolStripMenuItem.Text = "Call Garbage Collector";
			this.callGarbageCollectorToolStripMenuItem.Click += new System.EventHandler(this.callGarbageCollectorToolStripMenuItem_Click);
			// 
			// refreshPreviewToolStripMenuItem
			// 
			this.refreshPreviewToolStripMenuItem.Name = "refreshPreviewToolStripMenuItem";
			this.refreshPreviewToolStripMenuItem.Size = new Size(192, 22);
			this.refreshPreviewToolStripMenuItem.Text = "Refresh Preview";
			this.refreshPreviewToolStripMenuItem.Click += new System.EventHandler(this.refreshPreviewToolStripMenuItem_Click);
			// 
			// mnuLog
			// 
			this.mnuLog.DropDownItems.AddRange(new ToolStripItem[] {
				this.resetLogToolStripMenuItem,
				this.copyLogToClipboardToolStripMenuItem});
			this.mnuLog.Name = "mnuLog";
			this.mnuLog.Size = new Size(39, 23);
			this.mnuLog.Text = "Log";
			// 
			// resetLogToolStripMenuItem
			// 
			this.resetLogToolStripMenuItem.Name = "resetLogToolStripMenuItem";
			this.resetLogToolStripMenuItem.Size = new Size(192, 22);
			this.resetLogToolStripMenuItem.Text = "Reset Log";
			this.resetLogToolStripMenuItem.Click += new System.EventHandler(this.resetLogToolStripMenuItem_Click);
			// 
			// copyLogToClipboardToolStripMenuItem
			// 
			this.copyLogToClipboardToolStripMenuItem.Name = "copyLogToClipboardToolStripMenuItem";
			this.copyLogToClipboardToolStripMenuItem.Size = new Size(192, 22);
			this.copyLogToClipboardToolStripMenuItem.Text = "Copy Log to clipboard";
			this.copyLogToClipboardToolStripMenuItem.Click += new System.EventHandler(this.copyLogToClipboardToolStripMenuItem_Click);
			// 
			// Form1
			// 
			this.AutoScaleBaseSize = new Size(5, 13);
			this.ClientSize = new Size(816, 524);
			this.Controls.Add(this.panelPreview);
			this.Controls.Add(this.cmdStopPreview);
			this.Controls.Add(this.cmdStartPreview);
			this.Controls.Add(this.txtDisplay);
			this.Controls.Add(this.picPhoto);
			this.Controls.Add(this.cmdTakePhoto);
			this.Controls.Add(this.mnuMain);
			this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
			this.MainMenuStrip = this.mnuMain;
			this.MinimumSize = new Size(832, 400);
			this.Name = "Form1";
			this.SizeGripStyle = SizeGripStyle.Show;
			this.Text = "TorvoZo WebCam Test Application";
			this.FormClosing += new FormClosingEventHandler(this.Form1_FormClosing);
			this.Load += new System.EventHandler(this.Form1_Load);
			this.Shown += new System.EventHandler(this.Form1_Shown);
			((ISupportInitialize)this.picPhoto).EndInit();
			this.mnuMain.ResumeLayout(false);
			this.mnuMain.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}
}
