/*
 * Base for sendAnyCommandRaw messages whose DeviceCommand is a hex string built from a frame mask
 * byte, an address range and optional payload bytes. The CHFLASH constants are single-bit masks
 * passed as that first byte.
 */
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    public class OsmSendAnyCommandRaw : OsmSendAnyCommand
    {
        #region const
        public const byte CHFLASH_CONFIG_FRAME = 0x01;
        public const byte CHFLASH_FIRMWARE_FRAME = 0x02;
        public const byte CHFLASH_END_FRAME = 0x04;
        public const byte CHFLASH_GET_CONFIG = 0x08;
        public const byte CHFLASH_READ_EFLASH = 0x10;
        public const byte CHFLASH_SNAP_CMD = 0x20;
        #endregion

        public OsmSendAnyCommandRaw() : base()
        {
        }
        public OsmSendAnyCommandRaw(OsmCommandParams commandParams) : base(commandParams)
        {
            Command = "sendAnyCommandRaw";
        }

        public static string PrepareHexQuery(byte byteDtaTypeMask, int iBegin, int iEnd, byte[] data = null, int iStartDataIdx = 0, int iLengthDataIdx = 0)
        {
            // The result is "0x00", then the mask byte, then iBegin and iEnd each through
            // ToHexString with the argument 8, then the selected payload bytes, which are empty
            // when data is null.
            return "0x00"
                + Converters.ToHexString(byteDtaTypeMask)
                + Converters.ToHexString(iBegin, 8)
                + Converters.ToHexString(iEnd, 8)
                + ConvertArrayBytesToHex(data, iStartDataIdx, iLengthDataIdx);
        }

        public static string PrepareHexQuery(byte byteDtaTypeMask, byte[] snapCmd)
        {
            return "0x00"
                + Converters.ToHexString(byteDtaTypeMask)
                + ConvertArrayBytesToHex(snapCmd, 0, snapCmd.Length);
        }

        public static string ConvertArrayBytesToHex(byte[] data, int iStartIdx, int iLength)
        {
            string s = "";
            // An out-of-range request gives an empty string rather than an exception: data of
            // length 4 with start 2 and length 3 needs index 4, so nothing is appended.
            if (data != null && data.Length > 0 && iStartIdx + iLength <= data.Length)
            {
                for (int i = iStartIdx; i < iStartIdx + iLength; i++)
                {
                    s = s + Converters.ToHexString(data[i]);
                }
            }

            return s;
        }


    }
}
