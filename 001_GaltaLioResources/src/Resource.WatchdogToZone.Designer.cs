namespace GaltaLio.Resources {
    public partial class Resource {
        
        public static string WatchdogCommunicationWithMonitoringCenterEventsGroupDescription {
            get {
                return ResourceManager.GetString("WatchdogCommunicationWithMonitoringCenterEventsGroupDescription", resourceCulture);
            }
        }
        
        public static string WaterLeakage24h {
            get {
                return ResourceManager.GetString("WaterLeakage24h", resourceCulture);
            }
        }
        
        public static string WednesdayDescription {
            get {
                return ResourceManager.GetString("WednesdayDescription", resourceCulture);
            }
        }
        
        public static string WednesdayShortcut {
            get {
                return ResourceManager.GetString("WednesdayShortcut", resourceCulture);
            }
        }
        
        public static string WhenEthernetWatchdog {
            get {
                return ResourceManager.GetString("WhenEthernetWatchdog", resourceCulture);
            }
        }
        
        public static string WhenIncomingCallDetectedFromNumber {
            get {
                return ResourceManager.GetString("WhenIncomingCallDetectedFromNumber", resourceCulture);
            }
        }
        
        public static string WhenMobileDataWatchdog {
            get {
                return ResourceManager.GetString("WhenMobileDataWatchdog", resourceCulture);
            }
        }
        
        public static string WhenMobileNetworkWatchdog {
            get {
                return ResourceManager.GetString("WhenMobileNetworkWatchdog", resourceCulture);
            }
        }
        
        public static string WhenNetworkAvailable {
            get {
                return ResourceManager.GetString("WhenNetworkAvailable", resourceCulture);
            }
        }
        
        public static string WhenNoNetwork {
            get {
                return ResourceManager.GetString("WhenNoNetwork", resourceCulture);
            }
        }
        
        public static string WhenWifiDataWatchdog {
            get {
                return ResourceManager.GetString("WhenWifiDataWatchdog", resourceCulture);
            }
        }
        
        public static string WhenZoneIsMonitored {
            get {
                return ResourceManager.GetString("WhenZoneIsMonitored", resourceCulture);
            }
        }
        
        public static string Wifi {
            get {
                return ResourceManager.GetString("Wifi", resourceCulture);
            }
        }
        
        public static string Wired {
            get {
                return ResourceManager.GetString("Wired", resourceCulture);
            }
        }
        
        public static string WiredInput {
            get {
                return ResourceManager.GetString("WiredInput", resourceCulture);
            }
        }
        
        public static string WiredInputs {
            get {
                return ResourceManager.GetString("WiredInputs", resourceCulture);
            }
        }
        
        public static string WiredOutput {
            get {
                return ResourceManager.GetString("WiredOutput", resourceCulture);
            }
        }
        
        public static string WiredOutputs {
            get {
                return ResourceManager.GetString("WiredOutputs", resourceCulture);
            }
        }
        
        public static string WiredOutputsChirp {
            get {
                return ResourceManager.GetString("WiredOutputsChirp", resourceCulture);
            }
        }
        
        public static string Wireless {
            get {
                return ResourceManager.GetString("Wireless", resourceCulture);
            }
        }
        
        public static string WirelessDevice {
            get {
                return ResourceManager.GetString("WirelessDevice", resourceCulture);
            }
        }
        
        public static string WirelessDeviceDetectionNotSupperted {
            get {
                return ResourceManager.GetString("WirelessDeviceDetectionNotSupperted", resourceCulture);
            }
        }
        
        public static string WirelessDeviceLimitHasBeenReached {
            get {
                return ResourceManager.GetString("WirelessDeviceLimitHasBeenReached", resourceCulture);
            }
        }
        
        public static string WirelessDevices {
            get {
                return ResourceManager.GetString("WirelessDevices", resourceCulture);
            }
        }
        
        public static string WirelessDeviceWithThisSerialNumberAlreadyExists {
            get {
                return ResourceManager.GetString("WirelessDeviceWithThisSerialNumberAlreadyExists", resourceCulture);
            }
        }
        
        public static string WirelessEventSQTemplate {
            get {
                return ResourceManager.GetString("WirelessEventSQTemplate", resourceCulture);
            }
        }
        
        public static string WirelessInputs {
            get {
                return ResourceManager.GetString("WirelessInputs", resourceCulture);
            }
        }
        
        public static string WirelessOutputs {
            get {
                return ResourceManager.GetString("WirelessOutputs", resourceCulture);
            }
        }
        
        public static string WirelessOutputsActivatedGroupDescription {
            get {
                return ResourceManager.GetString("WirelessOutputsActivatedGroupDescription", resourceCulture);
            }
        }
        
        public static string WirelessOutputsBatteryLowGroupDescription {
            get {
                return ResourceManager.GetString("WirelessOutputsBatteryLowGroupDescription", resourceCulture);
            }
        }
        
        public static string WirelessOutputsBatteryRestoreGroupDescription {
            get {
                return ResourceManager.GetString("WirelessOutputsBatteryRestoreGroupDescription", resourceCulture);
            }
        }
        
        public static string WirelessOutputsDeactivatedGroupDescription {
            get {
                return ResourceManager.GetString("WirelessOutputsDeactivatedGroupDescription", resourceCulture);
            }
        }
        
        public static string WirelessSiren {
            get {
                return ResourceManager.GetString("WirelessSiren", resourceCulture);
            }
        }
        
        public static string WirelessSirens {
            get {
                return ResourceManager.GetString("WirelessSirens", resourceCulture);
            }
        }
        
        public static string Write {
            get {
                return ResourceManager.GetString("Write", resourceCulture);
            }
        }
        
        public static string WriteConfiguration {
            get {
                return ResourceManager.GetString("WriteConfiguration", resourceCulture);
            }
        }
        
        public static string WriteDevice {
            get {
                return ResourceManager.GetString("WriteDevice", resourceCulture);
            }
        }
        
        public static string WriteKeypads {
            get {
                return ResourceManager.GetString("WriteKeypads", resourceCulture);
            }
        }
        
        public static string WriteRemoteControllers {
            get {
                return ResourceManager.GetString("WriteRemoteControllers", resourceCulture);
            }
        }
        
        public static string WriteSettingsInfo {
            get {
                return ResourceManager.GetString("WriteSettingsInfo", resourceCulture);
            }
        }
        
        public static string WriteSirens {
            get {
                return ResourceManager.GetString("WriteSirens", resourceCulture);
            }
        }
        
        public static string WriteSmartTags {
            get {
                return ResourceManager.GetString("WriteSmartTags", resourceCulture);
            }
        }
        
        public static string WriteUsers {
            get {
                return ResourceManager.GetString("WriteUsers", resourceCulture);
            }
        }
        
        public static string WritingConfiguration {
            get {
                return ResourceManager.GetString("WritingConfiguration", resourceCulture);
            }
        }
        
        public static string WritingSmartDeviceParameters {
            get {
                return ResourceManager.GetString("WritingSmartDeviceParameters", resourceCulture);
            }
        }
        
        public static string WritingSmartHomeConfiguration {
            get {
                return ResourceManager.GetString("WritingSmartHomeConfiguration", resourceCulture);
            }
        }
        
        public static string WritingSmartHomeScene {
            get {
                return ResourceManager.GetString("WritingSmartHomeScene", resourceCulture);
            }
        }
        
        public static string WrongAdminCode {
            get {
                return ResourceManager.GetString("WrongAdminCode", resourceCulture);
            }
        }
        
        public static string WrongCidCodeInfo {
            get {
                return ResourceManager.GetString("WrongCidCodeInfo", resourceCulture);
            }
        }
        
        public static string WrongCodeInfo {
            get {
                return ResourceManager.GetString("WrongCodeInfo", resourceCulture);
            }
        }
        
        public static string WrongCodeLongInfo {
            get {
                return ResourceManager.GetString("WrongCodeLongInfo", resourceCulture);
            }
        }
        
        public static string WrongCodePreviousRestored {
            get {
                return ResourceManager.GetString("WrongCodePreviousRestored", resourceCulture);
            }
        }
        
        public static string WrongCommandFormat {
            get {
                return ResourceManager.GetString("WrongCommandFormat", resourceCulture);
            }
        }
        
        public static string WrongDeviceType {
            get {
                return ResourceManager.GetString("WrongDeviceType", resourceCulture);
            }
        }
        
        public static string WrongFilePath {
            get {
                return ResourceManager.GetString("WrongFilePath", resourceCulture);
            }
        }
        
        public static string WrongFirmwareChangeCode {
            get {
                return ResourceManager.GetString("WrongFirmwareChangeCode", resourceCulture);
            }
        }
        
        public static string WrongLanguageShortcut {
            get {
                return ResourceManager.GetString("WrongLanguageShortcut", resourceCulture);
            }
        }
        
        public static string WrongOsmData {
            get {
                return ResourceManager.GetString("WrongOsmData", resourceCulture);
            }
        }
        
        public static string WrongOsmPassword {
            get {
                return ResourceManager.GetString("WrongOsmPassword", resourceCulture);
            }
        }
        
        public static string WrongPinCode {
            get {
                return ResourceManager.GetString("WrongPinCode", resourceCulture);
            }
        }
        
        public static string WrongPortPreviousRestored {
            get {
                return ResourceManager.GetString("WrongPortPreviousRestored", resourceCulture);
            }
        }
        
        public static string WrongServiceCode {
            get {
                return ResourceManager.GetString("WrongServiceCode", resourceCulture);
            }
        }
        
        public static string WrongServiceOrInstallerCode {
            get {
                return ResourceManager.GetString("WrongServiceOrInstallerCode", resourceCulture);
            }
        }
        
        public static string WrongUserCode {
            get {
                return ResourceManager.GetString("WrongUserCode", resourceCulture);
            }
        }
        
        public static string WrongValueProperSet {
            get {
                return ResourceManager.GetString("WrongValueProperSet", resourceCulture);
            }
        }
        
        public static string WWWServer {
            get {
                return ResourceManager.GetString("WWWServer", resourceCulture);
            }
        }
        
        public static string Wx2nbCommunicationWithMonitoringCenterEventsGroupDescription {
            get {
                return ResourceManager.GetString("Wx2nbCommunicationWithMonitoringCenterEventsGroupDescription", resourceCulture);
            }
        }
        
        public static string Wx2nbTransmitterInformationEventsGroupDescription {
            get {
                return ResourceManager.GetString("Wx2nbTransmitterInformationEventsGroupDescription", resourceCulture);
            }
        }
        
        public static string Wx2nbTransmitterPowerEventsGroupDescription {
            get {
                return ResourceManager.GetString("Wx2nbTransmitterPowerEventsGroupDescription", resourceCulture);
            }
        }
        
        public static string Yes {
            get {
                return ResourceManager.GetString("Yes", resourceCulture);
            }
        }
        
        public static string Zone {
            get {
                return ResourceManager.GetString("Zone", resourceCulture);
            }
        }
        
        public static string ZoneMode {
            get {
                return ResourceManager.GetString("ZoneMode", resourceCulture);
            }
        }
        
        public static string ZoneModeWiredTemplate {
            get {
                return ResourceManager.GetString("ZoneModeWiredTemplate", resourceCulture);
            }
        }
        
        public static string ZoneNumber {
            get {
                return ResourceManager.GetString("ZoneNumber", resourceCulture);
            }
        }
        
        public static string Zones {
            get {
                return ResourceManager.GetString("Zones", resourceCulture);
            }
        }
        
        public static string ZonesAndDevices {
            get {
                return ResourceManager.GetString("ZonesAndDevices", resourceCulture);
            }
        }
        
        public static string ZoneTEOLB {
            get {
                return ResourceManager.GetString("ZoneTEOLB", resourceCulture);
            }
        }
        
        public static string ZoneTEOLBActiveWired {
            get {
                return ResourceManager.GetString("ZoneTEOLBActiveWired", resourceCulture);
            }
        }
        
        public static string TooLargeFileSize {
            get {
                return ResourceManager.GetString("TooLargeFileSize", resourceCulture);
            }
        }
        
        public static string ZoneTEOLBInactiveEmpty {
            get {
                return ResourceManager.GetString("ZoneTEOLBInactiveEmpty", resourceCulture);
            }
        }
        
        public static string ZoneTEOLBInactiveWireless {
            get {
                return ResourceManager.GetString("ZoneTEOLBInactiveWireless", resourceCulture);
            }
        }
        
        public static string ZoneType {
            get {
                return ResourceManager.GetString("ZoneType", resourceCulture);
            }
        }
    }
}
