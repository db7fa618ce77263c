using System;
using System.Diagnostics;

namespace Torvozo.WebCam
{
    /// <summary>
    /// Carries one trace line of the capture classes (DShowCapture.Trace, VfwCapture.Trace).
    /// </summary>
    public class TraceEventArgs : EventArgs
    {
        public TraceEventArgs(TraceLevel level, string message)
        {
            Level = level;
            Message = message;
        }

        public TraceLevel Level { get; private set; }

        public string Message { get; private set; }
    }
}
