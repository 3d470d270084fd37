/*
 * Reads configuration data over start..end by sending a raw hex query with the CHFLASH_GET_CONFIG
 * mask and no payload bytes.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    [System.Xml.Serialization.XmlRoot("packet")]
    public class RemoteCommand_GetData : OsmSendAnyCommandRaw
    {
        public RemoteCommand_GetData() : base()
        {
        }

        public RemoteCommand_GetData(OsmCommandParams commandParams, int start, int end) : base(commandParams)
        {
            DeviceCommand = PrepareHexQuery(CHFLASH_GET_CONFIG, start, end, null, 0, 0);
        }

    }
}
