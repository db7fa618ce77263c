/*
 * Runs a webcam test window. Once the form is shown it fills the mode list. Picking a mode fills
 * the device list, and picking a device disposes any open camera and builds a capture object
 * drawing into the preview panel. Each new camera then fills the property-page menu, the frame
 * sizes and the video sources, and UpdateContext enables controls from whether a camera exists and
 * is previewing. The cam field is the state every handler shares, and DisposeCamera must run
 * before another camera is created or the form closes. Log lines go to the read-only text box,
 * stamped with milliseconds since the last device selection.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Torvozo.WebCam;

namespace WebCamTestApp
{
	public partial class Form1 : Form
	{
		/// <summary>
		/// The current capture object, or null when no device is open; this form disposes it in
		/// DisposeCamera.
		/// </summary>
		private IWebCam cam;
		// user32 GetGuiResources, mended at its declaration (no user32 here): USER objects are the window
		// handles of the open forms and their controls, GDI objects the process's handle count.
		static int GetGuiResources(IntPtr hProcess, GetGuiResources_Flag flags)
		{
			if (flags == GetGuiResources_Flag.GR_GDIOBJECTS)
				using (Process proc = Process.GetCurrentProcess())
					return proc.HandleCount;
			int count = 0;
			foreach (Form form in Application.OpenForms)
				count += CountWindows(form);
			return count;
		}

		static int CountWindows(Control control)
		{
			// A control counts only once its window handle exists, and children are walked
			// recursively, so a form holding a panel with two created buttons gives 4.
			int count = control.IsHandleCreated ? 1 : 0;
			foreach (Control child in control.Controls)
				count += CountWindows(child);
			return count;
		}


		/// <summary>
		/// Only GR_GDIOBJECTS is tested in GetGuiResources; any other value takes the window-count
		/// path.
		/// </summary>
		enum GetGuiResources_Flag
		{
			GR_GDIOBJECTS = 0,
			GR_USEROBJECTS = 1,
		}


		public void DisplayRaw(string msg)
		{
			// Invoke blocks the calling thread until the text is appended on the thread that owns
			// the box, so lines logged from other threads keep their order.
			if (txtDisplay.InvokeRequired)
				txtDisplay.Invoke(new MethodInvoker(() => txtDisplay.AppendText(msg)));
			else
				txtDisplay.AppendText(msg);
		}

		public void ClearDisplay()
		{
			txtDisplay.ResetText();
		}

		public void Display(string msg)
		{
			DisplayRaw(msg + "\r\n");
		}

		public void Display(string format, params object[] args)
		{
			Display(String.Format(format, args));
		}

		/// <summary>
		/// dtStart is the zero point for trace offsets, and the flag defers resetting it to the
		/// next Trace call, so the first line after a reset shows 0.
		/// </summary>
		DateTime dtStart;
		bool bResetTraceDateTime;
		private void Trace(string msg)
		{
			DateTime dt = DateTime.Now;
			if (bResetTraceDateTime)
			{
				bResetTraceDateTime = false;
				dtStart = dt;
			}
			// The offset is right-aligned in 7 characters with no decimals, so 1234.6 ms gives "
			// 1235 - msg".
			Display("{0,7:F0} - {1}", dt.Subtract(dtStart).TotalMilliseconds, msg);
		}

		private void ResetTraceDateTime()
		{
			bResetTraceDateTime = true;
		}

		private void Trace(string format, params object[] args)
		{
			Trace(String.Format(format, args));
		}




		public Form1()
		{
			InitializeComponent();
		}

		[STAThread]
		private static void Main()
		{
			Application.Run(new Form1());
		}

		private void Form1_Load(object sender, EventArgs e)
		{
		}

		int _indexModeDirectShow;
		int _indexModeVFW;
		private void Form1_Shown(object sender, EventArgs e)
		{

			DShowCapture.Trace += WebCamDevice_Trace;
			VfwCapture.Trace += WebCamDevice_Trace;
			// Handlers are attached before the mode items are added, so setting SelectedIndex
			// below fires cboMode_SelectedIndexChanged and loads DirectShow devices at startup.
			cboMode.SelectedIndexChanged += cboMode_SelectedIndexChanged;
			cboDevices.SelectedIndexChanged += cboDevices_SelectedIndexChanged;
			cboVideoSize.SelectedIndexChanged += cboVideoSize_SelectedIndexChanged;

			_indexModeDirectShow = cboMode.Items.Add("DirectShow");
			_indexModeVFW = cboMode.Items.Add("Video For Windows");
			cboMode.SelectedIndex = _indexModeDirectShow;
		}

		private void cboMode_SelectedIndexChanged(object sender, EventArgs e)
		{
			cboDevices.Items.Clear();
			if (cboMode.SelectedIndex == _indexModeDirectShow)
				cboDevices.Items.AddRange(DShowDevice.GetAllDevices());
			else
				cboDevices.Items.AddRange(VfwDevice.GetAllDevices());
			// Selecting index 0 fires cboDevices_SelectedIndexChanged, which creates the camera;
			// with no devices only the controls are refreshed.
			if (cboDevices.Items.Count > 0)
				cboDevices.SelectedIndex = 0;
			else
				UpdateContext();
		}

		private void Form1_FormClosing(object sender, FormClosingEventArgs e)
		{
			DisposeCamera();
		}

		private void cboDevices_SelectedIndexChanged(object sender, EventArgs e)
		{
			// A blank line separates the logs of successive devices before the trace clock
			// restarts.
			DisposeCamera();
			if (txtDisplay.Text.Length > 0)
				Display("");
			ResetTraceDateTime();
			// SelectedIndex -1, as set by cmdStopPreview_Click, leaves cam null, so the loaders
			// below just clear their lists.
			if (cboDevices.SelectedIndex >= 0)
			{
				try
				{
					if (cboDevices.SelectedItem is DShowDevice)
						cam = new DShowCapture(cboDevices.SelectedItem as DShowDevice, panelPreview);
					else
					{
						var device = cboDevices.SelectedItem as VfwDevice;
						cam = new VfwCapture(device, panelPreview);
					}
					Trace("Selected <{0}>", cboDevices.SelectedItem);
				}
				catch (Exception ex)
				{
					// When construction throws, cam stays null and the error is logged instead.
					Trace("Error creating {0} Device <{1}> : {2}", cboMode.SelectedItem, cboDevices.SelectedItem, ex.Message);
				}
			}

			// The camera must exist before these loaders run, and UpdateContext comes last because
			// it reads the menu and source counts they set.
			LoadPropertyPages();
			LoadVideoSizes();
			LoadVideoSources();
			UpdateContext();
		}

		private void LoadVideoSizes()
		{
			cboVideoSize.Items.Clear();
			if (cam == null) return;
			Size sizeDefault = cam.FrameSize;
			Trace("Default Resolution : {0}x{1}", sizeDefault.Width, sizeDefault.Height);

			// For DirectShow each candidate is tried by setting FrameSize and skipped if that
			// throws; for other capture types every candidate is listed untried.
			string[] arr = new[] { "320x240", "360x240", "360x288", "640x480", "720x480", "720x576" };
			foreach (string s in arr)
			{
				Size size = StringToSize(s);
				bool bTry = cam is DShowCapture;
				if (bTry)
				{
					try
					{
						cam.FrameSize = size;
					}
					catch
					{
						continue;
					}
				}

				int i = cboVideoSize.Items.Add(s);
				// Setting SelectedIndex fires cboVideoSize_SelectedIndexChanged, which returns
				// early because the camera already has that size.
				if (size == sizeDefault)
					cboVideoSize.SelectedIndex = i;
				else if (bTry)
					Trace("\tSupported Resolution: {0}", s);
			}

			// A default that matches no candidate, such as 1280x720, is appended as its own entry
			// and selected.
			if (cboVideoSize.SelectedIndex < 0)
			{
				int i = cboVideoSize.Items.Add(sizeDefault.Width + "x" + sizeDefault.Height);
				cboVideoSize.SelectedIndex = i;
			}

			// Probing leaves the device at the last size it accepted, so the default is put back.
			if (cam.FrameSize != sizeDefault)
				cam.FrameSize = sizeDefault;
		}

		Size StringToSize(string s)
		{
			// Expects "WxH" in digits, so "640x480" gives Size(640, 480); other text makes
			// int.Parse or the index throw.
			string[] arr = s.Split('x');
			return new Size(int.Parse(arr[0]), int.Parse(arr[1]));
		}

		private void cboVideoSize_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (cboVideoSize.SelectedIndex < 0 || cam == null)
				return;
			Size size = StringToSize(cboVideoSize.Text);
			// Skips reapplying a size the camera already has, as when the list is filled
			// programmatically.
			if (size == cam.FrameSize)
				return;
			try
			{
				cam.FrameSize = size;
				Trace("Set resolution : {0}", cboVideoSize.Text);
			}
			catch (Exception ex)
			{
				Trace("Unsupported resolution : {0} - {1}", cboVideoSize.Text, ex.Message);
			}
		}

		private void LoadVideoSources()
		{
			cboVideoSources.Items.Clear();
			var dv = cam as DShowCapture;
			// Sources exist only for DirectShow capture with a current source; otherwise the list
			// stays empty and UpdateContext disables its menu.
			if (dv == null || dv.VideoSource == null)
				return;

			Source def = dv.VideoSource;
			Trace("Current Source : {0}", def);
			foreach (Source source in dv.VideoSources)
			{
				int i = cboVideoSources.Items.Add(source);
				// The item equal to the current source is selected, and its selection event then
				// returns early for the same reason.
				if (source == def)
					cboVideoSources.SelectedIndex = i;
				else
					Trace("\tSupported Source: {0}", source);
			}
		}

		private void cboVideoSources_SelectedIndexChanged(object sender, EventArgs e)
		{
			var dv = cam as DShowCapture;
			if (cboVideoSources.SelectedIndex < 0 || dv == null)
				return;

			Source source = (Source)cboVideoSources.SelectedItem;
			if (source == dv.VideoSource)
				return;

			try
			{
				dv.VideoSource = source;
				Trace("Set video source : {0}", source);
			}
			catch (Exception ex)
			{
				Trace("Unsupported video source : {0} - {1}", source, ex.Message);
			}
		}

		private void cmdTakePhoto_Click(object sender, EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;
			DateTime dt = DateTime.Now;
			Bitmap bmp;
			try
			{
				// The button is enabled only while a camera is previewing, so cam is set here.
				bmp = cam.CaptureBitmap();
			}
			catch (Exception ex)
			{
				Cursor.Current = Cursors.Default;
				MessageBox.Show(ex.Message);
				return;
			}
			Trace("Take Photo width={0} height={1} in {2:F0} ms", bmp.Width, bmp.Height, DateTime.Now.Subtract(dt).TotalMilliseconds);

			picPhoto.Image = bmp;


			Cursor.Current = Cursors.Default;
		}




		private void LoadPropertyPages()
		{
			var dv = cam as DShowCapture;
			if (dv != null)
			{
				foreach (PropertyPage pp in dv.PropertyPages)
				{
					// Each page becomes a menu item whose Tag carries the page; DisposeCamera
					// clears these items along with the camera.
					var mnu = new ToolStripMenuItem(pp.Name);
					mnu.Tag = pp;
					mnu.Click += mnuPropertyPages_Click;
					mnuPropertyPages.DropDownItems.Add(mnu);
				}
			}
		}

		private void mnuPropertyPages_Click(object sender, EventArgs e)
		{
			try
			{
				var mnu = sender as ToolStripMenuItem;
				var pp = mnu.Tag as PropertyPage;
				pp.Show(this);
			}
			catch (Exception ex)
			{
				MessageBox.Show("Unable display property page : " + ex.ToString());
			}

		}



		private void UpdateContext()
		{
			// Take Photo works only while previewing, and mode, size and both menus are locked
			// during preview, while the device list stays enabled.
			bool bPreview = cam != null && cam.IsPreviewing;
			cmdStopPreview.Enabled = bPreview;
			cmdStartPreview.Enabled = !bPreview && cam != null;
			cmdTakePhoto.Enabled = bPreview;
			cboMode.Enabled = !bPreview;
			cboVideoSize.Enabled = !bPreview;
			mnuPropertyPages.Enabled = mnuPropertyPages.DropDownItems.Count > 0 && !bPreview;
			mnuVideoSources.Enabled = cboVideoSources.Items.Count > 0 && !bPreview;

		}

		private void cmdStartPreview_Click(object sender, EventArgs e)
		{
			cmdStartPreview.Enabled = false;
			Cursor.Current = Cursors.WaitCursor;
			DateTime dt = DateTime.Now;
			try
			{
				cam.StartPreview();
				Trace("StartPreview : {0:F0} ms", DateTime.Now.Subtract(dt).TotalMilliseconds);
			}
			catch (Exception ex)
			{
				Trace("Error starting preview : " + ex.Message);
			}
			UpdateContext();
			Cursor.Current = Cursors.Default;
		}

		private void cmdStopPreview_Click(object sender, EventArgs e)
		{
			cmdStopPreview.Enabled = false;
			Cursor.Current = Cursors.WaitCursor;
			DateTime dt = DateTime.Now;
			// Stopping disposes the whole camera; a new preview needs the device to be selected
			// again.
			DisposeCamera();
			Trace("StopPreview : {0:F0} ms", DateTime.Now.Subtract(dt).TotalMilliseconds);
			// Clearing the selection fires cboDevices_SelectedIndexChanged, whose DisposeCamera
			// finds cam already null and whose loaders empty their lists.
			cboDevices.SelectedIndex = -1;
			UpdateContext();
			Cursor.Current = Cursors.Default;
		}

		void DisposeCamera()
		{
			if (cam != null)
			{
				cam.Dispose();
				// With cam null, later handlers and UpdateContext see that no camera is open.
				cam = null;
			}
			mnuPropertyPages.DropDownItems.Clear();
		}

		private void WebCamDevice_Trace(object sender, TraceEventArgs e)
		{
			// Device trace events with no arguments or no message are dropped.
			if (e != null && e.Message != null)
				Trace(e.Message);

		}

		private void refreshPreviewToolStripMenuItem_Click(object sender, EventArgs e)
		{
			panelPreview.Refresh();
		}

		private void callGarbageCollectorToolStripMenuItem_Click(object sender, EventArgs e)
		{
			GC.Collect();
			// Waiting for finalizers lets objects queued for finalization be finalized before the
			// counts are read.
			GC.WaitForPendingFinalizers();
			using (Process proc = Process.GetCurrentProcess())
			{
				IntPtr hProcess = proc.Handle;
				int handlesCount = GetGuiResources(hProcess, GetGuiResources_Flag.GR_USEROBJECTS);
				int gdiObjCount = GetGuiResources(hProcess, GetGuiResources_Flag.GR_GDIOBJECTS);
				// Memory is right-aligned in 11 characters with space-separated digit groups, so
				// 52428800 shows as " 52 428 800".
				Trace("GC.Collect done - GDI objects={0,3} - USER objects={1,3} Memory={2,11:### ### ###}",
					gdiObjCount, handlesCount, proc.PrivateMemorySize64);
			}
		}

		private void resetLogToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ClearDisplay();
		}

		private void copyLogToClipboardToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Clipboard.SetText throws on an empty string, so an empty log is not copied.
			if (txtDisplay.Text.Length > 0)
				Clipboard.SetText(txtDisplay.Text);
		}


	}
}
