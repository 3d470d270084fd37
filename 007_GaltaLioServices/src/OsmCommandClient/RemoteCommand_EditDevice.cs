/*
 * Builds the editDevice message, copying the three given strings into Ac, Key and SMSkey without
 * any checks; a null stays null.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    [System.Xml.Serialization.XmlRoot("packet")]
    public class RemoteCommand_EditDevice : OsmMessage
    {
        public RemoteCommand_EditDevice() : base()
        {
        }

        public RemoteCommand_EditDevice(OsmCommandParams commandParams, string ac0, string key0, string smsKey0) : base(commandParams)
        {
            Command = "editDevice";
            Ac = ac0;
            Key = key0;
            SMSkey = smsKey0;
        }
    }
}
