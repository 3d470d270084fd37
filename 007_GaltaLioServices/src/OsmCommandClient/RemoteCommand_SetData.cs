using System.Xml.Serialization;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("packet")]
    public class RemoteCommand_SetData : OsmSendAnyCommandRaw
    {
        public RemoteCommand_SetData() { }

        public RemoteCommand_SetData(OsmCommandParams baseParams, byte[] bytes, int start, int end, bool last, byte dataTypeMask) : base(baseParams)
        {
            // Bit 0x04 marks the final chunk; other bits of the mask are kept.
            if (last)
                dataTypeMask |= 0x04;
            // Sends bytes from start up to but not including end; for example start 16 and end 48
            // sends 32 bytes.
            DeviceCommand = PrepareHexQuery(dataTypeMask, start, end, bytes, start, end - start);
        }
    }
}
