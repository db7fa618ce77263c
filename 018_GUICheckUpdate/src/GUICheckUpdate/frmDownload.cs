/*
 * Downloads one URL to a local file asynchronously behind a modal progress dialog. DownloadFile
 * blocks until the dialog closes and reports whether the file arrived. Download wires the
 * WebClient events and calls ShowDialog; the Shown handler starts the transfer, and the completion
 * handler closes the form, which ends ShowDialog. Abort asks for confirmation and then cancels,
 * which also reaches the completion handler, with Cancelled set.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using GBasicCS;
using System.Net;

namespace GUICheckUpdate
{
    /// <summary>
    /// Download dialog with progressbar and Abort button
    /// </summary>
    public partial class frmDownload : Form
    {
        /// <summary>
        /// Becomes true only on completion without cancellation or error; it stays false when the
        /// download is aborted, fails, or never starts.
        /// </summary>
        private bool _success;

        /// <summary>
        /// The values are message ids passed to Program.GetMessage under the frmDownload domain.
        /// </summary>
        private enum EMsg
        {
            DownloadTitle=1,
            ConfirmCancel=3,
            MsgDownloadSucceeded=4,
            MsgDownloadFailed=5
        }

        private WebClient _webclient;
        private string _filename;
        private string _url;
        private string _header;

        public static bool DownloadFile(string url, string localFilename, string header)
        {
            frmDownload frm = new frmDownload();
            frm._url = url;
            frm._filename = localFilename;
            frm._header = header;
            return frm.Download();
        }

        private static string FindMsg(EMsg msg)
        {
            return Program.GetMessage(Program.EMessageDomain.frmDownload, (int)msg);
        }

        /// <summary>
        /// The handlers are attached before ShowDialog; the transfer itself only starts in the
        /// Shown handler, so no event is raised before they exist.
        /// </summary>
        private bool Download()
        {
            _webclient = new WebClient();
            _webclient.DownloadFileCompleted += new System.ComponentModel.AsyncCompletedEventHandler(_webclient_DownloadFileCompleted);
            _webclient.DownloadProgressChanged += new DownloadProgressChangedEventHandler(_webclient_DownloadProgressChanged);

            ShowDialog();

            return _success;
        }

        private void _webclient_DownloadProgressChanged(object sender, DownloadProgressChangedEventArgs e)
        {
            // ProgressPercentage runs 0 to 100, which matches the progress bar's default range.
            this.progressDownload.Value = e.ProgressPercentage;
        }

        private void _webclient_DownloadFileCompleted(object sender, AsyncCompletedEventArgs e)
        {
            // A cancelled download closes the dialog silently; an error is traced and shown before
            // closing.
            if (!e.Cancelled)
            {
                if (e.Error!=null)
                {
                    Program.Trace.Print(TraceLevel.Error, "Error while downloading <"+_url+"> " + e.Error.ToString());
                    MessageBox.Show(FindMsg(EMsg.MsgDownloadFailed) + "\r\n" + e.Error.Message, this.Text,
                        MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                else 
                {
                    _success = true;
                    
                }
            }
            this.Close();
        }

        public frmDownload()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Starting the transfer here means the dialog is already visible. A synchronous failure,
        /// such as an invalid Uri, is reported and closes the form with _success still false.
        /// </summary>
        private void frmDownload_Shown(object sender, EventArgs e)
        {
            this.Text = FindMsg(EMsg.DownloadTitle);
            this.lblHeader.Text = _header;
            this.cmdAbort.Text = Program.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.Abort);

            try
            {
                _webclient.DownloadFileAsync(new Uri(_url), _filename);
            }
            catch(Exception ex)
            {
                Program.Trace.Print(TraceLevel.Error, "Error DownloadFileAsync <" +_url+"> " + ex.ToString());
                MessageBox.Show(FindMsg(EMsg.MsgDownloadFailed) + " " + ex.Message, this.Text,
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                Close();
            }
        }

        private void cmdAbort_Click(object sender, EventArgs e)
        {
            // Answering No leaves the transfer running.
            if (MessageBox.Show(FindMsg(EMsg.ConfirmCancel),this.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                ==DialogResult.Yes)
            {
                _webclient.CancelAsync();
            }
        }
    }
}
