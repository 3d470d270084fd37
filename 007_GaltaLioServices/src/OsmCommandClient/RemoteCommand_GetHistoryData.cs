/*
 * Reads history data over start..end with a raw hex query using the CHFLASH_READ_EFLASH mask, the
 * same query RemoteCommand_GetUsersData builds.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    [System.Xml.Serialization.XmlRoot("packet")]
    public class RemoteCommand_GetHistoryData : OsmSendAnyCommandRaw
    {
        public RemoteCommand_GetHistoryData() : base()
        {
        }

        public RemoteCommand_GetHistoryData(OsmCommandParams commandParams, int start, int end) : base(commandParams)
        {
            DeviceCommand = PrepareHexQuery(CHFLASH_READ_EFLASH, start, end, null, 0, 0);
        }
    }
}
