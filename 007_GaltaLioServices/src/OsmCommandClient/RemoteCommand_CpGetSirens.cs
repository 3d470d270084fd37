/*
 * Asks for the siren list by sending CPGETDETECTORS2, the same text RemoteCommand_CpGetDetectors
 * sends when secondPart is true.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    [System.Xml.Serialization.XmlRoot("packet")]
    public class RemoteCommand_CpGetSirens : RemoteCommand_CpGetItems
    {
        public RemoteCommand_CpGetSirens() : base()
        {
        }

        public RemoteCommand_CpGetSirens(OsmCommandParams commandParams) : base(commandParams)
        {
            DeviceCommand = "CPGETDETECTORS2";
        }
    }
}
