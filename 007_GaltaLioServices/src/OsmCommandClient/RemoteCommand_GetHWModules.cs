/*
 * Asks for the hardware module list with GETHWMODULES and decodes the reply into DeviceModules.
 */
using System.Linq;
using GaltaLio.Domain.Device;

namespace GaltaLio.Services.OsmCommandClient
{
    [System.Xml.Serialization.XmlRoot("packet")]
    public class RemoteCommand_GetHWModules : OsmSendAnyCommand
    {
        public RemoteCommand_GetHWModules() : base()
        {
        }

        public RemoteCommand_GetHWModules(OsmCommandParams commandParams) : base(commandParams)
        {
            DeviceCommand = "GETHWMODULES";
        }

        public static DeviceModules GetResponse(OsmMessage receivedMsg)
        {
            string resp = receivedMsg.SendAnyCommandResult;
            // Only the text after the first colon is used; with no colon, IndexOf gives -1 and the
            // whole reply is kept. Only an EOK= answer is decoded; for example,
            // "GETHWMODULES:EOK=1,4" gives modules 1 and 4. Anything else returns null.
            int colonIdx = resp.IndexOf(':');
            string answerStr = resp.Substring(colonIdx + 1);
            if (!answerStr.StartsWith("EOK="))
            {
                return null;
            }
            return new DeviceModules(answerStr.Substring(4).Split(',').Select(m => (DeviceModule)int.Parse(m)));
        }

    }
}
