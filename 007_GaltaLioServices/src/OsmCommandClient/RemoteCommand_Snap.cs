using System.Xml.Serialization;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("packet")]
    public class RemoteCommand_Snap : OsmSendAnyCommand
    {
        public RemoteCommand_Snap() { }

        public RemoteCommand_Snap(OsmCommandParams commandParams, string snapCmd) : base(commandParams)
        {
            // The snap argument is appended unchanged after the equals sign.
            DeviceCommand = "SNAP=" + snapCmd;
        }
    }
}
