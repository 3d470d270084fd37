namespace GaltaLio.Resources {
    public partial class Resource {
        
        public static string MonitorEventEvent_KEYPAD_ALARM_FIRE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_KEYPAD_ALARM_FIRE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_KEYPAD_ALARM_FIRE_END {
            get {
                return ResourceManager.GetString("MonitorEventEvent_KEYPAD_ALARM_FIRE_END", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_KEYPAD_ALARM_HELP {
            get {
                return ResourceManager.GetString("MonitorEventEvent_KEYPAD_ALARM_HELP", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_KEYPAD_ALARM_SILENT {
            get {
                return ResourceManager.GetString("MonitorEventEvent_KEYPAD_ALARM_SILENT", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_KEYSWITCH {
            get {
                return ResourceManager.GetString("MonitorEventEvent_KEYSWITCH", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_KEYSWITCH_ALARM {
            get {
                return ResourceManager.GetString("MonitorEventEvent_KEYSWITCH_ALARM", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_KEYSWITCH_ALARM_HELP {
            get {
                return ResourceManager.GetString("MonitorEventEvent_KEYSWITCH_ALARM_HELP", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_KEYSWITCH_ALARM_SILENT {
            get {
                return ResourceManager.GetString("MonitorEventEvent_KEYSWITCH_ALARM_SILENT", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_MALFUNCTION_OFF {
            get {
                return ResourceManager.GetString("MonitorEventEvent_MALFUNCTION_OFF", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_MALFUNCTION_ON {
            get {
                return ResourceManager.GetString("MonitorEventEvent_MALFUNCTION_ON", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_NEW_PHOTO {
            get {
                return ResourceManager.GetString("MonitorEventEvent_NEW_PHOTO", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_NOTIFICATION {
            get {
                return ResourceManager.GetString("MonitorEventEvent_NOTIFICATION", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_NOTIFICATION__Notifications__CLIP {
            get {
                return ResourceManager.GetString("MonitorEventEvent_NOTIFICATION__Notifications__CLIP", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGE_START {
            get {
                return ResourceManager.GetString("MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGE_START", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGED {
            get {
                return ResourceManager.GetString("MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGED", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_NOTIFICATION__Notifications__DUALSIM_SWITCH_TO_SIM1 {
            get {
                return ResourceManager.GetString("MonitorEventEvent_NOTIFICATION__Notifications__DUALSIM_SWITCH_TO_SIM1", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_NOTIFICATION__Notifications__DUALSIM_SWITCH_TO_SIM2 {
            get {
                return ResourceManager.GetString("MonitorEventEvent_NOTIFICATION__Notifications__DUALSIM_SWITCH_TO_SIM2", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_NOTIFICATION__Notifications__FIFO_FAILURE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_NOTIFICATION__Notifications__FIFO_FAILURE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_NOTIFICATION__Notifications__FIFO_OVERFLOW {
            get {
                return ResourceManager.GetString("MonitorEventEvent_NOTIFICATION__Notifications__FIFO_OVERFLOW", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_CHANGED {
            get {
                return ResourceManager.GetString("MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_CHANGED", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_UPGRADE_START {
            get {
                return ResourceManager.GetString("MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_UPGRADE_START", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_NOTIFICATION__Notifications__MODEM_RESET {
            get {
                return ResourceManager.GetString("MonitorEventEvent_NOTIFICATION__Notifications__MODEM_RESET", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_NOTIFICATION__Notifications__STARTUP {
            get {
                return ResourceManager.GetString("MonitorEventEvent_NOTIFICATION__Notifications__STARTUP", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_NOTIFICATION__Notifications__TIME_LOST {
            get {
                return ResourceManager.GetString("MonitorEventEvent_NOTIFICATION__Notifications__TIME_LOST", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_NOTIFICATION__Notifications__TIME_UPDATE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_NOTIFICATION__Notifications__TIME_UPDATE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_OUTPUT_OFF {
            get {
                return ResourceManager.GetString("MonitorEventEvent_OUTPUT_OFF", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_OUTPUT_ON {
            get {
                return ResourceManager.GetString("MonitorEventEvent_OUTPUT_ON", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_OUTPUT_TAMPER {
            get {
                return ResourceManager.GetString("MonitorEventEvent_OUTPUT_TAMPER", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_OUTPUT_TAMPER_RESTORE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_OUTPUT_TAMPER_RESTORE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_PARTITION_ARM {
            get {
                return ResourceManager.GetString("MonitorEventEvent_PARTITION_ARM", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_PARTITION_ARM_FULL {
            get {
                return ResourceManager.GetString("MonitorEventEvent_PARTITION_ARM_FULL", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_PARTITION_ARM_NIGHT {
            get {
                return ResourceManager.GetString("MonitorEventEvent_PARTITION_ARM_NIGHT", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_PARTITION_ARM_STAY {
            get {
                return ResourceManager.GetString("MonitorEventEvent_PARTITION_ARM_STAY", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_PARTITION_DISARM {
            get {
                return ResourceManager.GetString("MonitorEventEvent_PARTITION_DISARM", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_PERIPHERAL_LOST {
            get {
                return ResourceManager.GetString("MonitorEventEvent_PERIPHERAL_LOST", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_PERIPHERAL_POWER_FAILURE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_PERIPHERAL_POWER_FAILURE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_PERIPHERAL_POWER_RESTORE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_PERIPHERAL_POWER_RESTORE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_PERIPHERAL_RETURN {
            get {
                return ResourceManager.GetString("MonitorEventEvent_PERIPHERAL_RETURN", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_PERIPHERAL_TAMPER {
            get {
                return ResourceManager.GetString("MonitorEventEvent_PERIPHERAL_TAMPER", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_PERIPHERAL_TAMPER_RESTORE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_PERIPHERAL_TAMPER_RESTORE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_POWER_OUT_FAILURE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_POWER_OUT_FAILURE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_POWER_OUT_FAILURE_DP {
            get {
                return ResourceManager.GetString("MonitorEventEvent_POWER_OUT_FAILURE_DP", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_POWER_OUT_FAILURE_KEYPAD {
            get {
                return ResourceManager.GetString("MonitorEventEvent_POWER_OUT_FAILURE_KEYPAD", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_POWER_OUT_RESTORE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_POWER_OUT_RESTORE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_POWER_OUT_RESTORE_DP {
            get {
                return ResourceManager.GetString("MonitorEventEvent_POWER_OUT_RESTORE_DP", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_POWER_OUT_RESTORE_KEYPAD {
            get {
                return ResourceManager.GetString("MonitorEventEvent_POWER_OUT_RESTORE_KEYPAD", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_RFID125K_READOUT {
            get {
                return ResourceManager.GetString("MonitorEventEvent_RFID125K_READOUT", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_SERVICE_BEGIN {
            get {
                return ResourceManager.GetString("MonitorEventEvent_SERVICE_BEGIN", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_SERVICE_END {
            get {
                return ResourceManager.GetString("MonitorEventEvent_SERVICE_END", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_SIM_FAILURE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_SIM_FAILURE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_SIM_FAILURE_END {
            get {
                return ResourceManager.GetString("MonitorEventEvent_SIM_FAILURE_END", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_SIREN_LOST {
            get {
                return ResourceManager.GetString("MonitorEventEvent_SIREN_LOST", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_SIREN_LOW_POWER_BEGIN {
            get {
                return ResourceManager.GetString("MonitorEventEvent_SIREN_LOW_POWER_BEGIN", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_SIREN_LOW_POWER_END {
            get {
                return ResourceManager.GetString("MonitorEventEvent_SIREN_LOW_POWER_END", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_SIREN_OFF {
            get {
                return ResourceManager.GetString("MonitorEventEvent_SIREN_OFF", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_SIREN_ON {
            get {
                return ResourceManager.GetString("MonitorEventEvent_SIREN_ON", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_SIREN_POWER_FAILURE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_SIREN_POWER_FAILURE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_SIREN_POWER_RESTORE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_SIREN_POWER_RESTORE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_SIREN_RETURN {
            get {
                return ResourceManager.GetString("MonitorEventEvent_SIREN_RETURN", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_SIREN_TAMPER {
            get {
                return ResourceManager.GetString("MonitorEventEvent_SIREN_TAMPER", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_SIREN_TAMPER_RESTORE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_SIREN_TAMPER_RESTORE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_STATE_BEGIN {
            get {
                return ResourceManager.GetString("MonitorEventEvent_STATE_BEGIN", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_STATE_BEGIN__States__IN_DATA_CALL {
            get {
                return ResourceManager.GetString("MonitorEventEvent_STATE_BEGIN__States__IN_DATA_CALL", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_STATE_BEGIN__States__JAMMING {
            get {
                return ResourceManager.GetString("MonitorEventEvent_STATE_BEGIN__States__JAMMING", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_STATE_END {
            get {
                return ResourceManager.GetString("MonitorEventEvent_STATE_END", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_STATE_END__States__IN_DATA_CALL {
            get {
                return ResourceManager.GetString("MonitorEventEvent_STATE_END__States__IN_DATA_CALL", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_STATE_END__States__JAMMING {
            get {
                return ResourceManager.GetString("MonitorEventEvent_STATE_END__States__JAMMING", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_TIMEOUT_OFF {
            get {
                return ResourceManager.GetString("MonitorEventEvent_TIMEOUT_OFF", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_TIMEOUT_ON {
            get {
                return ResourceManager.GetString("MonitorEventEvent_TIMEOUT_ON", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK {
            get {
                return ResourceManager.GetString("MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK_IDLE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK_IDLE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_TIMER_TIMEOUT__TimerItems__RS232_TEST {
            get {
                return ResourceManager.GetString("MonitorEventEvent_TIMER_TIMEOUT__TimerItems__RS232_TEST", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK {
            get {
                return ResourceManager.GetString("MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK_IDLE {
            get {
                return ResourceManager.GetString("MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK_IDLE", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_TIMER_UPDATE__TimerItems__RS232_TEST {
            get {
                return ResourceManager.GetString("MonitorEventEvent_TIMER_UPDATE__TimerItems__RS232_TEST", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_WIRED_INPUT_ARM {
            get {
                return ResourceManager.GetString("MonitorEventEvent_WIRED_INPUT_ARM", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_WIRED_INPUT_TAMPER {
            get {
                return ResourceManager.GetString("MonitorEventEvent_WIRED_INPUT_TAMPER", resourceCulture);
            }
        }
        
        public static string MonitorEventEvent_WIRED_INPUT_TAMPER_END {
            get {
                return ResourceManager.GetString("MonitorEventEvent_WIRED_INPUT_TAMPER_END", resourceCulture);
            }
        }
        
        public static string MonitorEventState__InHas__AcFailure {
            get {
                return ResourceManager.GetString("MonitorEventState__InHas__AcFailure", resourceCulture);
            }
        }
        
        public static string MonitorEventState__InHas__Armed {
            get {
                return ResourceManager.GetString("MonitorEventState__InHas__Armed", resourceCulture);
            }
        }
        
        public static string MonitorEventState__InHas__AtsFailure {
            get {
                return ResourceManager.GetString("MonitorEventState__InHas__AtsFailure", resourceCulture);
            }
        }
        
        public static string MonitorEventState__InHas__BatteryFailure {
            get {
                return ResourceManager.GetString("MonitorEventState__InHas__BatteryFailure", resourceCulture);
            }
        }
        
        public static string MonitorEventState__InHas__IcFailureOrTamper {
            get {
                return ResourceManager.GetString("MonitorEventState__InHas__IcFailureOrTamper", resourceCulture);
            }
        }
        
        public static string MonitorEventState__InHas__OtherFailures {
            get {
                return ResourceManager.GetString("MonitorEventState__InHas__OtherFailures", resourceCulture);
            }
        }
        
        public static string MonitorEventState__InHas__PremisesLocked {
            get {
                return ResourceManager.GetString("MonitorEventState__InHas__PremisesLocked", resourceCulture);
            }
        }
        
        public static string MonitorEventState__InHas__Ready {
            get {
                return ResourceManager.GetString("MonitorEventState__InHas__Ready", resourceCulture);
            }
        }
        
        public static string MonitorEventState__InHas__WdActiveOrFailure {
            get {
                return ResourceManager.GetString("MonitorEventState__InHas__WdActiveOrFailure", resourceCulture);
            }
        }
        
        public static string MonitorEventState__InHas__ZoneViolated {
            get {
                return ResourceManager.GetString("MonitorEventState__InHas__ZoneViolated", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StateGeneral__ETH_CABLE_10 {
            get {
                return ResourceManager.GetString("MonitorEventState__StateGeneral__ETH_CABLE_10", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StateGeneral__ETH_CABLE_100 {
            get {
                return ResourceManager.GetString("MonitorEventState__StateGeneral__ETH_CABLE_100", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StateGeneral__ETH_CABLE_ERROR {
            get {
                return ResourceManager.GetString("MonitorEventState__StateGeneral__ETH_CABLE_ERROR", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StateGeneral__ETH_WATCHDOG {
            get {
                return ResourceManager.GetString("MonitorEventState__StateGeneral__ETH_WATCHDOG", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StateGeneral__GPRS_WATCHDOG {
            get {
                return ResourceManager.GetString("MonitorEventState__StateGeneral__GPRS_WATCHDOG", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StateGeneral__GSM_WATCHDOG {
            get {
                return ResourceManager.GetString("MonitorEventState__StateGeneral__GSM_WATCHDOG", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StateGeneral__SERVICE_CABLE_BEGIN {
            get {
                return ResourceManager.GetString("MonitorEventState__StateGeneral__SERVICE_CABLE_BEGIN", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StateGeneral__SERVICE_CABLE_END {
            get {
                return ResourceManager.GetString("MonitorEventState__StateGeneral__SERVICE_CABLE_END", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StateGeneral__SIM_ERROR {
            get {
                return ResourceManager.GetString("MonitorEventState__StateGeneral__SIM_ERROR", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StateGeneral__SIM_OK {
            get {
                return ResourceManager.GetString("MonitorEventState__StateGeneral__SIM_OK", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StateGeneral__VOICE_LIMIT_EXCEEDED {
            get {
                return ResourceManager.GetString("MonitorEventState__StateGeneral__VOICE_LIMIT_EXCEEDED", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StateGeneral__WIFI_WATCHDOG {
            get {
                return ResourceManager.GetString("MonitorEventState__StateGeneral__WIFI_WATCHDOG", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StateINHAS__PREVENTION {
            get {
                return ResourceManager.GetString("MonitorEventState__StateINHAS__PREVENTION", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StateINHAS__PREVENTION_OVERRIDED {
            get {
                return ResourceManager.GetString("MonitorEventState__StateINHAS__PREVENTION_OVERRIDED", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StatePSTN__CID_CRC_INVALID {
            get {
                return ResourceManager.GetString("MonitorEventState__StatePSTN__CID_CRC_INVALID", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StatePSTN__CID_FORMAT_INVALID {
            get {
                return ResourceManager.GetString("MonitorEventState__StatePSTN__CID_FORMAT_INVALID", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StatePSTN__CID_HANDSHAKE {
            get {
                return ResourceManager.GetString("MonitorEventState__StatePSTN__CID_HANDSHAKE", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StatePSTN__CID_KISSOFF {
            get {
                return ResourceManager.GetString("MonitorEventState__StatePSTN__CID_KISSOFF", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StatePSTN__CID_VALID {
            get {
                return ResourceManager.GetString("MonitorEventState__StatePSTN__CID_VALID", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StatePSTN__DIALTONE_BEGIN {
            get {
                return ResourceManager.GetString("MonitorEventState__StatePSTN__DIALTONE_BEGIN", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StatePSTN__DIALTONE_END {
            get {
                return ResourceManager.GetString("MonitorEventState__StatePSTN__DIALTONE_END", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StatePSTN__DTMF_END {
            get {
                return ResourceManager.GetString("MonitorEventState__StatePSTN__DTMF_END", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StatePSTN__DTMF_HANDSHAKE_NONE {
            get {
                return ResourceManager.GetString("MonitorEventState__StatePSTN__DTMF_HANDSHAKE_NONE", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StatePSTN__IGNORE_NUMBER_DUE_TO_PSTN {
            get {
                return ResourceManager.GetString("MonitorEventState__StatePSTN__IGNORE_NUMBER_DUE_TO_PSTN", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StatePSTN__OFFHOOK {
            get {
                return ResourceManager.GetString("MonitorEventState__StatePSTN__OFFHOOK", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StatePSTN__ONHOOK {
            get {
                return ResourceManager.GetString("MonitorEventState__StatePSTN__ONHOOK", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StatePSTN__SIA_ACK {
            get {
                return ResourceManager.GetString("MonitorEventState__StatePSTN__SIA_ACK", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StatePSTN__SIA_HANDSHAKE {
            get {
                return ResourceManager.GetString("MonitorEventState__StatePSTN__SIA_HANDSHAKE", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StatePSTN__SIA_NAK {
            get {
                return ResourceManager.GetString("MonitorEventState__StatePSTN__SIA_NAK", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StatePSTN__SIGNALING_END {
            get {
                return ResourceManager.GetString("MonitorEventState__StatePSTN__SIGNALING_END", resourceCulture);
            }
        }
        
        public static string MonitorEventState__StatePSTN__TELNUM_VALID {
            get {
                return ResourceManager.GetString("MonitorEventState__StatePSTN__TELNUM_VALID", resourceCulture);
            }
        }
        
        public static string MonitorEventState_GENERAL {
            get {
                return ResourceManager.GetString("MonitorEventState_GENERAL", resourceCulture);
            }
        }
        
        public static string MonitorEventState_INHAS {
            get {
                return ResourceManager.GetString("MonitorEventState_INHAS", resourceCulture);
            }
        }
        
        public static string MonitorEventState_PSTN {
            get {
                return ResourceManager.GetString("MonitorEventState_PSTN", resourceCulture);
            }
        }
        
        public static string Monitoring {
            get {
                return ResourceManager.GetString("Monitoring", resourceCulture);
            }
        }
        
        public static string MonitoringCenter {
            get {
                return ResourceManager.GetString("MonitoringCenter", resourceCulture);
            }
        }
        
        public static string MonitoringEventPeripheralCommunicationLost {
            get {
                return ResourceManager.GetString("MonitoringEventPeripheralCommunicationLost", resourceCulture);
            }
        }
        
        public static string MonitoringEventPeripheralCommunicationReturn {
            get {
                return ResourceManager.GetString("MonitoringEventPeripheralCommunicationReturn", resourceCulture);
            }
        }
        
        public static string MonitoringEventPeripheralPowerFailure {
            get {
                return ResourceManager.GetString("MonitoringEventPeripheralPowerFailure", resourceCulture);
            }
        }
        
        public static string MonitoringEventPeripheralPowerRestore {
            get {
                return ResourceManager.GetString("MonitoringEventPeripheralPowerRestore", resourceCulture);
            }
        }
        
        public static string MonitoringEventPeripheralTamperBegin {
            get {
                return ResourceManager.GetString("MonitoringEventPeripheralTamperBegin", resourceCulture);
            }
        }
        
        public static string MonitoringEventPeripheralTamperRestore {
            get {
                return ResourceManager.GetString("MonitoringEventPeripheralTamperRestore", resourceCulture);
            }
        }
        
        public static string MonitoringStation {
            get {
                return ResourceManager.GetString("MonitoringStation", resourceCulture);
            }
        }
        
        public static string MonitorOsmServerConnectionNotSupported {
            get {
                return ResourceManager.GetString("MonitorOsmServerConnectionNotSupported", resourceCulture);
            }
        }
        
        public static string MonitorStart {
            get {
                return ResourceManager.GetString("MonitorStart", resourceCulture);
            }
        }
        
        public static string MonitorStop {
            get {
                return ResourceManager.GetString("MonitorStop", resourceCulture);
            }
        }
        
        public static string MotionDetector {
            get {
                return ResourceManager.GetString("MotionDetector", resourceCulture);
            }
        }
        
        public static string MotionDetectorPET {
            get {
                return ResourceManager.GetString("MotionDetectorPET", resourceCulture);
            }
        }
        
        public static string MotionDetectorPircam {
            get {
                return ResourceManager.GetString("MotionDetectorPircam", resourceCulture);
            }
        }
        
        public static string MotionDetectorWithCamera {
            get {
                return ResourceManager.GetString("MotionDetectorWithCamera", resourceCulture);
            }
        }
        
        public static string Name {
            get {
                return ResourceManager.GetString("Name", resourceCulture);
            }
        }
        
        public static string NC {
            get {
                return ResourceManager.GetString("NC", resourceCulture);
            }
        }
        
        public static string Networking {
            get {
                return ResourceManager.GetString("Networking", resourceCulture);
            }
        }
        
        public static string NetworkName {
            get {
                return ResourceManager.GetString("NetworkName", resourceCulture);
            }
        }
        
        public static string NetworkNameHint {
            get {
                return ResourceManager.GetString("NetworkNameHint", resourceCulture);
            }
        }
        
        public static string NetworkParameters {
            get {
                return ResourceManager.GetString("NetworkParameters", resourceCulture);
            }
        }
        
        public static string New1 {
            get {
                return ResourceManager.GetString("New1", resourceCulture);
            }
        }
        
        public static string New2 {
            get {
                return ResourceManager.GetString("New2", resourceCulture);
            }
        }
        
        public static string NewAction {
            get {
                return ResourceManager.GetString("NewAction", resourceCulture);
            }
        }
        
        public static string NewApplicationVersionIsAvailable {
            get {
                return ResourceManager.GetString("NewApplicationVersionIsAvailable", resourceCulture);
            }
        }
        
        public static string NewConfiguration {
            get {
                return ResourceManager.GetString("NewConfiguration", resourceCulture);
            }
        }
        
        public static string NewRule {
            get {
                return ResourceManager.GetString("NewRule", resourceCulture);
            }
        }
        
        public static string NewScene {
            get {
                return ResourceManager.GetString("NewScene", resourceCulture);
            }
        }
        
        public static string NewVersion {
            get {
                return ResourceManager.GetString("NewVersion", resourceCulture);
            }
        }
        
        public static string Night {
            get {
                return ResourceManager.GetString("Night", resourceCulture);
            }
        }
        
        public static string NightWithPrealarm {
            get {
                return ResourceManager.GetString("NightWithPrealarm", resourceCulture);
            }
        }
        
        public static string NO {
            get {
                return ResourceManager.GetString("NO", resourceCulture);
            }
        }
        
        public static string No1 {
            get {
                return ResourceManager.GetString("No1", resourceCulture);
            }
        }
        
        public static string NoArmingInput {
            get {
                return ResourceManager.GetString("NoArmingInput", resourceCulture);
            }
        }
        
        public static string NoConectionToServer {
            get {
                return ResourceManager.GetString("NoConectionToServer", resourceCulture);
            }
        }
        
        public static string NoConnection {
            get {
                return ResourceManager.GetString("NoConnection", resourceCulture);
            }
        }
        
        public static string NoConnectionChannel {
            get {
                return ResourceManager.GetString("NoConnectionChannel", resourceCulture);
            }
        }
        
        public static string NoConnectionChannelsUsingSms {
            get {
                return ResourceManager.GetString("NoConnectionChannelsUsingSms", resourceCulture);
            }
        }
        
        public static string NoConnectionChannelsUsingTcpIp {
            get {
                return ResourceManager.GetString("NoConnectionChannelsUsingTcpIp", resourceCulture);
            }
        }
        
        public static string NoConnectivity {
            get {
                return ResourceManager.GetString("NoConnectivity", resourceCulture);
            }
        }
        
        public static string NodeNumber {
            get {
                return ResourceManager.GetString("NodeNumber", resourceCulture);
            }
        }
        
        public static string NoDevicesToAdd {
            get {
                return ResourceManager.GetString("NoDevicesToAdd", resourceCulture);
            }
        }
    }
}
