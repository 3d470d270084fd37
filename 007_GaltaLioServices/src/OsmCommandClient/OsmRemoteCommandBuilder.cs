/*
 * Produces ready-to-send OSM packets, one per device operation, all stamped from a single
 * parameter object that the builder owns. Every method first calls WithNextSq on that object,
 * which raises Sq by one and returns the same instance. It then wraps one command message in a new
 * packet. The packet and its message are handed that same reference, so a later DeviceSrc or Sq
 * change made through the builder acts on that same object. QueryDevices alone clones the
 * parameters after the increment. Starting from the default sq of 0, the first packet built
 * carries Sq 1, the second Sq 2, and so on.
 */
using GaltaLio.Domain.Connection;
using GaltaLio.Services.ConnectionService.OsmCommandClient.OsmRemoteCommands;

namespace GaltaLio.Services.OsmCommandClient
{
    public class OsmRemoteCommandBuilder
    {
   
        /// <summary>
        /// XML declaration plus the opening xml_al root element; XmlEnd below closes that element.
        /// </summary>
        public const string XMLStart = "<?xml version=\"1.0\" encoding=\"UTF-8\"?><xml_al>";
        public const string XmlEnd = "</xml_al>";

        /// <summary>
        /// Every method except QueryDevices passes this one parameter object to both the packet and
        /// the message; its Sq grows by one per built packet.
        /// </summary>
        private OsmCommandParams baseParams;

        /// <summary>
        /// sq is the starting sequence number; each method increments before use, so the first
        /// packet carries sq + 1.
        /// </summary>
        public OsmRemoteCommandBuilder(string analyzerName, string serialNumber, OsmDeviceType deviceType, int sq = 0)
        {
            baseParams = new OsmCommandParams(analyzerName, serialNumber, deviceType, sq);
        }

        /// <summary>
        /// Reads and writes the source field on the shared parameters, so a value set here goes
        /// into every packet built afterwards.
        /// </summary>
        public string DeviceSrc { 
            get {
                return baseParams.DeviceSrc;
             }
            set {
                baseParams.SetDeviceSrc(value);
            }
        }

        public OsmPacket GetConnectorsState()
        {
            // WithNextSq runs inside the OsmPacket constructor argument, before the message is
            // created, so the message below sees the already-incremented Sq.
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            // This command uses the msg XML root instead of packet and clears type, serial number
            // and source on itself.
            OsmMessage cmd = new RemoteCommand_GetConnectorsState(baseParams);
            packet.Add(cmd);
            return packet;
        }

        public OsmPacket QueryDevices()
        {
            // Keeps the stored serial number.
            return QueryDevices(false);
        }

        public OsmPacket QueryDevices(bool resetSerial)
        {
            // The shared Sq is incremented first and then cloned, so this packet gets a private
            // copy and the serial override below never touches baseParams.
            OsmCommandParams p = baseParams.WithNextSq().Clone();
            if (resetSerial)
            {
                // Only the copy changes; later packets still carry the stored serial number.
                p.SerialNumber = "0";
            }

            OsmPacket packet = new OsmPacket(p);
            packet.Add(new RemoteCommand_QueryDevices(p));
            return packet;
        }

        public OsmPacket InitAuth()
        {
            // Opens the chap-md5 exchange; Auth below carries the hex-encoded response bytes in a
            // separate packet with its own Sq.
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            packet.Add(new RemoteCommand_InitAuth(baseParams));
            return packet;
        }

        public OsmPacket Auth(byte[] challengeResponse)
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            packet.Add(new RemoteCommand_Auth(baseParams, challengeResponse));
            return packet;
        }

        public OsmPacket GetAttribute(DeviceAttribute attribute)
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            // The message asks for the attribute by the integer value of attribute.Name.
            packet.Add(new RemoteCommand_GetAttribute(baseParams, attribute));
            return packet;
        }

        public OsmPacket EditDevice(string ac, string key, string smsKey)
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            // ac, key and smsKey are passed unchanged into the editDevice message.
            packet.Add(new RemoteCommand_EditDevice(baseParams, ac, key, smsKey));
            return packet;
        }

        public OsmPacket GetDataConfiguration(int start, int end)
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            // Reads the start..end range with the CHFLASH_GET_CONFIG mask and no payload bytes.
            packet.Add(new RemoteCommand_GetData(baseParams, start, end));
            return packet;
        }

        public OsmPacket SetDataConfiguration(byte[] bytes, int start, int end, bool last)
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            // Same call as SetDataFirmware except for the frame mask, which here is
            // CHFLASH_CONFIG_FRAME.
            packet.Add(new RemoteCommand_SetData(baseParams, bytes, start, end, last, OsmSendAnyCommandRaw.CHFLASH_CONFIG_FRAME));
            return packet;
        }

         public OsmPacket UnlockFirmwareUpdate(string code)
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            packet.Add(new RemoteCommand_UnlockFirmwareUpdate(baseParams, code));
            return packet;
        }

        public OsmPacket UnlockConfig(string code)
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            packet.Add(new RemoteCommand_UnlockConfig(baseParams, code));
            return packet;
        }

        public OsmPacket SetDataFirmware(byte[] bytes, int start, int end, bool last)
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            // Firmware chunks use CHFLASH_FIRMWARE_FRAME; last is passed to the message together
            // with the start..end range.
            packet.Add(new RemoteCommand_SetData(baseParams, bytes, start, end, last, OsmSendAnyCommandRaw.CHFLASH_FIRMWARE_FRAME));
            return packet;
        }

        public OsmPacket GetHistoryData(int start, int end)
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            // GetHistoryData and GetUsersData below build the same raw query, CHFLASH_READ_EFLASH
            // over start..end; only the message class differs.
            packet.Add(new RemoteCommand_GetHistoryData(baseParams, start, end));
            return packet;
        }

        public OsmPacket GetUsersData(int start, int end)
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            packet.Add(new RemoteCommand_GetUsersData(baseParams, start, end));
            return packet;
        }

        public OsmPacket GetDeviceRecvBufferSize()
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            packet.Add(new RemoteCommand_GetDeviceRecvBufferSize(baseParams));
            return packet;
        }

        public OsmPacket ResetDevice()
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            packet.Add(new RemoteCommand_ResetDevice(baseParams));
            return packet;
        }

        public OsmPacket CpGetDetectors(bool secondPart = false)
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            // secondPart selects CPGETDETECTORS2 instead of CPGETDETECTORS.
            packet.Add(new RemoteCommand_CpGetDetectors(baseParams, secondPart));
            return packet;
        }

        public OsmPacket CpDelDetectorsAll()
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            // Sends CPDELDETECTORS=ALL; StepSendWirelessDetectors issues this before adding
            // detectors one by one.
            packet.Add(new RemoteCommand_CpDelDetectorsAll(baseParams));
            return packet;
        }

        public OsmPacket CpAddDetector(string info)
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            // info goes after CPADDDETECTOR= verbatim; the reply can be checked with
            // RemoteCommand_CpAddWireless.ResponseOk against this message.
            packet.Add(new RemoteCommand_CpAddDetector(baseParams, info));
            return packet;
        }

        public OsmPacket CpGetKeyfobs()
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            packet.Add(new RemoteCommand_CpGetKeyfobs(baseParams));
            return packet;
        }

        public OsmPacket CpGetKeypads()
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            packet.Add(new RemoteCommand_CpGetKeypads(baseParams));
            return packet;
        }

        public OsmPacket CpGetTags()
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            packet.Add(new RemoteCommand_CpGetTags(baseParams));
            return packet;
        }

        public OsmPacket CpDelKeyfobsAll()
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            packet.Add(new RemoteCommand_CpDelKeyfobsAll(baseParams));
            return packet;
        }

        public OsmPacket CpDelTagsAll()
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            // Sends CPDELTAG=ALL, singular, matching the CPGETTAG query.
            packet.Add(new RemoteCommand_CpDelTagsAll(baseParams));
            return packet;
        }

        public OsmPacket CpAddKeyfob(string info)
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            packet.Add(new RemoteCommand_CpAddKeyfob(baseParams, info));
            return packet;
        }

        public OsmPacket CpAddTag(string info)
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            packet.Add(new RemoteCommand_CpAddTag(baseParams, info));
            return packet;
        }

        public OsmPacket CpDelSirensAll()
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            packet.Add(new RemoteCommand_CpDelSirensAll(baseParams));
            return packet;
        }

        public OsmPacket CpAddSiren(string info)
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            packet.Add(new RemoteCommand_CpAddSiren(baseParams, info));
            return packet;
        }

        public OsmPacket GetUsers(string pin)
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            // A null or empty pin becomes an empty argument, giving CPGETUSERS=.
            packet.Add(new RemoteCommand_GetUsers(baseParams, pin));
            return packet;
        }

        public OsmPacket GetHWModules()
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            // The reply is decoded by RemoteCommand_GetHWModules.GetResponse.
            packet.Add(new RemoteCommand_GetHWModules(baseParams));
            return packet;
        }

        public OsmPacket RemoteSnap(string snapCmd)
        {
            OsmPacket packet = new OsmPacket(baseParams.WithNextSq());
            packet.Add(new RemoteCommand_Snap(baseParams, snapCmd));
            return packet;
        }
    }

}
