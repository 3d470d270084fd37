/*
 * Lists the kinds of communication event as a plain enum with implicit values, so each member's
 * number is its position: SERVER_START is 0 and SERVER_START_ETH_H, the last, is 84. Members cover
 * server connection, sending, SMS, dialing, handshakes, tests, and the Ethernet and WiFi channels,
 * grouped by blank lines.
 */
namespace GaltaLio.Domain.Monitoring.MonitoringEvent
{
    public enum CommunicationEventType
    {
        SERVER_START,
        SERVER_START_H,
        SERVER_START_OLD,
        SERVER_START_OLD_H,
        SERVER_CONNECTED,
        SERVER_FAILURE_GPRS,
        SERVER_DISCONNECT,
        SERVER_ESTABLISHED,
        TIME_ADJUST,
        SENDING_OK,
        SENDING_FAILURE,
        GPRS_RECEIVED,
        GPRS_BIN_RS,
        GPRS_BIN_GET_CONFIG,
        GPRS_BIN_CONFIG,
        PRS_BIN_FIRMWARE,
        GPRS_SENT,
        SMS_RECEIVED,
        SMS_SENT,
        SMS_FORWARD,
        DIAL_SIA,
        DIAL_CID,
        DIAL_FAILURE,
        DIAL_HANG,
        CID_HANDSHAKE,
        CID_KISSOFF,
        SIA_HANDSHAKE,
        SIA_ACK,
        SIA_NAK,
        INCOMING_VOICE,
        INCOMING_CSD_REJECTED,
        INCOMING_CSD_ACCEPTED,
        TEST_SMS_OLD,
        TEST_GPRS_OLD,
        TEST_SMS,
        TEST_GPRS,
        TEST_SIA,
        TEST_CID,
        SMS_TELNUM_INVALID,
        SMS_SENDING_ERROR,
        RS232_SENDING,
        RS232_SENDING_OLD,
        DTMF_SENDING,
        DTMF_SENDING_OLD,
        COMMAND,
        COMMAND_OK,
        VOICE_HANDSHAKE_ERROR,
        GPRS_BIN_READ_EFIFO,
        ETH_DHCP_NOT_OBTAINED,
        ETH_DHCP_OBTAINED,
        GPRS_SESSION_START,
        CELLULAR_NETWORK_REGISTER_START,
        CELLULAR_NETWORK_REGISTERED,
        DIAL_VOICECALL,
        VOICECALL_ACK,
        DIAL_ANSWERED,
        SERVER_START_ETH,
        SERVER_CONNECTED_ETH,
        SERVER_FAILURE_ETH,
        SERVER_DISCONNECT_ETH,
        SERVER_ESTABLISHED_ETH,

        /// <summary>
        /// Blank lines do not affect numbering, so ETH_RECEIVED is 61 because it directly follows
        /// SERVER_ESTABLISHED_ETH at 60.
        /// </summary>
        ETH_RECEIVED,
        ETH_BIN_RS,
        ETH_BIN_GET_CONFIG,
        ETH_BIN_CONFIG,
        ETH_BIN_FIRMWARE,
        ETH_SENT,
        TEST_ETH,

        WIFI_REGISTER_START,
        WIFI_REGISTERED,

        SERVER_FAILURE_WIFI,
        SERVER_DISCONNECT_WIFI,
        SERVER_ESTABLISHED_WIFI,

        WIFI_RECEIVED,
        WIFI_BIN_RS,
        WIFI_BIN_GET_CONFIG,
        WIFI_BIN_CONFIG,
        WIFI_BIN_FIRMWARE,
        WIFI_SENT,
        TEST_WIFI,
        WIFI_SESSION_START,

        /// <summary>
        /// These four come after WIFI_SESSION_START (80) and take 81 to 84. Inserting a member
        /// anywhere above would shift the value of every member after it.
        /// </summary>
        WIFI_SERVER_CONNECTED,
        WIFI_SERVER_START,
        WIFI_SERVER_START_H,
        SERVER_START_ETH_H
    }
}
