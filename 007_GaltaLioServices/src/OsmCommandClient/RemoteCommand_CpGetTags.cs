/*
 * Asks the device for its tag list with the device command CPGETTAG, singular, through the
 * sendAnyCommand path.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    [System.Xml.Serialization.XmlRoot("packet")]
    public class RemoteCommand_CpGetTags : RemoteCommand_CpGetItems
    {
        public RemoteCommand_CpGetTags() : base()
        {
        }

        public RemoteCommand_CpGetTags(OsmCommandParams commandParams) : base(commandParams)
        {
            DeviceCommand = "CPGETTAG";
        }
    }
}
