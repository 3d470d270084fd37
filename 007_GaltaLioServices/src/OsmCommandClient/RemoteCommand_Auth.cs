/*
 * Builds the auth message for the chap-md5 protocol; the challenge response bytes are sent as "0x"
 * followed by their hex form from Converters.ToHexString.
 */
using System.Xml.Serialization;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("packet")]
    public class RemoteCommand_Auth : OsmMessage
    {
        public RemoteCommand_Auth() : base()
        {
        }

        public RemoteCommand_Auth(OsmCommandParams commandParams, byte[] challengeResponse) : base(commandParams)
        {
            Command = "auth";
            Protocol = "chap-md5";
            ChallengeResponse = "0x" + Converters.ToHexString(challengeResponse, 0, -1);
        }
    }
}
