/*
 * Checks a local service-pack folder for versions newer than the installed one and, unless batch
 * mode finds nothing new, shows the main form. Main refuses a second copy, reads the installed
 * version and fills ServicePacks through FindUpdates before deciding on the UI; LatestServicePack
 * and NewServicePackAvailable only read that array. LaunchInstall copies the packs and
 * GuiUpdate.exe into a fresh local folder, writes an UpdateParam XML there and starts that
 * GuiUpdate copy. DownloadUpdates fetches packs through one .tmp file each. GetMessage, FindMsg
 * and LaunchInstall use _MMessage, GB and GU, which only a successful InitUI sets.
 */
using System;
using System.IO;
using System.Windows.Forms;
using GUIUpdate;
using GBasic;
using System.Collections.Generic;
using System.Reflection;
using Torvozo.Internationalization;
using GBasicCS;
using System.Diagnostics;

namespace GUICheckUpdate
{
  internal static class Program
  {

    #region Fields
    private const string UpdateKeyword = "update";

    /// <summary>
    /// Stays null when FindUpdates returns early; its last element is read as the latest pack.
    /// </summary>
    private static FlexUpdate[] ServicePacks;
    private static GMMessage _MMessage;

    public static GGBasic GB;
    public static GUI.GGUI GU;
    public static GPLApplication.GGPLApplication GPL;

    public enum EMessageDomain
    {
      Program,
      frmDownload,
      frmMain,
    }
    public static bool BatchMode;

    public static GTrace Trace;
    public static FlexVersion CurrentVersion;
    /// <summary>
    /// Lets InitUI run its setup chain only once after it has succeeded.
    /// </summary>
    private static bool _initUIDone;
    #endregion Fields

    #region Public static methods

    /// <summary>
    /// The enum value of the domain becomes the first lookup key, so Program gives 0 and frmMain
    /// gives 2.
    /// </summary>
    public static string GetMessage(EMessageDomain domain, int num)
    {
      return _MMessage.FindMessage((int)domain, num);
    }

    /// <summary>
    /// The program's main entry point.
    /// </summary>
    [STAThread]
    static void Main(string[] args)
    {
      Application.EnableVisualStyles();
      Application.SetCompatibleTextRenderingDefault(false);

      try
      {
        HandleException.ActivateExceptionHandler();
        Trace = new GTrace(TraceSourceEnum.GuiCheckUpdate);
        // True only when the first argument is "batch" in any letter case, e.g. "BATCH"; extra
        // arguments are ignored.
        BatchMode = args != null && args.Length > 0 && args[0].Equals("batch", StringComparison.OrdinalIgnoreCase);

        string appName = Process.GetCurrentProcess().ProcessName;
        // The total includes this process, so a count above one means another copy is running.
        if (Process.GetProcessesByName(appName).Length + CountMonoInstances(appName + ".exe") > 1)
        {
          MessageBox.Show("The program <" + appName + "> is already running!");
          return;
        }

        CurrentVersion = GG7.GetInstalledVersion();
        Trace.Print(GBasicCS.TraceLevel.Info, "Current version  : " + CurrentVersion.ToString());

        // Must run before the check below, because batch mode depends on NewServicePackAvailable.
        FindUpdates();


        // In batch mode with nothing newer, the program ends without any window; otherwise a
        // failed InitUI also ends it.
        if (!BatchMode || NewServicePackAvailable)
        {
          if (!InitUI())
            return;

          Application.Run(new frmMain());
        }
      }
      finally
      {
        // Runs on the early returns too.
        ResourceFileManager.MyInstance.Dispose();
      }
    }

    /// <summary>
    /// The other copies under Mono: their processes bear the runtime's name (mono-sgen), so that
    /// GetProcessesByName finds none of them; their command lines (/proc/id/cmdline) name the program.
    /// A process that ends while it is read is no other copy.
    /// </summary>
    private static int CountMonoInstances(string exeName)
    {
      // Without /proc the extra count is 0 and only GetProcessesByName counts.
      if (!Directory.Exists("/proc"))
        return 0;
      int count = 0;
      foreach (Process p in Process.GetProcesses())
      {
        try
        {
          if (!p.ProcessName.StartsWith("mono", StringComparison.Ordinal))
            continue;
          // The arguments are NUL-separated and compared by file name only, so
          // "mono\0/opt/x/GUICheckUpdate.exe\0" matches in any folder; the empty last entry is
          // skipped.
          foreach (string arg in File.ReadAllText("/proc/" + p.Id + "/cmdline").Split('\0'))
          {
            if (arg.Length > 0 && Path.GetFileName(arg).Equals(exeName, StringComparison.OrdinalIgnoreCase))
            {
              count++;
              // Counts each process at most once, even if several arguments match.
              break;
            }
          }
        }
        catch (IOException) { }
        catch (UnauthorizedAccessException) { }
        catch (InvalidOperationException) { }
      }
      return count;
    }

    public static void FindUpdates()
    {
      // With a product tag set, ServicePacks stays null, so NewServicePackAvailable is false.
      if (!string.IsNullOrEmpty(CurrentVersion.ProductTag))
        return;

      ServicePacks = FlexUpdate.FindUpdates(GG7.GetServicePackFolder(), CurrentVersion);

      Trace.Print(GBasicCS.TraceLevel.Info, "Latest version   : " + (LatestServicePack != null ? LatestServicePack.Version.ToString() : "not found"));
      if (NewServicePackAvailable)
        Trace.Print(GBasicCS.TraceLevel.Warning, "Update available: " + LatestServicePack.Path);
    }

    /// <summary>
    /// Creates an object of type GB, GPL and GUI
    /// </summary>
    /// <returns></returns>
    private static bool InitUI()
    {
      if (_initUIDone)
        return true;

      GB = GBasic.GBGlobal.GB;
      string sErrorMessage = null;
      bool bInitGPL = true;
      // The same variable receives both error texts. Each step below runs only if the one before
      // succeeded; any failure returns false with _initUIDone unset, so a later call starts over.
      if (GB.Init(ref bInitGPL, ref sErrorMessage, ref sErrorMessage))
      {
        GPL = new GPLApplication.GGPLApplication();
        if (GPL.Init())
        {
          GU = new GUI.GUIGlobal().GU;
          if (GU.Init())
          {
            // --- MMessages ---
            string filenameMessage = Path.Combine(GB.G7Path, "Message\\GMGUICheckUpdate.mdb");
            _MMessage = new GMMessage();
            if (!_MMessage.Init(filenameMessage))
            {
              // Reports the missing or unreadable message file through GB before giving up.
              GB.ErrorInitMessage(GGBasic.MessageForInit(GGBasic.EInitMessages.FileError) + " " + filenameMessage, "GUICheckUpdate", MethodBase.GetCurrentMethod().Name, "");
              return false;
            }

            _initUIDone = true;
            return true;
          }
        }
      }

      return false;
    }

    #region Latest ServicePack
    /// <summary>
    /// Returns the update with highest Version number.
    /// </summary>
    public static FlexUpdate LatestServicePack
    {
      get
      {
        if (ServicePacks == null || ServicePacks.Length == 0)
          return null;

        // The last element counts as the highest version, so the array is read as sorted in
        // ascending order.
        return ServicePacks[ServicePacks.Length - 1];
      }
    }

    /// <summary>
    /// Returns true, if a newer version is avalaible in the local folder.
    /// </summary>
    public static bool NewServicePackAvailable
    {
      // Example: installed 7.2 and last pack 7.3 gives true; equal versions give false.
      get { return LatestServicePack != null && LatestServicePack.Version.CompareTo(CurrentVersion) > 0; }
    }
    #endregion ServicePack


    #region Launch Update
    enum EMsg
    {
      MsgUpdating = 1,
      MsgUpdateDone,
      MsgUpdateFailed,
      MsgUpdateTitle,
      DownloadHeader,
    }
    private static string FindMsg(EMsg msg)
    {
      return GetMessage(Program.EMessageDomain.Program, (int)msg);
    }

    public static void LaunchInstall()
    {
      // Before launching the Update we must check if TSkPhoto is active
      bool KilledTSkPhoto = IsRunningTskPhoto();
      // Its window is closed before copying, and it is restarted later by GuiUpdate.
      if (KilledTSkPhoto)
        StopTskPhoto();

      string LocalDir = Path.Combine(GB.GLocalPath, "G7Update");
      // Emptied and recreated so only the packs of this run are listed in the XML.
      if (Directory.Exists(LocalDir))
        Directory.Delete(LocalDir, true);
      Directory.CreateDirectory(LocalDir);

      List<string> localServicePacks = new List<string>();
      // All found packs are copied in array order, not just the latest.
      foreach (FlexUpdate sp in ServicePacks)
      {
        string localfilename = Path.Combine(LocalDir, Path.GetFileName(sp.Path));
        File.Copy(sp.Path, localfilename, true);
        localServicePacks.Add(localfilename);
      }


      UpdateParam oOUpdate = new UpdateParam();

      oOUpdate.ServicePacks = localServicePacks.ToArray();
      oOUpdate.MsgUpdateFailed = FindMsg(EMsg.MsgUpdateFailed);
      oOUpdate.MsgUpdateDone = FindMsg(EMsg.MsgUpdateDone) + " " + LatestServicePack.Version.ToString();
      oOUpdate.MsgUpdating = FindMsg(EMsg.MsgUpdating);
      oOUpdate.MsgUpdateTitle = FindMsg(EMsg.MsgUpdateTitle);
      oOUpdate.MsgClose = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGGUIDClose);

      // Polls every 100 ms for at most 5 seconds; the restart entry is added even if the window is
      // still open after that.
      if (KilledTSkPhoto)
      {
        DateTime dt = DateTime.Now;
        // Wait 5 seconds until TSkPhoto has closed
        while (DateTime.Now.Subtract(dt).TotalMilliseconds < 5 * 1000 && IsRunningTskPhoto())
          System.Threading.Thread.Sleep(100);
        string g7Path = GGBasic.GetExePath();
        string TSkPhotoExeName = Path.Combine(g7Path, "GTSKPhoto.exe");
        oOUpdate.RestartApps = new GUIUpdate.AppCommand[] { new GUIUpdate.AppCommand(TSkPhotoExeName) };
      }

      // Save parameters into XML-file
      string updateXMLname = Path.Combine(LocalDir, "update.xml");
      // Written before GuiUpdate starts, since its path is passed on the command line.
      oOUpdate.Save(updateXMLname);

      // Start the copy programm GuiUpdate with the parameters as above
      FileInfo filename = new FileInfo(Assembly.GetExecutingAssembly().Location);
      string path = Path.Combine(filename.Directory.FullName, "GuiUpdate.exe");
      string localGuiUpdatePath = Path.Combine(LocalDir, "GuiUpdate.exe");
      // GuiUpdate runs from the copy in LocalDir, not from the program's own folder.
      File.Copy(path, localGuiUpdatePath, true);

      // Arguments: action "update" and the parameter file "update.xml"
      Process.Start(localGuiUpdatePath, "update \"" + updateXMLname + "\"");
    }

    static void StopTskPhoto()
    {
      int hwndTSkPhoto = FindWindowTskPhoto();
      // A handle of 0 means no window was found, and nothing is closed.
      if (hwndTSkPhoto != 0)
        GB.FSystem.CloseWindow(hwndTSkPhoto);
    }
    static bool IsRunningTskPhoto()
    {
      int hwndTSkPhoto = FindWindowTskPhoto();
      return !(hwndTSkPhoto == 0);
    }

    static int FindWindowTskPhoto()
    {
      return GB.FSystem.FindWindowByName("GTskPhoto", null);
    }

    /// <summary>
    /// Downloads in order and returns false at the first failure, leaving packs already downloaded
    /// in place; the header counts them as "2/3" and so on.
    /// </summary>
    public static bool DownloadUpdates(string baseUrl, FlexUpdate[] updates, bool batch)
    {
      string localServicePackFolder = GG7.GetServicePackFolder();
      Directory.CreateDirectory(localServicePackFolder);

      int spNum = 0;
      foreach (FlexUpdate asp in updates)
      {
        spNum++;

        string spbase = Helper.GetFilenameFromPathOrUri(asp.Path);
        string localPath = Path.Combine(localServicePackFolder, spbase);
        string localTmpPath = localPath + ".tmp";

        // A leftover .tmp from an earlier attempt is removed first.
        if (File.Exists(localTmpPath))
          File.Delete(localTmpPath);

        string remoteArchivePath = asp.Path;
        string localArchivFilename = spbase;

        string header = FindMsg(EMsg.DownloadHeader) + " " + spNum + "/" + updates.Length + " : " + localArchivFilename;

        if (frmDownload.DownloadFile(remoteArchivePath, localTmpPath, header))
        {
          // The final name appears only after a complete download; an older file of that name is
          // replaced.
          File.Delete(localPath);
          File.Move(localTmpPath, localPath);
        }
        else
        {
          // Errors while cleaning up are swallowed so the false result is still returned.
          try
          {
            if (File.Exists(localTmpPath))
              File.Delete(localTmpPath);
          }
          catch { }
          return false;
        }
      }

      return true;
    }

    #endregion Launch Update
    #endregion Public static methods

  }
}
