namespace GaltaLio.Resources
{
    public partial class Resource {
        
        public static string MonitorEventCommunication_DIAL_VOICECALL {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_DIAL_VOICECALL", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_DTMF_SENDING {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_DTMF_SENDING", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_DTMF_SENDING_OLD {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_DTMF_SENDING_OLD", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_ETH_BIN_CONFIG {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_ETH_BIN_CONFIG", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_ETH_BIN_FIRMWARE {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_ETH_BIN_FIRMWARE", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_ETH_BIN_GET_CONFIG {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_ETH_BIN_GET_CONFIG", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_ETH_BIN_RS {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_ETH_BIN_RS", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_ETH_DHCP_NOT_OBTAINED {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_ETH_DHCP_NOT_OBTAINED", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_ETH_DHCP_OBTAINED {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_ETH_DHCP_OBTAINED", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_ETH_RECEIVED {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_ETH_RECEIVED", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_ETH_SENT {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_ETH_SENT", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_GPRS_BIN_CONFIG {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_GPRS_BIN_CONFIG", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_GPRS_BIN_GET_CONFIG {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_GPRS_BIN_GET_CONFIG", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_GPRS_BIN_READ_EFIFO {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_GPRS_BIN_READ_EFIFO", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_GPRS_BIN_RS {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_GPRS_BIN_RS", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_GPRS_RECEIVED {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_GPRS_RECEIVED", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_GPRS_SENT {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_GPRS_SENT", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_GPRS_SESSION_START {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_GPRS_SESSION_START", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_INCOMING_CSD_ACCEPTED {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_INCOMING_CSD_ACCEPTED", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_INCOMING_CSD_REJECTED {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_INCOMING_CSD_REJECTED", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_INCOMING_VOICE {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_INCOMING_VOICE", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_PRS_BIN_FIRMWARE {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_PRS_BIN_FIRMWARE", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_RS232_SENDING {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_RS232_SENDING", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_RS232_SENDING_OLD {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_RS232_SENDING_OLD", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SENDING_FAILURE {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SENDING_FAILURE", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SENDING_OK {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SENDING_OK", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SERVER_CONNECTED {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SERVER_CONNECTED", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SERVER_CONNECTED_ETH {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SERVER_CONNECTED_ETH", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SERVER_DISCONNECT {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SERVER_DISCONNECT", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SERVER_DISCONNECT_ETH {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SERVER_DISCONNECT_ETH", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SERVER_DISCONNECT_WIFI {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SERVER_DISCONNECT_WIFI", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SERVER_ESTABLISHED {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SERVER_ESTABLISHED", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SERVER_ESTABLISHED_ETH {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SERVER_ESTABLISHED_ETH", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SERVER_ESTABLISHED_WIFI {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SERVER_ESTABLISHED_WIFI", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SERVER_FAILURE_ETH {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SERVER_FAILURE_ETH", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SERVER_FAILURE_GPRS {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SERVER_FAILURE_GPRS", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SERVER_FAILURE_WIFI {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SERVER_FAILURE_WIFI", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SERVER_START {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SERVER_START", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SERVER_START_ETH {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SERVER_START_ETH", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SERVER_START_H {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SERVER_START_H", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SERVER_START_OLD {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SERVER_START_OLD", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SERVER_START_OLD_H {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SERVER_START_OLD_H", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SIA_ACK {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SIA_ACK", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SIA_HANDSHAKE {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SIA_HANDSHAKE", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SIA_NAK {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SIA_NAK", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SMS_FORWARD {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SMS_FORWARD", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SMS_RECEIVED {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SMS_RECEIVED", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SMS_SENDING_ERROR {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SMS_SENDING_ERROR", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SMS_SENT {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SMS_SENT", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_SMS_TELNUM_INVALID {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_SMS_TELNUM_INVALID", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_TEST_CID {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_TEST_CID", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_TEST_ETH {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_TEST_ETH", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_TEST_GPRS {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_TEST_GPRS", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_TEST_GPRS_OLD {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_TEST_GPRS_OLD", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_TEST_SIA {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_TEST_SIA", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_TEST_SMS {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_TEST_SMS", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_TEST_SMS_OLD {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_TEST_SMS_OLD", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_TEST_WIFI {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_TEST_WIFI", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_TIME_ADJUST {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_TIME_ADJUST", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_VOICE_HANDSHAKE_ERROR {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_VOICE_HANDSHAKE_ERROR", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_VOICECALL_ACK {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_VOICECALL_ACK", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_WIFI_BIN_CONFIG {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_WIFI_BIN_CONFIG", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_WIFI_BIN_FIRMWARE {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_WIFI_BIN_FIRMWARE", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_WIFI_BIN_GET_CONFIG {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_WIFI_BIN_GET_CONFIG", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_WIFI_BIN_RS {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_WIFI_BIN_RS", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_WIFI_RECEIVED {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_WIFI_RECEIVED", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_WIFI_REGISTER_START {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_WIFI_REGISTER_START", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_WIFI_REGISTERED {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_WIFI_REGISTERED", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_WIFI_SENT {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_WIFI_SENT", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_WIFI_SERVER_CONNECTED {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_WIFI_SERVER_CONNECTED", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_WIFI_SERVER_START {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_WIFI_SERVER_START", resourceCulture);
            }
        }
        
        public static string MonitorEventCommunication_WIFI_SESSION_START {
            get {
                return ResourceManager.GetString("MonitorEventCommunication_WIFI_SESSION_START", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent__Detail__0__TMP {
            get {
                return ResourceManager.GetString("MonitorEventEvent__Detail__0__TMP", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent__DoneBy__Timer {
            get {
                return ResourceManager.GetString("MonitorEventEvent__DoneBy__Timer", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent__DoneBy__Zone {
            get {
                return ResourceManager.GetString("MonitorEventEvent__DoneBy__Zone", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent__DoneWith__Keypad {
            get {
                return ResourceManager.GetString("MonitorEventEvent__DoneWith__Keypad", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent__DoneWith__RemoteController {
            get {
                return ResourceManager.GetString("MonitorEventEvent__DoneWith__RemoteController", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent__DoneWith__SMS {
            get {
                return ResourceManager.GetString("MonitorEventEvent__DoneWith__SMS", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_ACCESS_CODE_DURESS {
            get {
                return ResourceManager.GetString("MonitorEventEvent_ACCESS_CODE_DURESS", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_ACCESS_CODE_INVALID {
            get {
                return ResourceManager.GetString("MonitorEventEvent_ACCESS_CODE_INVALID", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_LOST {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_LOST", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_LOST__Bearers__2G {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_LOST__Bearers__2G", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_LOST__Bearers__3G {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_LOST__Bearers__3G", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_LOST__Bearers__4G {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_LOST__Bearers__4G", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_LOST__Bearers__CELLULAR_NETWORK {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_LOST__Bearers__CELLULAR_NETWORK", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_LOST__Bearers__ETHERNET {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_LOST__Bearers__ETHERNET", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_LOST__Bearers__GPRS {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_LOST__Bearers__GPRS", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_LOST__Bearers__SERVER {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_LOST__Bearers__SERVER", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_LOST__Bearers__SMS {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_LOST__Bearers__SMS", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_LOST__Bearers__WIFI {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_LOST__Bearers__WIFI", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_LOST__ZZZ {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_LOST__ZZZ", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_RESTORE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_RESTORE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_RESTORE__Bearers__2G {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_RESTORE__Bearers__2G", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_RESTORE__Bearers__3G {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_RESTORE__Bearers__3G", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_RESTORE__Bearers__4G {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_RESTORE__Bearers__4G", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_RESTORE__Bearers__CELLULAR_NETWORK {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_RESTORE__Bearers__CELLULAR_NETWORK", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_RESTORE__Bearers__ETHERNET {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_RESTORE__Bearers__ETHERNET", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_RESTORE__Bearers__GPRS {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_RESTORE__Bearers__GPRS", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_RESTORE__Bearers__SERVER {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_RESTORE__Bearers__SERVER", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_RESTORE__Bearers__SMS {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_RESTORE__Bearers__SMS", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_RESTORE__Bearers__WIFI {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_RESTORE__Bearers__WIFI", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_BEARER_RESTORE_GSM {
            get {
                return ResourceManager.GetString("MonitorEventEvent_BEARER_RESTORE_GSM", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_CONTROLLER_LOST {
            get {
                return ResourceManager.GetString("MonitorEventEvent_CONTROLLER_LOST", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_CONTROLLER_POWER_FAILURE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_CONTROLLER_POWER_FAILURE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_CONTROLLER_POWER_RESTORE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_CONTROLLER_POWER_RESTORE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_CONTROLLER_RETURN {
            get {
                return ResourceManager.GetString("MonitorEventEvent_CONTROLLER_RETURN", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_CONTROLLER_TAMPER {
            get {
                return ResourceManager.GetString("MonitorEventEvent_CONTROLLER_TAMPER", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_CONTROLLER_TAMPER_RESTORE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_CONTROLLER_TAMPER_RESTORE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_DIALER_DATA {
            get {
                return ResourceManager.GetString("MonitorEventEvent_DIALER_DATA", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_DUALSIM_SWITCH {
            get {
                return ResourceManager.GetString("MonitorEventEvent_DUALSIM_SWITCH", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_EC_TIMER_TIMEOUT {
            get {
                return ResourceManager.GetString("MonitorEventEvent_EC_TIMER_TIMEOUT", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_EC_TIMER_UPDATE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_EC_TIMER_UPDATE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FACILITY_LOCK {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FACILITY_LOCK", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FACILITY_LOCK__Locks__SMSLIMIT {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FACILITY_LOCK__Locks__SMSLIMIT", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FACILITY_UNLOCK {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FACILITY_UNLOCK", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FACILITY_UNLOCK__Locks__SMSLIMIT {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FACILITY_UNLOCK__Locks__SMSLIMIT", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FAILURE_BEGIN__FailItems__BATTERY {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FAILURE_BEGIN__FailItems__BATTERY", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FAILURE_BEGIN__FailItems__DC {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FAILURE_BEGIN__FailItems__DC", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FAILURE_BEGIN__FailItems__PHONE_LINE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FAILURE_BEGIN__FailItems__PHONE_LINE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FAILURE_BEGIN__FailItems__POWER {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FAILURE_BEGIN__FailItems__POWER", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FAILURE_BEGIN__FailItems__SIM_1 {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FAILURE_BEGIN__FailItems__SIM_1", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FAILURE_BEGIN__FailItems__SIM_2 {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FAILURE_BEGIN__FailItems__SIM_2", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FAILURE_BEGIN__FailItems__VERY_LOW_BATTERY {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FAILURE_BEGIN__FailItems__VERY_LOW_BATTERY", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FAILURE_END__FailItems__BATTERY {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FAILURE_END__FailItems__BATTERY", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FAILURE_END__FailItems__DC {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FAILURE_END__FailItems__DC", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FAILURE_END__FailItems__PHONE_LINE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FAILURE_END__FailItems__PHONE_LINE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FAILURE_END__FailItems__POWER {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FAILURE_END__FailItems__POWER", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FAILURE_END__FailItems__SIM_1 {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FAILURE_END__FailItems__SIM_1", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FAILURE_END__FailItems__SIM_2 {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FAILURE_END__FailItems__SIM_2", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_FAILURE_END__FailItems__VERY_LOW_BATTERY {
            get {
                return ResourceManager.GetString("MonitorEventEvent_FAILURE_END__FailItems__VERY_LOW_BATTERY", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_ARM {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_ARM", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_DISARM {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_DISARM", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_LOCK {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_LOCK", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_LOST {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_LOST", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_MALFUNCTION_BEGIN {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_MALFUNCTION_BEGIN", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_MALFUNCTION_END {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_MALFUNCTION_END", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_OFF {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_OFF", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_OFF_EXTERNAL {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_OFF_EXTERNAL", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_OFF_GroupDescription {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_OFF_GroupDescription", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_ON {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_ON", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_ON_EXTERNAL {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_ON_EXTERNAL", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_ON_GroupDescription {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_ON_GroupDescription", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_POWER_FAILURE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_POWER_FAILURE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_POWER_RESTORE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_POWER_RESTORE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_RESTORE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_RESTORE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_SERVICE_BEGIN {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_SERVICE_BEGIN", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_SERVICE_END {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_SERVICE_END", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_TAMPER {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_TAMPER", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_TAMPER_RESTORE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_TAMPER_RESTORE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_INPUT_UNLOCK {
            get {
                return ResourceManager.GetString("MonitorEventEvent_INPUT_UNLOCK", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_KEYPAD_ALARM_BURGLARY {
            get {
                return ResourceManager.GetString("MonitorEventEvent_KEYPAD_ALARM_BURGLARY", resourceCulture);
            }
        }
    }
}
