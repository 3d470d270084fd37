/*
 * Registers one siren by sending CPADDSIREN= followed by the given info string, unchanged; replies
 * can be checked with the shared ResponseOk.
 */
using System.Xml.Serialization;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("packet")]
    public class RemoteCommand_CpAddSiren : RemoteCommand_CpAddWireless
    {
        public RemoteCommand_CpAddSiren() : base()
        {
        }

        public RemoteCommand_CpAddSiren(OsmCommandParams commandParams, string info) : base(commandParams)
        {
            DeviceCommand = "CPADDSIREN=" + info;
        }
    }
}
