/*
 * Asks the device for its keyfob list with CPGETKEYFOBS; the reply can be compared using the
 * inherited ListsEqual helper.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    [System.Xml.Serialization.XmlRoot("packet")]
    public class RemoteCommand_CpGetKeyfobs : RemoteCommand_CpGetItems
    {
        public RemoteCommand_CpGetKeyfobs() : base()
        {
        }

        public RemoteCommand_CpGetKeyfobs(OsmCommandParams commandParams) : base(commandParams)
        {
            DeviceCommand = "CPGETKEYFOBS";
        }
    }
}
