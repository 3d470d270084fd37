/*
 * Registers one wireless detector by sending CPADDDETECTOR= plus the caller's info string;
 * StepSendWirelessDetectors passes an id, a colon and a serial string.
 */
using System.Xml.Serialization;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("packet")]
    public class RemoteCommand_CpAddDetector : RemoteCommand_CpAddWireless
    {
        public RemoteCommand_CpAddDetector() : base()
        {
        }

        public RemoteCommand_CpAddDetector(OsmCommandParams commandParams, string detectorInfo) : base(commandParams)
        {
            DeviceCommand = "CPADDDETECTOR=" + detectorInfo;
        }
    }
}
