using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace WebCamTestApp.Tests
{
    /// <summary>The test program's Log menu; needs a display (Xvfb).</summary>
    public class Form1Tests
    {
        [Fact]
        public void CopyLogAfterResetLog()
        {
            using (Form1 form = new Form1())
            {
                ToolStripMenuItem log = (ToolStripMenuItem)form.Controls.OfType<MenuStrip>().Single().Items["mnuLog"];
                log.DropDownItems["resetLogToolStripMenuItem"].PerformClick();
                // An empty log is not put on the clipboard, which refuses empty text.
                log.DropDownItems["copyLogToClipboardToolStripMenuItem"].PerformClick();
            }
        }
    }
}
