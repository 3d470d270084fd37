using GaltaLio.Services.OsmCommandClient;
using System.Xml.Serialization;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("packet")]
    public class RemoteCommand_ResetDevice : OsmSendAnyCommand
    {
        public RemoteCommand_ResetDevice() { }

        public RemoteCommand_ResetDevice(OsmCommandParams commandParams) : base(commandParams)
        {
            // A reset is sent as a plain device command with no argument.
            DeviceCommand = "RESET";
        }
    }
}
