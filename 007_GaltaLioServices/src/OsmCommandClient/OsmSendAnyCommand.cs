/*
 * Base for device commands tunnelled through sendAnyCommand; subclasses put the device text in
 * DeviceCommand.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    public class OsmSendAnyCommand : OsmMessage
    {
        public OsmSendAnyCommand() : base()
        {
        }

        public OsmSendAnyCommand(OsmCommandParams commandParams) : base(commandParams)
        {
            Command = "sendAnyCommand";
        }

    }
}
