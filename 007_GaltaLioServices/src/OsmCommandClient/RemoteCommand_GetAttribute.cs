/*
 * Asks for one attribute with GETATTRIBUTE= and the integer value of attr.Name; for example, value
 * 5 gives GETATTRIBUTE=5. GetResponse returns the raw reply text.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    [System.Xml.Serialization.XmlRoot("packet")]
    public class RemoteCommand_GetAttribute : OsmSendAnyCommand
    {
        public RemoteCommand_GetAttribute() : base()
        {
        }

        public RemoteCommand_GetAttribute(OsmCommandParams commandParams, DeviceAttribute attr) : base(commandParams)
        {
            DeviceCommand = "GETATTRIBUTE=" + ((int)attr.Name).ToString();
        }

        public string GetResponse()
        {
            return SendAnyCommandResult;
        }
    }
}
