using System.Collections.Generic;
using GBasic;

namespace Torvozo.Internationalization
{
    /// <summary>
    /// The texts of the localization files (one per assembly, e.g. TorvozoAddOnMIREREX.mdb, a message
    /// database of GBasic's): each file is read once through GMMessage. A text that the file lacks
    /// reads as its domain and number, e.g. "1.3".
    /// </summary>
    public class LocalizedText
    {
        public static LocalizedText MyInstance { get; } = new LocalizedText();

        /// <summary>The colon that follows a label's text.</summary>
        public static string Colon
        {
            get { return ":"; }
        }

        private readonly Dictionary<string, GMMessage> _files = new Dictionary<string, GMMessage>();

        private LocalizedText()
        {
        }

        public string GetLocalizedText(string mdbFile, int domain, int number)
        {
            GMMessage messages;
            lock (_files)
            {
                if (!_files.TryGetValue(mdbFile, out messages))
                {
                    messages = new GMMessage();
                    messages.Init(ResourceFileManager.MyInstance.GetFile(mdbFile));
                    _files.Add(mdbFile, messages);
                }
            }
            return messages.FindMessage(domain, number);
        }
    }
}
