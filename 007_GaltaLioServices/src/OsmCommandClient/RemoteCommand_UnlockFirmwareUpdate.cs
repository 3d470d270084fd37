using System.Xml.Serialization;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("packet")]
    public class RemoteCommand_UnlockFirmwareUpdate : OsmSendAnyCommand
    {
        public RemoteCommand_UnlockFirmwareUpdate() { }

        public RemoteCommand_UnlockFirmwareUpdate(OsmCommandParams baseParams, string code)
            : base(baseParams)
        {
            // The code is appended unchanged, so an empty code sends just the prefix and equals
            // sign.
            DeviceCommand = "TMPUNLOCKFRMW=" + code;
        }
    }
}
