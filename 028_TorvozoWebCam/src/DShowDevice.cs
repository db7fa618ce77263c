/*
 * Wraps the DirectShow video input devices that GetAllDevices enumerates. That method is the only
 * way to build one, since the constructor is private. Each wrapper keeps its device and its
 * position in that enumeration as Index, and CreateWebCam passes the wrapper and a control to
 * DShowCapture.
 */
using System;
using System.Windows.Forms;
using DirectShowLib;

namespace Torvozo.WebCam
{
    /// <summary>
    /// A DirectShow video input device; Index is its position among the devices of the category.
    /// </summary>
    public class DShowDevice : IWebCamDevice
    {
        private readonly int _index;
        private readonly DsDevice _device;

        private DShowDevice(int index, DsDevice device)
        {
            _index = index;
            _device = device;
        }

        public int Index { get { return _index; } }

        public string Name { get { return _device.Name; } }

        public DsDevice Device { get { return _device; } }

        public IWebCam CreateWebCam(Control control)
        {
            return new DShowCapture(this, control);
        }

        public override string ToString()
        {
            return Name;
        }

        public static DShowDevice[] GetAllDevices()
        {
            DsDevice[] devices = DsDevice.GetDevicesOfCat(FilterCategory.VideoInputDevice);
            // There is one wrapper per device, in the order DirectShowLib returns them, so Index i
            // always matches devices[i]. With two cameras the indexes are 0 and 1.
            DShowDevice[] result = new DShowDevice[devices.Length];
            for (int i = 0; i < devices.Length; i++)
                result[i] = new DShowDevice(i, devices[i]);
            return result;
        }
    }
}
