using System;
using DirectShowLib;

namespace Torvozo.WebCam
{
    /// <summary>
    /// A video input of the capture device: an input pin of its crossbar, routed to the crossbar's
    /// video output when it is the current source.
    /// </summary>
    public class Source
    {
        private readonly PhysicalConnectorType _type;

        internal Source(int inputPin, PhysicalConnectorType type)
        {
            InputPin = inputPin;
            _type = type;
        }

        internal int InputPin { get; private set; }

        /// <summary>The connector's name, e.g. "Video Composite".</summary>
        public string Name { get { return _type.ToString().Replace('_', ' '); } }

        public override string ToString()
        {
            return Name;
        }
    }
}
