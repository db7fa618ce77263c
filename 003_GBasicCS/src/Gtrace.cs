/*
 * Shared utilities: per-source file logging whose level is read from the registry, reporting of
 * fatal exceptions, WMI network share creation, a numeric input control that can hold null, an
 * Interleaved 2 of 5 barcode renderer and two holders for text printing. GTrace instances are
 * found by TraceSourceEnum in a static table of definitions. Each one appends timestamped lines to
 * its own .log file when the requested level passes either the registry level or the source's
 * built-in minimum. When created with shrinking, it first trims that file to its newest part if
 * the file has grown past the source's size limit. HandleException installs handlers that write
 * the first unhandled exception through a GTrace for the Crash source, show it in a message box
 * and exit the application. The remaining classes stand alone.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Diagnostics;
using System.Xml;
using System.Xml.Serialization;
using System.IO;
using System.Windows.Forms;
using System.Security;
using System.Security.Principal;
using System.Threading;
using Microsoft.Win32;
using System.Globalization;
using System.Management;

namespace GBasicCS
{
    /// <summary>
    /// General
    /// </summary>
    public class GTrace
    {
        /// <summary>
        /// Static description of one trace source: its enum value, a display text, a minimum level
        /// that is always written whatever the registry says, and a size limit for its log file in
        /// kilobytes (multiplied by 1024 in ShrinkTraceFile, with 0 meaning no limit).
        /// </summary>
        private class TraceSourceDef
        {
            private TraceSourceEnum _source;

            public TraceSourceEnum Source
            {
                get { return _source; }
            }
            internal string Name
            {
                get { return _source.ToString(); }
            }

            private TraceLevel _minLevel;

            public string Description
            {
                get { return _description; }
            }

            public TraceLevel MinLevel
            {
                get { return _minLevel; }
            }

            private int _maxSize;

            public int MaxSize
            {
                get { return _maxSize; }
            }

            private string _description;

            /// <summary>
            /// Defaults to TraceLevel.Error as the always-on minimum and a 1000 KB limit, so such a
            /// source's file is trimmed once it reaches 1,024,000 bytes.
            /// </summary>
            public TraceSourceDef(TraceSourceEnum source, string description)
                : this(source, description, TraceLevel.Error, 1000)
            {
            }
            public TraceSourceDef(TraceSourceEnum source, string description, TraceLevel minLevel)
                : this(source, description, minLevel, 1000)
            {
            }
            public TraceSourceDef(TraceSourceEnum source, string description, TraceLevel minLevel, int maxSize)
            {
                _source = source;
                _description = description;
                _minLevel = minLevel;
                _maxSize = maxSize;
            }
        }

        /// <summary>
        /// Definition found in _sources for this instance's enum value; every public constructor
        /// either sets it or throws, so members can use it without a null check.
        /// </summary>
        private TraceSourceDef _sourceDef;
        /// <summary>
        /// Cached registry level, refreshed by CurrentTraceLevel at most once every 10 seconds.
        /// </summary>
        TraceLevel _traceLevel;
        /// <summary>
        /// Starts as DateTime.MinValue, so the first read of CurrentTraceLevel always goes to the
        /// registry.
        /// </summary>
        DateTime _lastReadInRegistry;
        string _path;

        /// <summary>
        /// Builds one new instance per declared source, without trimming any file, so callers can
        /// list each source with its description and levels; these instances are not put in the
        /// GetTrace cache.
        /// </summary>
        public static GTrace[] GetAllSources()
        {
            List<GTrace> ret = new List<GTrace>();
            foreach (TraceSourceDef def in _sources)
            {
                ret.Add(new GTrace(def.Source, false));
            }
            return ret.ToArray();
        }

        /// <summary>
        /// Transforme un tableau d'octets en chaîne hexa
        /// </summary>
        /// <param name="barr">Le tableau</param>
        public static string ByteArrayToString(byte[] barr)
        {
            if (barr == null || barr.Length == 0)
            {
                return string.Empty;
            }
            return ByteArrayToString(barr, barr.Length);
        }

        /// <summary>
        /// Transforme un tableau d'octets en chaîne hexa
        /// </summary>
        /// <param name="barr">Le tableau</param>
        /// <param name="length">length le nbr de data</param>
        public static string ByteArrayToString(byte[] barr, int length)
        {
            // A length larger than barr.Length makes barr[i] throw IndexOutOfRangeException; it is
            // not clamped here.
            if (barr == null || length <= 0)
            {
                return string.Empty;
            }
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            for (int i = 0; i < length; i++)
            {
                // "X02" gives two uppercase hex digits per byte, so { 0x0A, 0xFF } becomes "0AFF".
                sb.Append(barr[i].ToString("X02"));
            }
            return sb.ToString();
        }


        /// <summary>
        /// Constructor of Trace instance
        /// </summary>
        public GTrace(TraceSourceEnum source)
            : this(source, true)
        {
        }
        /// <summary>
        /// Constructor of Trace instance
        /// </summary>
        public GTrace(TraceSourceEnum source, bool shrinkTraceFile)
        {
            // Linear search of the static table; an enum value with no entry leaves _sourceDef
            // null and the constructor throws just below.
            foreach (TraceSourceDef def in _sources)
            {
                if (source == def.Source)
                {
                    _sourceDef = def;
                    break;
                }
            }
            if (_sourceDef == null)
            {
                throw new Exception("Invalid TraceSourceEnum " + source.ToString());
            }
            // Trimming happens only here, at construction, so a long-lived instance never trims
            // again however large its file grows.
            if (shrinkTraceFile && _sourceDef.MaxSize > 0)
            {
                ShrinkTraceFile();
            }
        }
        /// <summary>
        /// Constructor of Trace instance
        /// </summary>
        private GTrace(TraceSourceDef def)
        {
            _sourceDef = def;
        }

        /// <summary>
        /// Return GTrace instance of a static instance
        /// </summary>
        public static GTrace GetTrace(TraceSourceEnum source, bool shrinkTraceFile)
        {
            // One shared instance per source is kept in _currentTraces; shrinkTraceFile only
            // matters for the call that creates it, later calls return the cached instance
            // unchanged.
            foreach (GTrace tr in _currentTraces)
            {
                if (tr.Source == source)
                {
                    return tr;
                }
            }
            GTrace ret = new GTrace(source, shrinkTraceFile);
            _currentTraces.Add(ret);
            return ret;
        }

        protected String RegistryKey
        {
            // Relative to HKEY_USERS, so the level lives under the .Default user's hive and one
            // subkey per source, named after the enum member.
            get { return ".Default\\Software\\IXNOREL\\Trace\\" + _sourceDef.Name; }
        }

        public void SetTraceLevel(TraceLevel newTraceLevel)
        {
            _traceLevel = newTraceLevel;
            // Marking the cache as fresh makes the new level apply at once instead of being
            // overwritten by the next registry read.
            _lastReadInRegistry = DateTime.Now;
            RegistryKey key = Microsoft.Win32.Registry.Users.CreateSubKey(RegistryKey);
            // CreateSubKey creates the subkey path when it is absent; the level is stored as a
            // DWORD holding the TraceLevel number (Off 0, Error 1, Warning 2, Info 3, Verbose 4).
            key.SetValue("Level", _traceLevel, Microsoft.Win32.RegistryValueKind.DWord);
        }


        public TraceSourceEnum Source
        {
            get { return _sourceDef.Source; }
        }


        public string Description
        {
            get { return _sourceDef.Description; }
        }


        public TraceLevel MinTraceLevel
        {
            get { return _sourceDef.MinLevel; }
        }

        /// <summary>
        /// TraceLevel Date Property (Read Only)
        /// </summary>
        public TraceLevel CurrentTraceLevel
        {
            get
            {
                // do not read every time in registry for performance
                if (DateTime.Now.Subtract(_lastReadInRegistry).TotalSeconds < 10)
                {
                    return _traceLevel;
                }
                // After 10 seconds the registry is read again, so a level changed in the registry
                // by another process takes effect within about 10 seconds.
                _traceLevel = ReadTraceLevelInRegistry();
                _lastReadInRegistry = DateTime.Now;
                return _traceLevel;
            }
        }
        /// <summary>
        /// Read Trace Source in Registry
        /// </summary>
        protected TraceLevel ReadTraceLevelInRegistry()
        {
            // A missing key, a missing "Level" value or a value that is not an integer all fall
            // back to Off, leaving only the source's MinLevel in force.
            TraceLevel ret = TraceLevel.Off;
            RegistryKey key = Microsoft.Win32.Registry.Users.OpenSubKey(RegistryKey, false);
            if (key != null)
            {
                {
                    Object value = key.GetValue("Level");
                    if (value != null)
                    {
                        // GetValue returns a DWORD as int, so the uint case is only an extra
                        // allowance; a string value is ignored rather than parsed.
                        if (value is int || value is uint)
                        {
                            ret = (TraceLevel)Convert.ToInt32(value);
                        }
                    }
                }
            }
            return ret;
        }

        protected String Path
        {
            get
            {
                // Computed once per instance and then cached, including the appended "Log" folder.
                if (!String.IsNullOrEmpty(_path))
                {
                    return _path;
                }
                // GG7.GetGLocalPath supplies the base folder; when it returns null or empty the
                // hard-coded folder below is used instead.
                _path = GG7.GetGLocalPath();
                if (String.IsNullOrEmpty(_path))
                {
                    _path = @"c:\ixnorel7";
                }
                // On this recursive call _path is already set, so Path returns at once and "Log"
                // is appended only once, e.g. c:\ixnorel7\Log.
                _path = System.IO.Path.Combine(Path, "Log");
                return _path;
            }
        }

        public string TraceFilename
        {
            // One file per source in the Log folder, named after the enum member, e.g. Crash.log
            // for TraceSourceEnum.Crash.
            get { return System.IO.Path.Combine(Path, _sourceDef.Name + ".log"); }
        }


        public bool IsTraceEnabled(TraceLevel level)
        {
            // TraceLevel values grow with verbosity, so a level passes when it is at or below
            // either limit; e.g. GDTAImport has MinLevel Verbose and therefore writes everything
            // even when the registry says Off, while a source with MinLevel Off writes only what
            // the registry level allows.
            return level == TraceLevel.Off || level <= CurrentTraceLevel || level <= MinTraceLevel;
        }
        /// <summary>
        /// Print the text message if tracing is activated
        /// </summary>
        /// <param name="level">The trace level for this instance</param>
        /// <param name="msg">The message to print if tracing</param>
        public void Print(TraceLevel level, String msg)
        {
            if (IsTraceEnabled(level))
            {
                // The timestamp takes 23 characters and is followed by a space, the level's
                // initial and another space, 26 in all, so continuation lines of a multi-line
                // message are indented by 26 spaces to line up under the text; PartialLoad relies
                // on this indentation to find the start of an entry.
                string lf = "\r\n" + new string(' ', 26);
                msg = msg.Replace("\r\n", lf);
                // level.ToString()[0] gives one letter per level: E, W, I, V, or O for Off.
                msg = DateTime.Now.ToString("yyyy'-'MM'-'dd HH':'mm':'ss'.'fff", CultureInfo.InvariantCulture) + " " + level.ToString()[0] + " " + msg + "\r\n";
                try
                {
                    // The folder is created on each write so that logging works even if the Log
                    // folder was deleted; any IO failure is swallowed so that tracing never throws
                    // into the caller.
                    Directory.CreateDirectory(Path);
                    File.AppendAllText(TraceFilename, msg);
                }
                catch (Exception)
                {
                }
            }
        }
        /// <summary>
        /// Print the formatted text message
        /// </summary>
        /// <param name="level">The trace level for this instance</param>
        /// <param name="format">Format for this instance</param>
        /// <param name="args">The Arguments for the format</param>
        public void Print(TraceLevel level, String format, params Object[] args)
        {
            // String.Format throws FormatException here, before any check of the level, if format
            // and args do not match.
            Print(level, String.Format(format, args));
        }

        #region Objet
        /// <param name="level"></param>
        /// <param name="message"></param>
        /// <param name="obj"></param>
        public void PrintObject(TraceLevel level, string message, object obj)
        {
            // Checked before serializing so that a disabled level costs no XmlSerializer work.
            if (IsTraceEnabled(level))
            {
                StringBuilder strb = new StringBuilder();
                bool customMessage = !String.IsNullOrEmpty(message);
                if (customMessage)
                {
                    // Enclose custom messages in a <Trace> node.
                    strb.Append("<Trace info=\"");
                    // Escaped because the message goes inside an XML attribute; quotes and angle
                    // brackets become entities.
                    strb.Append(SecurityElement.Escape(message));
                    strb.Append("\">");
                }
                strb.Append(SerializeObject(obj));
                if (customMessage)
                {
                    strb.Append("</Trace>");
                }
                this.Print(level, strb.ToString());
            }
        }

        /// <summary>
        /// Serializes obj with an XmlSerializer for its runtime type and returns the XML as text;
        /// null gives "null", and a type the serializer cannot handle gives an empty string instead
        /// of an exception.
        /// </summary>
        private string SerializeObject(Object obj)
        {
            if (obj == null)
            {
                return "null";
            }
            XmlWriterSettings ws = new XmlWriterSettings();
            ws.Encoding = Encoding.Default;
            // Without the declaration the fragment can be nested inside the <Trace> element built
            // by PrintObject.
            ws.OmitXmlDeclaration = true;
            MemoryStream memoryStream = new MemoryStream();
            XmlWriter writer = XmlWriter.Create(memoryStream, ws);
            try
            {
                XmlSerializer xmlSerializer = new XmlSerializer(obj.GetType());
                xmlSerializer.Serialize(writer, obj);
                return Encoding.Default.GetString(memoryStream.ToArray());
            }
            catch (Exception)
            {
                return "";
            }
        }

        #endregion objet

        /// <summary>
        /// Errors such as a locked or missing file are ignored; File.Delete does not throw for a
        /// file that is already gone.
        /// </summary>
        public void DeleteTraceFile()
        {
            try
            {
                File.Delete(TraceFilename);
            }
            catch (Exception)
            {
            }
        }
        protected void ShrinkTraceFile()
        {
            // MaxSize 0 means no limit; the constructor also skips the call in that case, so this
            // guards other callers.
            if (_sourceDef.MaxSize == 0)
            {
                // unlimited
                return;
            }
            FileInfo f = new FileInfo(TraceFilename);
            // MaxSize is in kilobytes and the multiplication uses long; e.g. MaxSize 50000 gives
            // 51,200,000 bytes.
            long maxLength = _sourceDef.MaxSize * 1024L;
            if (!f.Exists || f.Length < maxLength)
            {
                return;
            }
            // Keeps the newest 75 % of the limit so the file is not trimmed again at the next
            // start; with the default 1000 KB limit the file is cut to its last 768,000 bytes.
            ShrinkFile((int)(maxLength * .75));
        }
        /// <summary>
        /// Last length bytes of the file
        /// </summary>
        /// <param name="size">Length to keep</param>
        public string PartialLoad(long size)
        {
            byte[] buffer = null;
            // FileShare.ReadWrite lets the file be read while another writer still has it open.
            using (FileStream fs = new FileStream(TraceFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            {
                if (fs.Length < size)
                {
                    // A file shorter than size is read whole, so the seek below never goes before
                    // the start of the file.
                    size = (int)fs.Length;
                }
                buffer = new byte[size];
                fs.Seek(-size, SeekOrigin.End);
                fs.Read(buffer, 0, buffer.Length);
            }
            // The cut may fall in the middle of a line or a multi-byte character, so the text up
            // to the first line break is discarded.
            string strbuffer = Encoding.UTF8.GetString(buffer);
            int pos = 0;
            do
            {
                // Skips line breaks followed by whitespace, because those start the 26-space
                // continuation lines written by Print; the loop stops at the first line that
                // begins with a timestamp.
                pos = strbuffer.IndexOf("\r\n", pos);
                if (pos < 0 || pos + 2 >= strbuffer.Length)
                {
                    // No line break, or one at the very end of the text, means no complete entry
                    // is available and nothing is kept.
                    return String.Empty;
                }
                pos += 2;
            }
            while (Char.IsWhiteSpace(strbuffer[pos]));
            return strbuffer.Substring(pos);
        }
        /// <summary>
        /// Replaces the whole log file with its tail as returned by PartialLoad; any failure,
        /// including a file that does not exist, leaves the file as it was.
        /// </summary>
        private void ShrinkFile(int newlen)
        {
            try
            {
                string strLastFile = PartialLoad(newlen);
                // Write it at the beginning of the Log file
                File.WriteAllText(TraceFilename, strLastFile, Encoding.Default);
            }
            catch (Exception)
            {
            }
        }

        #region Declarations Sources//Levels

        #region Déclarations des sources à tracer

        /// <summary>
        /// Table of every traceable source; the constructor throws for any TraceSourceEnum value
        /// missing from this list.
        /// </summary>
        private static TraceSourceDef[] _sources = new TraceSourceDef[] {
            new TraceSourceDef(TraceSourceEnum.GKDLibCs, "Coding Library"),

            new TraceSourceDef(TraceSourceEnum.GACDTA, "DTA: Access Control", TraceLevel.Error, 100000),
            new TraceSourceDef(TraceSourceEnum.WelbeLor, "DTA: Catalog Publishing", TraceLevel.Off),
            new TraceSourceDef(TraceSourceEnum.GDTASale, "DTA: Orders Integration", TraceLevel.Off),
            new TraceSourceDef(TraceSourceEnum.GUiDta, "DTA: GUIDTA", TraceLevel.Error),
            new TraceSourceDef(TraceSourceEnum.GDTAImport, "DTA: Catalogue Import", TraceLevel.Verbose, 5000), // trop de reseau sinon

            new TraceSourceDef(TraceSourceEnum.GMDB, "Databases Manager", TraceLevel.Error, 50000),

            new TraceSourceDef(TraceSourceEnum.GSale, "Cash Desks Shared Database", TraceLevel.Error),

            
            new TraceSourceDef(TraceSourceEnum.GInvoicing, "Invoicing", TraceLevel.Off),
            new TraceSourceDef(TraceSourceEnum.GICRide, "Invoicing: Pay per Use", TraceLevel.Off),
            new TraceSourceDef(TraceSourceEnum.GICSector, "Invoicing: xls (all)", TraceLevel.Off),
            new TraceSourceDef(TraceSourceEnum.GICSectorIndiv, "Invoicing: xls (indiv)", TraceLevel.Off),

            new TraceSourceDef(TraceSourceEnum.GHandshake, "Handshake", TraceLevel.Error),
            new TraceSourceDef(TraceSourceEnum.GAutomat, "Skibadge", TraceLevel.Info),

            new TraceSourceDef(TraceSourceEnum.GDrvCoUnlimited, "Coder: Unlimited"),
            new TraceSourceDef(TraceSourceEnum.GDrvKDGate, "Coder: KD.Gate/MobileReader"),
            new TraceSourceDef(TraceSourceEnum.GSD360, "Coder: CO370TX"),
            new TraceSourceDef(TraceSourceEnum.GDrvKeyDuo, "Coder: KeyDetector Duo"),

            new TraceSourceDef(TraceSourceEnum.GEvoSB, "Printer: Evolis (Skibadge)"),
            new TraceSourceDef(TraceSourceEnum.GDrvPF4USB, "Printer: Intermec PF4i"),
            new TraceSourceDef(TraceSourceEnum.GDrvWinPrinter, "Printer: Windows printer"),

            new TraceSourceDef(TraceSourceEnum.Display, "Display(Torvozo KC350)"),


            new TraceSourceDef(TraceSourceEnum.GTSKPrinting, "Printing Task"),
            new TraceSourceDef(TraceSourceEnum.GTSKPhoto, "Photo Task (Ski 370)", TraceLevel.Info),

            new TraceSourceDef(TraceSourceEnum.GAdmin, "Administration", TraceLevel.Info),

            new TraceSourceDef(TraceSourceEnum.Template, "Business Templates"),

            new TraceSourceDef(TraceSourceEnum.GuiCheckUpdate, "Flexible Update"),

            new TraceSourceDef(TraceSourceEnum.GuiKDReader, "Self Service Reader"),

            new TraceSourceDef(TraceSourceEnum.Crash, "Crash (exception)"),

            new TraceSourceDef(TraceSourceEnum.PaymentTerminal, "Payment Terminal", TraceLevel.Error, 10000),
            new TraceSourceDef(TraceSourceEnum.FiscalDevice, "Fiscal Device"),

            new TraceSourceDef(TraceSourceEnum.CashDeskServices, "Cash Desk "),
            new TraceSourceDef(TraceSourceEnum.TransferDatabase, "Transfer/Check database", TraceLevel.Info),


            new TraceSourceDef(TraceSourceEnum.GBasicError, "Error details (GBasic.GError)"),
            new TraceSourceDef(TraceSourceEnum.GTSKOrder, "Tache de chargement des commandes", TraceLevel.Error, 50000),
            new TraceSourceDef(TraceSourceEnum.GWSDTA, "WebService", TraceLevel.Error, 100000),
        };

        #endregion Déclaration des sources à tracer
        #endregion desclarations Sources//levels

        /// <summary>
        /// Cache of instances handed out by GetTrace, one per source.
        /// </summary>
        private static List<GTrace> _currentTraces = new List<GTrace>();
    }

    public static class HandleException
    {
        /// <summary>
        /// Keeps repeated calls from subscribing the handlers more than once.
        /// </summary>
        private static bool exceptionHandlerInstalled;
        /// <summary>
        /// Set by the first handler that runs, so only the first unhandled exception is traced and
        /// shown even if both events fire for it.
        /// </summary>
        private static bool exceptionWasHandled;

        /// <summary>
        /// Activer l'appel des fonctions de trace et d'affichage en cas d'exception
        /// </summary>
        public static void ActivateExceptionHandler()
        {
            if (exceptionHandlerInstalled)
            {
                return;
            }
            exceptionHandlerInstalled = true;
            Application.ThreadException += new ThreadExceptionEventHandler(Handle_Application_ThreadException);
            // Routes exceptions thrown on the UI thread to Application.ThreadException instead of
            // the default dialog; Windows Forms only accepts this call before the first window is
            // created, so activation must happen early at startup.
            Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException);
            AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(Handle_CurrentDomain_UnhandledException);
        }

        /// <summary>
        /// Trace and display exception
        /// </summary>
        /// <param name="ex">exception</param>
        public static void ShowException(Exception ex)
        {
            // "(E)" marks an exception reported explicitly; unlike the handlers this neither sets
            // exceptionWasHandled nor exits.
            TraceAndShowException("(E) " + ex.ToString());
        }
        private static void Handle_Application_ThreadException(object sender, ThreadExceptionEventArgs t)
        {
            if (exceptionWasHandled)
            {
                return;
            }
            exceptionWasHandled = true;
            // "(T)" marks an exception raised on a Windows Forms thread.
            TraceAndShowException("(T) " + t.Exception.ToString());
            Application.Exit();
        }
        private static void Handle_CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            if (exceptionWasHandled)
            {
                return;
            }
            exceptionWasHandled = true;
            string message = null;
            if (e.ExceptionObject is Exception)
            {
                message = ((Exception)e.ExceptionObject).ToString();
            }
            else
            {
                // The exception object need not derive from Exception, so its type name is logged
                // instead.
                message = e.ToString() + " (" + e.ExceptionObject.GetType().ToString() + ")";
            }
            // "(D)" marks an exception reported by the AppDomain.
            TraceAndShowException("(D) " + message);
            Application.Exit();
        }

        /// <summary>
        /// Writes msg, prefixed with the process name, to the Crash trace at Error level and then
        /// shows it in a message box; each step has its own try so a logging failure still lets the
        /// box appear.
        /// </summary>
        private static void TraceAndShowException(string msg)
        {
            try
            {
                // A new instance rather than GetTrace, so the Crash log is also checked for
                // trimming each time a fatal error is reported.
                GTrace trError = new GTrace(TraceSourceEnum.Crash);
                Process proc = Process.GetCurrentProcess();
                if (proc != null)
                {
                    msg = proc.ProcessName + ": " + msg;
                }
                trError.Print(TraceLevel.Error, msg);
            }
            catch
            {
            }
            try
            {
                // ServiceNotification shows the box on the active desktop even when the process
                // has no window of its own.
                MessageBox.Show("Fatal Error\r\n\r\n" + msg, "Fatal Error", MessageBoxButtons.OK,
                    MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification);
            }
            catch
            {
            }
        }
    }

    public static class ManagementHelper
    {
        #region Partie WMI

        /// <summary>
        /// Bit flags of a Win32 security descriptor's control field; only SE_DACL_PRESENT is used
        /// below.
        /// </summary>
        internal enum ControlFlags : uint
        {
            SE_OWNER_DEFAULTED = 0x0001,
            SE_GROUP_DEFAULTED = 0x0002,
            SE_DACL_PRESENT = 0x0004,
            SE_DACL_DEFAULTED = 0x0008,
            SE_SACL_PRESENT = 0x0010,
            SE_SACL_DEFAULTED = 0x0020,
            SE_DACL_AUTO_INHERIT_REQ = 0x0100,
            SE_SACL_AUTO_INHERIT_REQ = 0x0200,
            SE_DACL_AUTO_INHERITED = 0x0400,
            SE_SACL_AUTO_INHERITED = 0x0800,
            SE_DACL_PROTECTED = 0x1000,
            SE_SACL_PROTECTED = 0x2000,
            SE_SELF_RELATIVE = 0x8000
        }

        /// <summary>
        /// Return codes of the WMI Win32_Share Create method, cast from its ReturnValue so a
        /// failure shows a readable name in the exception text.
        /// </summary>
        internal enum MethodStatus : uint
        {
            Success = 0,
            AccessDenied = 2,
            UnknownFailure = 8,
            InvalidName = 9,
            InvalidLevel = 10,
            InvalidParameter = 21,
            DuplicateShare = 22,
            RedirectedPath = 23,
            UnknownDevice = 24,
            NetNameNotFound = 25
        }

        /// <summary>
        /// Calls the WMI Win32_Share.Create method for folderPath; a non-zero return code, e.g.
        /// DuplicateShare when the share name already exists, becomes an exception naming the
        /// share, folder and status.
        /// </summary>
        internal static void AddSharedFolder(string folderPath, string shareName, string description, ManagementObject securityDescriptor)
        {
            // create share
            ManagementClass managementClass = new ManagementClass("Win32_Share");
            ManagementBaseObject inputArgs = managementClass.GetMethodParameters("Create");
            inputArgs["Description"] = description;
            inputArgs["Name"] = shareName;
            inputArgs["Path"] = folderPath;
            inputArgs["Type"] = 0x0; // disk drive 
            // Leave the rest of the properties alone (null)
            inputArgs["Password"] = null;// private shared folders don't need passwords!
            // The descriptor built by GetSecurityDescriptor sets the share-level permissions; with
            // null WMI would apply its own default access.
            inputArgs["Access"] = securityDescriptor;
            ManagementBaseObject outParams = managementClass.InvokeMethod("Create", inputArgs, null);
            MethodStatus rcode = (MethodStatus)outParams.Properties["ReturnValue"].Value;
            if (rcode != MethodStatus.Success)
            {
                throw new Exception(string.Format("AddSharedFolder failed. Share:<{0}> Folder:<{1}> Result:{2}", shareName, folderPath, rcode));
            }
        }


        /// <summary>
        /// Builds a Win32_SecurityDescriptor whose DACL holds one Allow entry giving accessMask to
        /// the given SID, with container and object inheritance flags.
        /// </summary>
        internal static ManagementObject GetSecurityDescriptor(SecurityIdentifier securityIdentifier, System.Security.AccessControl.FileSystemRights accessMask)
        {
            byte[] sidArray = new byte[securityIdentifier.BinaryLength];
            // WMI expects the SID as its binary byte form, not as the S-1-... string.
            securityIdentifier.GetBinaryForm(sidArray, 0);

            ManagementObject trustee = new ManagementClass("Win32_Trustee");
            trustee["SID"] = sidArray;

            ManagementObject ace = new ManagementClass("Win32_Ace");
            ace["AccessMask"] = accessMask;
            ace["AceFlags"] = System.Security.AccessControl.InheritanceFlags.ContainerInherit | System.Security.AccessControl.InheritanceFlags.ObjectInherit;
            ace["AceType"] = System.Security.AccessControl.AccessControlType.Allow;
            ace["Trustee"] = trustee;

            ManagementObject securityDescriptor = new ManagementClass("Win32_SecurityDescriptor");
            // Without SE_DACL_PRESENT the DACL set below would not be taken into account.
            securityDescriptor["ControlFlags"] = ControlFlags.SE_DACL_PRESENT;
            securityDescriptor["DACL"] = new object[] { ace };
            return securityDescriptor;
        }

        /// <summary>
        /// Creates a network share of a specific folder with the specified permissions to the Everyone group.
        /// </summary>
        /// <param name="path">The physical folder to share.</param>
        /// <param name="shareName">The name to give the network share.</param>
        public static void CreateShareEveryoneFullControl(string path, string shareName)
        {
            // When SecurityHelper.RecordedOnly returns true for this description the method
            // returns without creating any share.
            if (SecurityHelper.RecordedOnly("network share " + shareName + " of folder " + path + ", full control for Everyone")) return;
            // WorldSid is the well-known Everyone group.
            SecurityIdentifier securityIdentifier = new SecurityIdentifier(WellKnownSidType.WorldSid, null);
            ManagementObject securityDescriptor = GetSecurityDescriptor(securityIdentifier, System.Security.AccessControl.FileSystemRights.FullControl);
            AddSharedFolder(path, shareName, shareName, securityDescriptor);
        }
        #endregion Partie WMI
    }


    /// <summary>
    /// This is a simple control that allows the user to select a number or null.  It is based
    /// on the standard NumericUpDown control that ships with the framework.
    /// </summary>
    public class NullableNumericUpDown : NumericUpDown
    {
        /// <summary>
        /// Internal variable used to cache the value of the control.
        /// </summary>
        Nullable<int> _value;
        /// <summary>
        /// True while the Value setter changes base.Value and Text, so that the overrides below do
        /// not feed those changes back into _value.
        /// </summary>
        Boolean disableValueRefresh;

        /// <summary>
        /// The value or null of the control, bindable.
        /// </summary>
        [System.ComponentModel.Bindable(true)]
        public Nullable<int> Value
        {
            set
            {
                this.disableValueRefresh = true;
                // Assigning base.Value throws ArgumentOutOfRangeException when the value lies
                // outside Minimum and Maximum, before _value is touched.
                if (value.HasValue)
                {
                    base.Value = value.Value;
                    this.Text = value.ToString();
                }
                else
                {
                    this.Text = String.Empty;
                }
                this.disableValueRefresh = false;
                // Called after the flag is cleared so that ValueChanged fires once, for the
                // nullable value, and only when it really changes.
                SetValue(value);
            }

            get
            {
                return _value;
            }
        }


        /// <summary>
        /// Internal method for setting the value of the control.
        /// </summary>
        /// <param name="value">The value to set the control to.</param>
        private void SetValue(Nullable<int> value)
        {
            // Raises ValueChanged only when the nullable value differs, so null to 5 fires while 5
            // to 5 does not.
            Nullable<int> save = _value;

            if (save != value)
            {
                _value = value;
                // base.OnValueChanged is called here instead of from the override below, which is
                // what ties the event to the nullable value.
                base.OnValueChanged(new EventArgs());
            }
        }


        /// <summary>
        /// Protected override called when the value of the control changes.  In this
        /// case the contol may not actually be changing, at least referentially.
        /// </summary>
        /// <param name="e">Always EventArgs.Empty.</param>
        protected override void OnValueChanged(EventArgs e)
        {
            if (!this.disableValueRefresh)
            {
                // The cast drops any fraction, so a control with decimal places turns 2.7 into 2.
                SetValue((int)base.Value);
            }
        }


        /// <summary>
        /// Called when the text of the control changes.  If the text doesn't consist of
        /// a number we set the control to null.
        /// </summary>
        /// <param name="e">Always called with EventArgs.Empty.</param>
        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);

            // Clearing the box by hand sets the value to null; text that is not empty is left for
            // the base control to parse into base.Value.
            if (!this.disableValueRefresh && String.IsNullOrEmpty(this.Text))
            {
                SetValue(null);
            }
        }
    }

    /// <summary>
    /// Fabrique un code-barres «Code 2 of 5 Interleaved» (ITF)
    /// </summary>
    /// <param name="data">le code a afficher</param>
    /// <param name="height">la hauteur du bitmap resultat</param>
    /// <param name="widePixels">le nombre de pixel pour un wide</param>
    /// <param name="narrowPixels">le nombre de pixel pour un narrow</param>
    /// <returns>Bitmap du code</returns>
    public static class Barcode
    {

        /// <summary>
        /// Draws an Interleaved 2 of 5 barcode for a string of digits; an odd-length string gets a
        /// leading zero, e.g. "123" becomes "0123", and any character other than 0–9 gives an index
        /// outside the table and throws.
        /// </summary>
        public static Bitmap DrawBarcode2Of5Interleaved(string data, int height, int narrowPixels, int widePixels)
        {
            // S'assurer la longueur est paire !
            if ((data.Length % 2) != 0)
            {
                data = "0" + data;
            }
            // One row per digit 0–9, five elements each, true meaning wide; every row has exactly
            // two wide elements, as the code requires.
            bool[,] bars = new bool[,]
            {
                {false , false , true , true , false},
                {true , false , false , false , true},
                {false , true , false , false , true},
                {true , true , false , false , false},
                {false , false , true , false , true},
                {true , false , true , false , false},
                {false , true , true , false , false},
                {false , false , false , true , true},
                {true , false , false , true , false},
                {false , true , false , true , false},
            };
            // Start pattern of four narrow elements: bar, space, bar, space.
            bool[] initial = new bool[] { false, false, false, false };
            // Stop pattern: wide bar, narrow space, narrow bar.
            bool[] final = new bool[] { true, false, false };
            int numberCount = data.Length / 2;
            // Each pair of digits takes ten elements; e.g. "1234" gives 4 + 3 + 20 = 27 elements.
            bool[] elements = new bool[initial.Length + final.Length + (10 * numberCount)];
            initial.CopyTo(elements, 0);
            final.CopyTo(elements, elements.Length - final.Length);
            int i = 0;
            int k = 0;
            int j = initial.Length;
            while (i < numberCount)
            {
                int barDigit = data[k++] - (int)'0';
                int spaceDigit = data[k++] - (int)'0';

                for (int d = 0; d < 5; d++)
                {
                    // The first digit of each pair sets the widths of the five bars and the second
                    // those of the five spaces between them, so elements alternate bar, space,
                    // bar, space.
                    elements[j++] = bars[barDigit, d];
                    elements[j++] = bars[spaceDigit, d];
                }
                ++i;
            }
            // Each digit uses three narrow and two wide elements, plus start, stop and margin
            // terms; e.g. "12" with narrow 1 and wide 3 gives 18 + 2 + 6 + 3 + 2 = 31 pixels, of
            // which the elements fill 27 and the rest stays white from the Clear below.
            int width = ((3 * narrowPixels) + (2 * widePixels)) * data.Length + (2 * narrowPixels) + (2 * widePixels) + widePixels + (2 * narrowPixels);
            // 24 bits: Mono's GDI+ (libgdiplus) cannot draw on a 16-bit RGB555 bitmap.
            Bitmap ret = new Bitmap(width, height, System.Drawing.Imaging.PixelFormat.Format24bppRgb);
            Graphics g = Graphics.FromImage(ret);

            g.Clear(Color.White);

            int pos = 0;
            for (int m = 0; m < elements.Length; m++)
            {
                int w = elements[m] ? widePixels : narrowPixels;
                // Even positions are bars, drawn black; odd positions are spaces and only advance
                // pos over the white background.
                if ((m % 2) == 0)
                {
                    g.FillRectangle(Brushes.Black, pos, 0, w, height);
                }
                pos += w;
            }
            g.Dispose();
            return ret;
        }
    }


    /// <summary>
    /// Settings for printing a block of text; all fields are public and carry no checks or defaults
    /// beyond those of their types.
    /// </summary>
    public class PrintTextParam
    {
        public SizeF Frame;
        public int TextColor;
        public int BackColor;
        public bool WhiteOnBlack; // marche pas avec les thermiques, seulement les imprimantes
        public int Rotation;
        // parametres en points
        public float FontHeight;
        public float FontWidth;
        public string FontName;
        public System.Drawing.FontStyle Style;
        public StringAlignment Alignment;
        public StringAlignment LineAlignment;
    }

    /// <summary>
    /// Result of printing text: the rendered bitmap, where to place it and its rotation, all fixed
    /// by the constructor and read-only afterwards.
    /// </summary>
    public class PrintTextAnswer
    {
        public PrintTextAnswer(Bitmap bmp, Point location, int rotation)
        {
            _bmp = bmp;
            _location = location;
            _rotation = rotation;
        }

        private Bitmap _bmp;

        public Bitmap bmp
        {
            get { return _bmp; }
        }

        private Point _location;

        public Point Location
        {
            get { return _location; }
        }

        private int _rotation;

        public int Rotation
        {
            get { return _rotation; }
        }
    }

}
