/*
 * Declares the shared logging vocabulary, which is the ordered trace levels and the list of trace
 * source names, plus constant strings for assembly attributes.
 */
using System.Reflection;

namespace GBasicCS
{
    /// <summary>
    /// Levels count up from Off as 0 to Verbose as 4, so "at least as detailed as" can be tested by
    /// comparing values numerically.
    /// </summary>
    public enum TraceLevel
    {
        Off,
        Error,
        Warning,
        Info,
        Verbose,
    };

    /// <summary>
    /// Members take values 0, 1, 2 and so on in declaration order. Inserting or removing a member
    /// in the middle shifts the number of every later member, so any stored or transmitted numeric
    /// value would then name a different source.
    /// </summary>
    public enum TraceSourceEnum
    {
        GKDLibCs,
        GACDTA,
        GMDB,
        GICRide,
        GICSector,
        GICSectorIndiv,
        WelbeLor, 
        GDTASale,
        GSale,
        GHandshake,
        GAutomat,
        GDrvCoUnlimited,
        GDrvKDGate,
        GSD360,
        GDrvKeyDuo,
        GEvoSB,
        GDrvPF4USB,
        GTSKPrinting,
        GAdmin,
        GDTAImport,
        Crash,
        Template,
        GuiCheckUpdate,
        GBasicError,
        GInvoicing,
        FiscalDevice,
        CashDeskServices,
        GTSKPhoto,
        GUiDta,
        PaymentTerminal,
        TransferDatabase,
        GuiKDReader,
        Display,
        GTSKOrder,
        GDrvWinPrinter,
        GWSDTA,
    };

    /// <summary>
    /// Constants rather than read-only fields, so they can feed attribute arguments, which only
    /// accept compile-time values.
    /// </summary>
    public static class VersionInfo
    {
        public const string AssemblyCompany = "TORVOZO France S.A.S.";
        public const string AssemblyProduct = "Flexible";
        public const string AssemblyCopyright = "Copyright © TORVOZO 2009";
        public const string AssemblyTrademark = "http://www.torvozo.com/";
        public const string AssemblyCulture = "";
    }
}
