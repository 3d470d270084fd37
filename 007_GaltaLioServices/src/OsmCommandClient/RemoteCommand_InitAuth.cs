/*
 * Builds the initAuth message naming chap-md5 as protocol, the same protocol RemoteCommand_Auth
 * declares when sending the challenge response.
 */
using System.Xml.Serialization;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("packet")]
    public class RemoteCommand_InitAuth : OsmMessage
    {
        public RemoteCommand_InitAuth() : base()
        {
        }

        public RemoteCommand_InitAuth(OsmCommandParams commandParams) : base(commandParams)
        {
            Command = "initAuth";
            Protocol = "chap-md5";
        }
    }
}
