using System.Xml.Serialization;
using GaltaLio.Services.OsmCommandClient;

namespace GaltaLio.Services.ConnectionService.OsmCommandClient.OsmRemoteCommands
{
    [XmlRoot("packet")]
    public class RemoteCommand_UnlockConfig : OsmSendAnyCommand
    {
        public RemoteCommand_UnlockConfig() { }

        public RemoteCommand_UnlockConfig(OsmCommandParams baseParams, string code)
            : base(baseParams)
        {
            // Same format as the firmware unlock, but with the configuration prefix; the code is
            // appended unchanged.
            DeviceCommand = "TMPUNLOCKCFG=" + code;
        }
    }
}
