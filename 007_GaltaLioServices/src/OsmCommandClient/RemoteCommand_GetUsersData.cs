/*
 * Reads user data over start..end with the CHFLASH_READ_EFLASH mask and no payload, building
 * exactly what RemoteCommand_GetHistoryData builds.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    [System.Xml.Serialization.XmlRoot("packet")]
    public class RemoteCommand_GetUsersData : OsmSendAnyCommandRaw
    {
        public RemoteCommand_GetUsersData() : base()
        {
        }

        public RemoteCommand_GetUsersData(OsmCommandParams commandParams, int start, int end) : base(commandParams)
        {
            DeviceCommand = PrepareHexQuery(CHFLASH_READ_EFLASH, start, end, null, 0, 0);
        }
    }
}
