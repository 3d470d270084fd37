/*
 * Registers one keyfob by sending CPADDKEYFOB= plus the given info; the reply can be checked by
 * RemoteCommand_CpAddWireless.ResponseOk.
 */
using System.Xml.Serialization;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("packet")]
    public class RemoteCommand_CpAddKeyfob : RemoteCommand_CpAddWireless
    {
        public RemoteCommand_CpAddKeyfob() : base()
        {
        }

        public RemoteCommand_CpAddKeyfob(OsmCommandParams commandParams, string info) : base(commandParams)
        {
            DeviceCommand = "CPADDKEYFOB=" + info;
        }
    }
}
