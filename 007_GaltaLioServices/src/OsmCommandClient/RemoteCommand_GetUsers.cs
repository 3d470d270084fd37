/*
 * Builds CPGETUSERS= followed by the pin; a null or empty pin becomes an empty string, so the
 * command ends at the equals sign.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    [System.Xml.Serialization.XmlRoot("packet")]
    public class RemoteCommand_GetUsers : OsmSendAnyCommand
    {
        public RemoteCommand_GetUsers() : base()
        {
        }

        public RemoteCommand_GetUsers(OsmCommandParams commandParams, string pin) : base(commandParams)
        {
            if (string.IsNullOrEmpty(pin))
            {
                pin = "";
            }
            DeviceCommand = string.Format(@"CPGETUSERS={0}", pin);
        }
    }
}
