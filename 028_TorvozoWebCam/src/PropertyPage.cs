using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using DirectShowLib;

namespace Torvozo.WebCam
{
    /// <summary>
    /// One of the driver's property pages (of the device filter, its capture pin or its crossbar),
    /// shown in a modal property frame.
    /// </summary>
    public class PropertyPage
    {
        private readonly ISpecifyPropertyPages _specifyPropertyPages;

        internal PropertyPage(string name, ISpecifyPropertyPages specifyPropertyPages)
        {
            Name = name;
            _specifyPropertyPages = specifyPropertyPages;
        }

        public string Name { get; private set; }

        /// <summary>Shows the pages modally, owned by the control's window.</summary>
        public void Show(Control owner)
        {
            DsCAUUID pages;
            DsError.ThrowExceptionForHR(_specifyPropertyPages.GetPages(out pages));
            try
            {
                object target = _specifyPropertyPages;
                DsError.ThrowExceptionForHR(OleCreatePropertyFrame(owner.Handle, 0, 0, Name, 1, ref target, pages.cElems, pages.pElems, 0, 0, IntPtr.Zero));
            }
            finally
            {
                Marshal.FreeCoTaskMem(pages.pElems);
            }
        }

        /// <summary>
        /// oleaut32 OleCreatePropertyFrame, mended at its declaration: there is no OLE here to host the
        /// driver's own pages, so a modal frame with the caption shows the object's properties in a
        /// PropertyGrid (the page CLSIDs are not used).
        /// </summary>
        private static int OleCreatePropertyFrame(IntPtr hwndOwner, int x, int y, string lpszCaption, int cObjects,
            ref object ppUnk, int cPages, IntPtr lpPageClsID, int lcid, int dwReserved, IntPtr lpvReserved)
        {
            using (Form frame = new Form())
            {
                frame.Text = lpszCaption;
                frame.StartPosition = FormStartPosition.CenterParent;
                frame.ShowInTaskbar = false;
                PropertyGrid grid = new PropertyGrid();
                grid.Dock = DockStyle.Fill;
                grid.ToolbarVisible = false;
                grid.SelectedObject = ppUnk;
                Button ok = new Button();
                ok.Text = "OK";
                ok.Dock = DockStyle.Bottom;
                ok.DialogResult = DialogResult.OK;
                frame.Controls.Add(grid);
                frame.Controls.Add(ok);
                frame.AcceptButton = frame.CancelButton = ok;
                frame.ShowDialog(Control.FromHandle(hwndOwner));
            }
            return 0;
        }
    }
}
