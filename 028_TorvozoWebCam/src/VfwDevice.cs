using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;

namespace Torvozo.WebCam
{
    /// <summary>
    /// A Video for Windows capture driver; Index is its driver slot (0 to 9).
    /// </summary>
    public class VfwDevice : IWebCamDevice
    {
        private readonly int _index;
        private readonly string _name;

        private VfwDevice(int index, string name)
        {
            _index = index;
            _name = name;
        }

        public int Index { get { return _index; } }

        public string Name { get { return _name; } }

        public IWebCam CreateWebCam(Control control)
        {
            return new VfwCapture(this, control);
        }

        public override string ToString()
        {
            return Name;
        }

        public static VfwDevice[] GetAllDevices()
        {
            List<VfwDevice> result = new List<VfwDevice>();
            // Empty driver slots are skipped; a device keeps the slot it answered in.
            for (short i = 0; i < 10; i++)
            {
                StringBuilder name = new StringBuilder(256), version = new StringBuilder(256);
                if (VfwCapture.capGetDriverDescriptionA(i, name, name.Capacity, version, version.Capacity))
                    result.Add(new VfwDevice(i, name.ToString()));
            }
            return result.ToArray();
        }
    }
}
