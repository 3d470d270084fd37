/*
 * Removes every tag with the fixed device command CPDELTAG=ALL, singular like the CPGETTAG query
 * rather than plural.
 */
using System.Xml.Serialization;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("packet")]
    public class RemoteCommand_CpDelTagsAll : OsmSendAnyCommand
    {
        public RemoteCommand_CpDelTagsAll() : base()
        {
        }

        public RemoteCommand_CpDelTagsAll(OsmCommandParams commandParams) : base(commandParams)
        {
            DeviceCommand = "CPDELTAG=ALL";
        }
    }
}
