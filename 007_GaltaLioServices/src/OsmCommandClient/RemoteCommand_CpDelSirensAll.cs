/*
 * Removes every siren from the device by sending the fixed device command CPDELSIRENS=ALL through
 * sendAnyCommand.
 */
using System.Xml.Serialization;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("packet")]
    public class RemoteCommand_CpDelSirensAll : OsmSendAnyCommand
    {
        public RemoteCommand_CpDelSirensAll() : base()
        {
        }

        public RemoteCommand_CpDelSirensAll(OsmCommandParams commandParams) : base(commandParams)
        {
            DeviceCommand = "CPDELSIRENS=ALL";
        }
    }
}
