/*
 * Asks the device for its keypad list with CPGETKEYPADS; the reply is parsed with the helpers
 * inherited from RemoteCommand_CpGetItems.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    [System.Xml.Serialization.XmlRoot("packet")]
    public class RemoteCommand_CpGetKeypads : RemoteCommand_CpGetItems
    {
        public RemoteCommand_CpGetKeypads() : base()
        {
        }

        public RemoteCommand_CpGetKeypads(OsmCommandParams commandParams) : base(commandParams)
        {
            DeviceCommand = "CPGETKEYPADS";
        }
    }
}
