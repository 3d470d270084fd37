/*
 * Builds the getConnectorsState message under a msg root rather than packet, and nulls Type, Sn
 * and Src after the base constructor has run.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    [System.Xml.Serialization.XmlRoot("msg")]
    public class RemoteCommand_GetConnectorsState : OsmMessage
    {
        public RemoteCommand_GetConnectorsState() : base()
        {
        }

        public RemoteCommand_GetConnectorsState(OsmCommandParams commandParams) : base(commandParams)
        {
            Command = "getConnectorsState";
            Type = null;
            Sn = null;
            Src = null;
        }
    }
}
