using System.Reflection;
using System.Resources;

namespace Torvozo.AddOnMIREREX
{
    /// <summary>
    /// Provides the name of the localization database.
    /// </summary>
    internal static class MyLocalization
    {
        /// <summary>
        /// returns the file name of the resource file in the compiled (and linked) resource; this name is the same as the assembly name with the suffix .mdb
        /// </summary>
        public static string MdbFileName
        {
            // Resolves to the assembly that contains this class, so the localization database name
            // follows that assembly's name.
            get { return Assembly.GetExecutingAssembly().GetName().Name + ".mdb"; }
        }
    }
}
