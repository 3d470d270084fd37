/*
 * Asks for the device's receive buffer size. GetResponse reads the Size field of the reply and
 * returns 0 when it is empty, null or not an integer, since int.TryParse leaves 0 on failure.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    [System.Xml.Serialization.XmlRoot("packet")]
    public class RemoteCommand_GetDeviceRecvBufferSize : OsmMessage
    {
        public RemoteCommand_GetDeviceRecvBufferSize() : base()
        {
        }

        public RemoteCommand_GetDeviceRecvBufferSize(OsmCommandParams baseParams) : base(baseParams)
        {
            Command = "getDeviceRecvBufferSize";
        }

        public static int GetResponse(OsmMessage response)
        {
            int size = 0;
            if (response.Size != "")
            {
                int.TryParse(response.Size, out size);
            }
            return size;
        }
    }
}
