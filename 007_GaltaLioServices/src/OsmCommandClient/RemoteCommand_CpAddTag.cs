/*
 * Registers one tag by sending CPADDTAG= followed by the given info string, unchanged, through the
 * same sendAnyCommand path as the other adds.
 */
using System.Xml.Serialization;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("packet")]
    public class RemoteCommand_CpAddTag : RemoteCommand_CpAddWireless
    {
        public RemoteCommand_CpAddTag() : base()
        {
        }

        public RemoteCommand_CpAddTag(OsmCommandParams commandParams, string detectorInfo) : base(commandParams)
        {
            DeviceCommand = "CPADDTAG=" + detectorInfo;
        }
    }
}
