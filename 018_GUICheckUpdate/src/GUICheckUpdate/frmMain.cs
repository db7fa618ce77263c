/*
 * Main window that shows the installed version and whether Program knows of a newer service pack.
 * From here the user either installs it or, for one setup type, searches the remote server for
 * updates. Program holds the shared state (CurrentVersion, NewServicePackAvailable,
 * LatestServicePack), and UpdateUI re-reads it whenever that state may have changed. A remote
 * search starts from the highest update already in the local service pack folder, lists candidates
 * over HTTP, asks for confirmation, downloads them through Program.DownloadUpdates, then refreshes
 * Program's state with Program.FindUpdates before updating the display.
 */
using System;
using System.Windows.Forms;
using GBasicCS;
using GPLApplication;

namespace GUICheckUpdate
{
    /// <summary>
    /// Info Form with Ok/Cancel Button
    /// </summary>
    public partial class frmMain : Form
    {
        /// <summary>
        /// The values are message ids passed to Program.GetMessage under the frmMain domain.
        /// </summary>
        private enum EMsg
        {
            ProceeedToUpdate=1,
            ErrorGettingUpdates=2,
            CurrentVersion=3,
            LatestServicePack=4,
            NoUpdateAvailableShared=5,
            cmdDownloadFromTorvozo=6,
            ConfirmDownloadUpdate=7,
            NoUpdateAvailableTorvozo=8,
        }

        private static string FindMsg(EMsg msg)
        {
            return Program.GetMessage(Program.EMessageDomain.frmMain, (int)msg);
        }

        public frmMain()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The form closes only after LaunchInstall returns normally; if it throws, the form stays
        /// open and shows the error.
        /// </summary>
        private void cmdUpdate_Click(object sender, EventArgs e)
        {
            try
            {
                Cursor = Cursors.WaitCursor;
                Program.LaunchInstall();
                Cursor = Cursors.Default;
                Close();
            }
            catch (Exception ex)
            {
                Program.Trace.Print(TraceLevel.Error, ex.ToString());
                Cursor = Cursors.Default;
                MessageBox.Show(FindMsg(EMsg.ErrorGettingUpdates) + "\r\n" + ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void cmdQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void frmMain_Load(object sender, EventArgs e)
        {
            // The window stays on top only in batch mode.
            TopMost = Program.BatchMode;
            Icon = Program.GPL.GetApplicationIcon(ApplicationEnum.Update);
            Text = Program.GPL.GetApplicationName(ApplicationEnum.Update);
            // While an update is pending, the quit button reads Abort; otherwise it reads Close.
            cmdQuit.Text = Program.GU.Translator.GetGlobalMessage(Program.NewServicePackAvailable ? GUI.GDeclaration.EGGUIDglobalMessages.Abort : GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDClose);
            cmdUpdate.Text = FindMsg(EMsg.ProceeedToUpdate);
            lblCurrentVersion.Text = FindMsg(EMsg.CurrentVersion);
            lblLatestServicePack.Text = FindMsg(EMsg.LatestServicePack);
            cmdDownloadUpdate.Text = FindMsg(EMsg.cmdDownloadFromTorvozo);

            // The remote search button is shown only when IsSetupTypeCentral returns true.
            cmdDownloadUpdate.Visible=GBasicCS.GG7.IsSetupTypeCentral();

            lblCurrentVersionValue.Text = Program.CurrentVersion.ToString();
            UpdateUI();
        }

        /// <summary>
        /// Exactly one of the two action buttons is enabled: install when a newer service pack is
        /// known, remote search when none is.
        /// </summary>
        private void UpdateUI()
        {
            if (Program.NewServicePackAvailable)
            {
                lblLatestServicePackValue.Text = Program.LatestServicePack.Version.ToString();
            }
            else
            {
                lblLatestServicePackValue.Text = FindMsg(EMsg.NoUpdateAvailableShared);
            }

            cmdUpdate.Enabled = Program.NewServicePackAvailable;
            cmdDownloadUpdate.Enabled = !Program.NewServicePackAvailable;
        }

        private void cmdDownloadUpdate_Click(object sender, EventArgs e)
        {
            // The update server's folder of releases: setting GUICHECKUPDATE_SERVER, by default the maker's server.
            string server = Environment.GetEnvironmentVariable("GUICHECKUPDATE_SERVER");
            // The listing URL is the server root, then "/V" plus CurrentVersion without its
            // service pack, then "/Update".
            string baseUrl = (string.IsNullOrEmpty(server) ? "https://updateserver.example/pub/software/Flexible.Cash" : server) + "/V" + Program.CurrentVersion.ToStringWithoutServicePack() + "/Update";

            Cursor = Cursors.WaitCursor;

            // Starting from the highest update already in the local folder keeps files that were
            // downloaded earlier from being offered again.
            GBasicCS.FlexVersion startVersion = FlexUpdate.FindLatestUpdate(GBasicCS.GG7.GetServicePackFolder(), Program.CurrentVersion);

            if (startVersion == null)
            {
                // FindLatestUpdate gives null for a missing folder or when no file there parses.
                startVersion = Program.CurrentVersion;
            }

            FlexUpdate[] list;
            // Network and parsing failures are traced and shown, and the cursor is reset before
            // returning.
            try
            {
                list = FlexUpdate.FindUpdatesFromHttp(baseUrl, startVersion);
            }
            catch (Exception ex)
            {
                Program.Trace.Print(TraceLevel.Error, "FindUpdatesFromHttp Error: <" + baseUrl +"> " + ex.ToString());
                MessageBox.Show(FindMsg(EMsg.ErrorGettingUpdates) + "\r\n" + ex.Message, Text, 
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                Cursor = Cursors.Default;
                return;
            }
            Cursor = Cursors.Default;
            // Null and empty both mean there is nothing to offer.
            if (list==null || list.Length<=0)
            {
                MessageBox.Show(FindMsg(EMsg.NoUpdateAvailableTorvozo), Text,
                MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            string confirmMessage=FindMsg(EMsg.ConfirmDownloadUpdate);
            // Lists each version in install order, one per tab-indented line, under the
            // confirmation text.
            foreach (FlexUpdate upd in list)
            {
                confirmMessage += "\n\tV" + upd.Version;
            }

            if (MessageBox.Show(confirmMessage, Text,
                MessageBoxButtons.YesNo, MessageBoxIcon.Question)!=DialogResult.Yes)
            {
                return;
            }

            Cursor = Cursors.WaitCursor;

            // On success, Program.FindUpdates is re-run so the shared state sees the new files,
            // and UpdateUI can then enable the install button.
            if (Program.DownloadUpdates(baseUrl, list, false))
            {
                Program.FindUpdates();
                UpdateUI();
            }

            Cursor = Cursors.Default;


        }

    }

}
