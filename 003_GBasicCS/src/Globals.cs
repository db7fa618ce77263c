namespace GBasicCS
{
    /// <summary>
    /// Imported by GUITransmission (Imports GBasicCS.GCGlobal); none of its members is called.
    /// </summary>
    public static class GCGlobal
    {
    }

    /// <summary>
    /// Imported by SydeLor as VB6 (Imports VB6 = GBasicCS.GlobalVB6); none of its members is
    /// called.
    /// </summary>
    public static class GlobalVB6
    {
    }

    public static partial class Tool
    {
        /// <summary>
        /// Numbers of the global messages (domain 0 of the message database).
        /// </summary>
        public enum MessagesGlobal
        {
            Servers = 1,
        }
    }
}
