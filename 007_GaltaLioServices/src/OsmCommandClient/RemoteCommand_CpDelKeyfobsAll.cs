/*
 * Removes every keyfob from the device by sending the fixed device command CPDELKEYFOBS=ALL
 * through sendAnyCommand.
 */
using System.Xml.Serialization;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("packet")]
    public class RemoteCommand_CpDelKeyfobsAll : OsmSendAnyCommand
    {
        public RemoteCommand_CpDelKeyfobsAll() : base()
        {
        }

        public RemoteCommand_CpDelKeyfobsAll(OsmCommandParams commandParams) : base(commandParams)
        {
            DeviceCommand = "CPDELKEYFOBS=ALL";
        }
    }
}
