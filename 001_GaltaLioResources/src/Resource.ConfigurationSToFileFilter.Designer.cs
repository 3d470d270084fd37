namespace GaltaLio.Resources {
    public partial class Resource {
        public static string ConfigurationSavedSuccefully {
            get {
                return ResourceManager.GetString("ConfigurationSavedSuccefully", resourceCulture);
            }
        }

        public static string ConfigurationSourceTemplate {
            get {
                return ResourceManager.GetString("ConfigurationSourceTemplate", resourceCulture);
            }
        }

        public static string ConfigurationUsesExtensionModulesNotPresent {
            get {
                return ResourceManager.GetString("ConfigurationUsesExtensionModulesNotPresent", resourceCulture);
            }
        }

        public static string ConfigurationWasReadSuccessfully {
            get {
                return ResourceManager.GetString("ConfigurationWasReadSuccessfully", resourceCulture);
            }
        }

        public static string ConfigurationWasWriteSuccessfully {
            get {
                return ResourceManager.GetString("ConfigurationWasWriteSuccessfully", resourceCulture);
            }
        }

        public static string Connected {
            get {
                return ResourceManager.GetString("Connected", resourceCulture);
            }
        }

        public static string ConnectedDevices {
            get {
                return ResourceManager.GetString("ConnectedDevices", resourceCulture);
            }
        }

        public static string ConnectedWiredInputs {
            get {
                return ResourceManager.GetString("ConnectedWiredInputs", resourceCulture);
            }
        }

        public static string Connection {
            get {
                return ResourceManager.GetString("Connection", resourceCulture);
            }
        }

        public static string ConnectionChannels {
            get {
                return ResourceManager.GetString("ConnectionChannels", resourceCulture);
            }
        }

        public static string ConnectionFailed {
            get {
                return ResourceManager.GetString("ConnectionFailed", resourceCulture);
            }
        }

        public static string ConnectionLost {
            get {
                return ResourceManager.GetString("ConnectionLost", resourceCulture);
            }
        }

        public static string ConnectionName {
            get {
                return ResourceManager.GetString("ConnectionName", resourceCulture);
            }
        }

        public static string Connections {
            get {
                return ResourceManager.GetString("Connections", resourceCulture);
            }
        }

        public static string ConnectionSettings {
            get {
                return ResourceManager.GetString("ConnectionSettings", resourceCulture);
            }
        }

        public static string ConnectionStepConnecting {
            get {
                return ResourceManager.GetString("ConnectionStepConnecting", resourceCulture);
            }
        }

        public static string ConnectionStepDetectingDevice {
            get {
                return ResourceManager.GetString("ConnectionStepDetectingDevice", resourceCulture);
            }
        }

        public static string ConnectionStepItem_AvaKeys {
            get {
                return ResourceManager.GetString("ConnectionStepItem_AvaKeys", resourceCulture);
            }
        }

        public static string ConnectionStepItem_Detectors {
            get {
                return ResourceManager.GetString("ConnectionStepItem_Detectors", resourceCulture);
            }
        }

        public static string ConnectionStepItem_Keypads {
            get {
                return ResourceManager.GetString("ConnectionStepItem_Keypads", resourceCulture);
            }
        }

        public static string ConnectionStepItem_Remotes {
            get {
                return ResourceManager.GetString("ConnectionStepItem_Remotes", resourceCulture);
            }
        }

        public static string ConnectionStepItem_Sirens {
            get {
                return ResourceManager.GetString("ConnectionStepItem_Sirens", resourceCulture);
            }
        }

        public static string ConnectionStepItem_Users {
            get {
                return ResourceManager.GetString("ConnectionStepItem_Users", resourceCulture);
            }
        }

        public static string ConnectionStepReadingConfiguration {
            get {
                return ResourceManager.GetString("ConnectionStepReadingConfiguration", resourceCulture);
            }
        }

        public static string ConnectionStepReadingDeviceInfo {
            get {
                return ResourceManager.GetString("ConnectionStepReadingDeviceInfo", resourceCulture);
            }
        }

        public static string ConnectionStepReadingDevices {
            get {
                return ResourceManager.GetString("ConnectionStepReadingDevices", resourceCulture);
            }
        }

        public static string ConnectionStepReadingEventHistory {
            get {
                return ResourceManager.GetString("ConnectionStepReadingEventHistory", resourceCulture);
            }
        }

        public static string ConnectionStepReadingUsers {
            get {
                return ResourceManager.GetString("ConnectionStepReadingUsers", resourceCulture);
            }
        }

        public static string ConnectionStepSendingFirmware {
            get {
                return ResourceManager.GetString("ConnectionStepSendingFirmware", resourceCulture);
            }
        }

        public static string ConnectionStepSwappingFirmware {
            get {
                return ResourceManager.GetString("ConnectionStepSwappingFirmware", resourceCulture);
            }
        }

        public static string ConnectionStepSynchronizingData {
            get {
                return ResourceManager.GetString("ConnectionStepSynchronizingData", resourceCulture);
            }
        }

        public static string ConnectionStepWriting {
            get {
                return ResourceManager.GetString("ConnectionStepWriting", resourceCulture);
            }
        }

        public static string ConnectionStepWritingConfiguration {
            get {
                return ResourceManager.GetString("ConnectionStepWritingConfiguration", resourceCulture);
            }
        }

        public static string ConnectionStepWritingDateTime {
            get {
                return ResourceManager.GetString("ConnectionStepWritingDateTime", resourceCulture);
            }
        }

        public static string ConnectionType {
            get {
                return ResourceManager.GetString("ConnectionType", resourceCulture);
            }
        }

        public static string ConnectivityCorrect {
            get {
                return ResourceManager.GetString("ConnectivityCorrect", resourceCulture);
            }
        }

        public static string ConnectivityTestPeriodBackupChannel {
            get {
                return ResourceManager.GetString("ConnectivityTestPeriodBackupChannel", resourceCulture);
            }
        }

        public static string ContactId {
            get {
                return ResourceManager.GetString("ContactId", resourceCulture);
            }
        }

        public static string Continue {
            get {
                return ResourceManager.GetString("Continue", resourceCulture);
            }
        }

        public static string ContinueOperationAnyway {
            get {
                return ResourceManager.GetString("ContinueOperationAnyway", resourceCulture);
            }
        }

        public static string Contrast {
            get {
                return ResourceManager.GetString("Contrast", resourceCulture);
            }
        }

        public static string ControlPanel {
            get {
                return ResourceManager.GetString("ControlPanel", resourceCulture);
            }
        }

        public static string ControlPanelEvents {
            get {
                return ResourceManager.GetString("ControlPanelEvents", resourceCulture);
            }
        }

        public static string ControlPanelPowerEventsGroup {
            get {
                return ResourceManager.GetString("ControlPanelPowerEventsGroup", resourceCulture);
            }
        }

        public static string ControlPanelPowerEventsGroupDescription {
            get {
                return ResourceManager.GetString("ControlPanelPowerEventsGroupDescription", resourceCulture);
            }
        }

        public static string ControlPanels {
            get {
                return ResourceManager.GetString("ControlPanels", resourceCulture);
            }
        }

        public static string ControlPanelSettings {
            get {
                return ResourceManager.GetString("ControlPanelSettings", resourceCulture);
            }
        }

        public static string ControlPanelStatesEventsGroup {
            get {
                return ResourceManager.GetString("ControlPanelStatesEventsGroup", resourceCulture);
            }
        }

        public static string ControlPanelStatesEventsGroupDescription {
            get {
                return ResourceManager.GetString("ControlPanelStatesEventsGroupDescription", resourceCulture);
            }
        }

        public static string CopyrightTemplate {
            get {
                return ResourceManager.GetString("CopyrightTemplate", resourceCulture);
            }
        }

        public static string CorrectlyPairedDevice {
            get {
                return ResourceManager.GetString("CorrectlyPairedDevice", resourceCulture);
            }
        }

        public static string CorretlyUnpairedDevice {
            get {
                return ResourceManager.GetString("CorretlyUnpairedDevice", resourceCulture);
            }
        }

        public static string CounterReset {
            get {
                return ResourceManager.GetString("CounterReset", resourceCulture);
            }
        }

        public static string CrcChecking {
            get {
                return ResourceManager.GetString("CrcChecking", resourceCulture);
            }
        }

        public static string Create {
            get {
                return ResourceManager.GetString("Create", resourceCulture);
            }
        }

        public static string Cts {
            get {
                return ResourceManager.GetString("Cts", resourceCulture);
            }
        }

        public static string CurrentVersion {
            get {
                return ResourceManager.GetString("CurrentVersion", resourceCulture);
            }
        }

        public static string Custom {
            get {
                return ResourceManager.GetString("Custom", resourceCulture);
            }
        }

        public static string Customization {
            get {
                return ResourceManager.GetString("Customization", resourceCulture);
            }
        }

        public static string CustomSmsMessages {
            get {
                return ResourceManager.GetString("CustomSmsMessages", resourceCulture);
            }
        }

        public static string CustomValue {
            get {
                return ResourceManager.GetString("CustomValue", resourceCulture);
            }
        }

        public static string D {
            get {
                return ResourceManager.GetString("D", resourceCulture);
            }
        }

        public static string Dark {
            get {
                return ResourceManager.GetString("Dark", resourceCulture);
            }
        }

        public static string DatabaseIndex {
            get {
                return ResourceManager.GetString("DatabaseIndex", resourceCulture);
            }
        }

        public static string Date {
            get {
                return ResourceManager.GetString("Date", resourceCulture);
            }
        }

        public static string DateFiltering {
            get {
                return ResourceManager.GetString("DateFiltering", resourceCulture);
            }
        }

        public static string DAY_1 {
            get {
                return ResourceManager.GetString("DAY_1", resourceCulture);
            }
        }

        public static string DAY_2 {
            get {
                return ResourceManager.GetString("DAY_2", resourceCulture);
            }
        }

        public static string DAY_3 {
            get {
                return ResourceManager.GetString("DAY_3", resourceCulture);
            }
        }

        public static string DAY_4 {
            get {
                return ResourceManager.GetString("DAY_4", resourceCulture);
            }
        }

        public static string DAY_5 {
            get {
                return ResourceManager.GetString("DAY_5", resourceCulture);
            }
        }

        public static string DAY_6 {
            get {
                return ResourceManager.GetString("DAY_6", resourceCulture);
            }
        }

        public static string DAY_7 {
            get {
                return ResourceManager.GetString("DAY_7", resourceCulture);
            }
        }

        public static string DaysOfWeek {
            get {
                return ResourceManager.GetString("DaysOfWeek", resourceCulture);
            }
        }

        public static string DC {
            get {
                return ResourceManager.GetString("DC", resourceCulture);
            }
        }

        public static string Default1 {
            get {
                return ResourceManager.GetString("Default1", resourceCulture);
            }
        }

        public static string Default2 {
            get {
                return ResourceManager.GetString("Default2", resourceCulture);
            }
        }

        public static string DefaultProfile {
            get {
                return ResourceManager.GetString("DefaultProfile", resourceCulture);
            }
        }

        public static string DefaultsRestoral {
            get {
                return ResourceManager.GetString("DefaultsRestoral", resourceCulture);
            }
        }

        public static string DefaultsRestoralLocked {
            get {
                return ResourceManager.GetString("DefaultsRestoralLocked", resourceCulture);
            }
        }

        public static string DefaultsRestoralSuccessful {
            get {
                return ResourceManager.GetString("DefaultsRestoralSuccessful", resourceCulture);
            }
        }

        public static string Delay {
            get {
                return ResourceManager.GetString("Delay", resourceCulture);
            }
        }

        public static string DelayBetweenSignals {
            get {
                return ResourceManager.GetString("DelayBetweenSignals", resourceCulture);
            }
        }

        public static string Delayed {
            get {
                return ResourceManager.GetString("Delayed", resourceCulture);
            }
        }

        public static string Delete {
            get {
                return ResourceManager.GetString("Delete", resourceCulture);
            }
        }

        public static string DEOL_NC {
            get {
                return ResourceManager.GetString("DEOL_NC", resourceCulture);
            }
        }

        public static string DEOL_NO {
            get {
                return ResourceManager.GetString("DEOL_NO", resourceCulture);
            }
        }

        public static string DependentOnStateTransitions {
            get {
                return ResourceManager.GetString("DependentOnStateTransitions", resourceCulture);
            }
        }

        public static string Description {
            get {
                return ResourceManager.GetString("Description", resourceCulture);
            }
        }

        public static string DescriptionsOfEvents {
            get {
                return ResourceManager.GetString("DescriptionsOfEvents", resourceCulture);
            }
        }

        public static string Details {
            get {
                return ResourceManager.GetString("Details", resourceCulture);
            }
        }

        public static string DetectDevice {
            get {
                return ResourceManager.GetString("DetectDevice", resourceCulture);
            }
        }

        public static string Detected {
            get {
                return ResourceManager.GetString("Detected", resourceCulture);
            }
        }

        public static string DetectionOfDevice {
            get {
                return ResourceManager.GetString("DetectionOfDevice", resourceCulture);
            }
        }

        public static string DetectionOfSystemPorts {
            get {
                return ResourceManager.GetString("DetectionOfSystemPorts", resourceCulture);
            }
        }

        public static string DetectNextDevice {
            get {
                return ResourceManager.GetString("DetectNextDevice", resourceCulture);
            }
        }

        public static string DetectOffHookAfter {
            get {
                return ResourceManager.GetString("DetectOffHookAfter", resourceCulture);
            }
        }

        public static string Detector {
            get {
                return ResourceManager.GetString("Detector", resourceCulture);
            }
        }

        public static string Detectors {
            get {
                return ResourceManager.GetString("Detectors", resourceCulture);
            }
        }

        public static string DetectorsPircam {
            get {
                return ResourceManager.GetString("DetectorsPircam", resourceCulture);
            }
        }

        public static string DetectorsStateEventsGroup {
            get {
                return ResourceManager.GetString("DetectorsStateEventsGroup", resourceCulture);
            }
        }

        public static string DetectorsStateEventsGroupDescription {
            get {
                return ResourceManager.GetString("DetectorsStateEventsGroupDescription", resourceCulture);
            }
        }

        public static string DetectorsTamperEventsGroup {
            get {
                return ResourceManager.GetString("DetectorsTamperEventsGroup", resourceCulture);
            }
        }

        public static string DetectorsTamperEventsGroupDescription {
            get {
                return ResourceManager.GetString("DetectorsTamperEventsGroupDescription", resourceCulture);
            }
        }

        public static string Device {
            get {
                return ResourceManager.GetString("Device", resourceCulture);
            }
        }

        public static string DeviceAccessCode {
            get {
                return ResourceManager.GetString("DeviceAccessCode", resourceCulture);
            }
        }

        public static string DeviceCannotBeMigrationSourceTemplate {
            get {
                return ResourceManager.GetString("DeviceCannotBeMigrationSourceTemplate", resourceCulture);
            }
        }

        public static string DeviceClass {
            get {
                return ResourceManager.GetString("DeviceClass", resourceCulture);
            }
        }

        public static string DeviceCompatibility_LX20_NODUALSIM {
            get {
                return ResourceManager.GetString("DeviceCompatibility_LX20_NODUALSIM", resourceCulture);
            }
        }

        public static string DeviceDataIsEncrypted {
            get {
                return ResourceManager.GetString("DeviceDataIsEncrypted", resourceCulture);
            }
        }

        public static string DeviceIsNotSupported {
            get {
                return ResourceManager.GetString("DeviceIsNotSupported", resourceCulture);
            }
        }

        public static string DeviceIsOccupied {
            get {
                return ResourceManager.GetString("DeviceIsOccupied", resourceCulture);
            }
        }

        public static string DeviceIsTemporarilyBlocked {
            get {
                return ResourceManager.GetString("DeviceIsTemporarilyBlocked", resourceCulture);
            }
        }

        public static string DeviceLimitOfThisTypeHasBeenReached {
            get {
                return ResourceManager.GetString("DeviceLimitOfThisTypeHasBeenReached", resourceCulture);
            }
        }

        public static string DeviceMemorySize {
            get {
                return ResourceManager.GetString("DeviceMemorySize", resourceCulture);
            }
        }

        public static string DeviceNotResponding {
            get {
                return ResourceManager.GetString("DeviceNotResponding", resourceCulture);
            }
        }

        public static string DeviceNotSupported {
            get {
                return ResourceManager.GetString("DeviceNotSupported", resourceCulture);
            }
        }

        public static string DeviceParametersWereReadSuccessfully {
            get {
                return ResourceManager.GetString("DeviceParametersWereReadSuccessfully", resourceCulture);
            }
        }

        public static string DeviceParametersWereWrittenSuccessfully {
            get {
                return ResourceManager.GetString("DeviceParametersWereWrittenSuccessfully", resourceCulture);
            }
        }

        public static string DeviceRadioConnectionFailed {
            get {
                return ResourceManager.GetString("DeviceRadioConnectionFailed", resourceCulture);
            }
        }

        public static string DeviceReset {
            get {
                return ResourceManager.GetString("DeviceReset", resourceCulture);
            }
        }

        public static string Devices {
            get {
                return ResourceManager.GetString("Devices", resourceCulture);
            }
        }

        public static string DevicesList {
            get {
                return ResourceManager.GetString("DevicesList", resourceCulture);
            }
        }

        public static string DeviceState {
            get {
                return ResourceManager.GetString("DeviceState", resourceCulture);
            }
        }

        public static string DeviceStateCode {
            get {
                return ResourceManager.GetString("DeviceStateCode", resourceCulture);
            }
        }

        public static string DeviceStateCodeRequired {
            get {
                return ResourceManager.GetString("DeviceStateCodeRequired", resourceCulture);
            }
        }

        public static string DeviceStateDisplayment {
            get {
                return ResourceManager.GetString("DeviceStateDisplayment", resourceCulture);
            }
        }

        public static string DevicesWithZones {
            get {
                return ResourceManager.GetString("DevicesWithZones", resourceCulture);
            }
        }

        public static string DevicesWithZonesWiredOutputs {
            get {
                return ResourceManager.GetString("DevicesWithZonesWiredOutputs", resourceCulture);
            }
        }

        public static string DeviceType {
            get {
                return ResourceManager.GetString("DeviceType", resourceCulture);
            }
        }

        public static string DeviceTypeCPX300 {
            get {
                return ResourceManager.GetString("DeviceTypeCPX300", resourceCulture);
            }
        }

        public static string DeviceUnknown {
            get {
                return ResourceManager.GetString("DeviceUnknown", resourceCulture);
            }
        }

        public static string DHCP {
            get {
                return ResourceManager.GetString("DHCP", resourceCulture);
            }
        }

        public static string DialogCustomValueHeader {
            get {
                return ResourceManager.GetString("DialogCustomValueHeader", resourceCulture);
            }
        }

        public static string Dimmer {
            get {
                return ResourceManager.GetString("Dimmer", resourceCulture);
            }
        }

        public static string DimmerLevel {
            get {
                return ResourceManager.GetString("DimmerLevel", resourceCulture);
            }
        }

        public static string DimmerLight {
            get {
                return ResourceManager.GetString("DimmerLight", resourceCulture);
            }
        }

        public static string DisableDataReceiving {
            get {
                return ResourceManager.GetString("DisableDataReceiving", resourceCulture);
            }
        }

        public static string DisableDataSending {
            get {
                return ResourceManager.GetString("DisableDataSending", resourceCulture);
            }
        }

        public static string DisablesStandardBackupServersSupport {
            get {
                return ResourceManager.GetString("DisablesStandardBackupServersSupport", resourceCulture);
            }
        }

        public static string Disarm {
            get {
                return ResourceManager.GetString("Disarm", resourceCulture);
            }
        }

        public static string DisconnectAfter {
            get {
                return ResourceManager.GetString("DisconnectAfter", resourceCulture);
            }
        }

        public static string Disconnected {
            get {
                return ResourceManager.GetString("Disconnected", resourceCulture);
            }
        }

        public static string DisconnectExternalPhoneLineWhenServerConnected {
            get {
                return ResourceManager.GetString("DisconnectExternalPhoneLineWhenServerConnected", resourceCulture);
            }
        }

        public static string DNS1 {
            get {
                return ResourceManager.GetString("DNS1", resourceCulture);
            }
        }

        public static string DNS1Hint {
            get {
                return ResourceManager.GetString("DNS1Hint", resourceCulture);
            }
        }

        public static string DNS2 {
            get {
                return ResourceManager.GetString("DNS2", resourceCulture);
            }
        }

        public static string DNS2Hint {
            get {
                return ResourceManager.GetString("DNS2Hint", resourceCulture);
            }
        }

        public static string DoNotAccept {
            get {
                return ResourceManager.GetString("DoNotAccept", resourceCulture);
            }
        }

        public static string DoNothing {
            get {
                return ResourceManager.GetString("DoNothing", resourceCulture);
            }
        }

        public static string DoorWindow {
            get {
                return ResourceManager.GetString("DoorWindow", resourceCulture);
            }
        }

        public static string DoYouWantToStopEventsListeningToTheFile {
            get {
                return ResourceManager.GetString("DoYouWantToStopEventsListeningToTheFile", resourceCulture);
            }
        }

        public static string DtmfPhoneNumbers {
            get {
                return ResourceManager.GetString("DtmfPhoneNumbers", resourceCulture);
            }
        }

        public static string DualPath {
            get {
                return ResourceManager.GetString("DualPath", resourceCulture);
            }
        }

        public static string Duration {
            get {
                return ResourceManager.GetString("Duration", resourceCulture);
            }
        }

        public static string ValnotecOsm {
            get {
                return ResourceManager.GetString("ValnotecOsm", resourceCulture);
            }
        }

        public static string Edit1 {
            get {
                return ResourceManager.GetString("Edit1", resourceCulture);
            }
        }

        public static string Edit2 {
            get {
                return ResourceManager.GetString("Edit2", resourceCulture);
            }
        }

        public static string EditAuthorizedPhoneNumber {
            get {
                return ResourceManager.GetString("EditAuthorizedPhoneNumber", resourceCulture);
            }
        }

        public static string EditConnection {
            get {
                return ResourceManager.GetString("EditConnection", resourceCulture);
            }
        }

        public static string EditSmsCustomMessage {
            get {
                return ResourceManager.GetString("EditSmsCustomMessage", resourceCulture);
            }
        }

        public static string EditSmsForwarding {
            get {
                return ResourceManager.GetString("EditSmsForwarding", resourceCulture);
            }
        }

        public static string EditSmsNotification {
            get {
                return ResourceManager.GetString("EditSmsNotification", resourceCulture);
            }
        }

        public static string EditTriggers {
            get {
                return ResourceManager.GetString("EditTriggers", resourceCulture);
            }
        }

        public static string ElementsLimitOfThisTypeHasBeenReached {
            get {
                return ResourceManager.GetString("ElementsLimitOfThisTypeHasBeenReached", resourceCulture);
            }
        }

        public static string Email {
            get {
                return ResourceManager.GetString("Email", resourceCulture);
            }
        }

        public static string EmailHasBeenSent {
            get {
                return ResourceManager.GetString("EmailHasBeenSent", resourceCulture);
            }
        }

        public static string EmergencyButton {
            get {
                return ResourceManager.GetString("EmergencyButton", resourceCulture);
            }
        }

        public static string EmergencyButtons {
            get {
                return ResourceManager.GetString("EmergencyButtons", resourceCulture);
            }
        }

        public static string EmptyList {
            get {
                return ResourceManager.GetString("EmptyList", resourceCulture);
            }
        }

        public static string EmptyRulesConfigurationSaveConfirmation {
            get {
                return ResourceManager.GetString("EmptyRulesConfigurationSaveConfirmation", resourceCulture);
            }
        }

        public static string EmptySmartHomeRulesRemovedTemplate {
            get {
                return ResourceManager.GetString("EmptySmartHomeRulesRemovedTemplate", resourceCulture);
            }
        }

        public static string EnableNonVolatileEventsMonitoring {
            get {
                return ResourceManager.GetString("EnableNonVolatileEventsMonitoring", resourceCulture);
            }
        }

        public static string EnableNonVolatileEventsPhoneLine {
            get {
                return ResourceManager.GetString("EnableNonVolatileEventsPhoneLine", resourceCulture);
            }
        }

        public static string EncryptedLogFile {
            get {
                return ResourceManager.GetString("EncryptedLogFile", resourceCulture);
            }
        }

        public static string EncryptedMemoryImage {
            get {
                return ResourceManager.GetString("EncryptedMemoryImage", resourceCulture);
            }
        }

        public static string Encryption {
            get {
                return ResourceManager.GetString("Encryption", resourceCulture);
            }
        }

        public static string EncryptionKey {
            get {
                return ResourceManager.GetString("EncryptionKey", resourceCulture);
            }
        }

        public static string EndOfInputLockTemplate {
            get {
                return ResourceManager.GetString("EndOfInputLockTemplate", resourceCulture);
            }
        }

        public static string EnterAccountNumber {
            get {
                return ResourceManager.GetString("EnterAccountNumber", resourceCulture);
            }
        }

        public static string EnterCidCode {
            get {
                return ResourceManager.GetString("EnterCidCode", resourceCulture);
            }
        }

        public static string EnterCode {
            get {
                return ResourceManager.GetString("EnterCode", resourceCulture);
            }
        }

        public static string EnterDeviceStateCode {
            get {
                return ResourceManager.GetString("EnterDeviceStateCode", resourceCulture);
            }
        }

        public static string EnterFirmwareChangeCode {
            get {
                return ResourceManager.GetString("EnterFirmwareChangeCode", resourceCulture);
            }
        }

        public static string EnterInstallerCode {
            get {
                return ResourceManager.GetString("EnterInstallerCode", resourceCulture);
            }
        }

        public static string EnterMcc {
            get {
                return ResourceManager.GetString("EnterMcc", resourceCulture);
            }
        }

        public static string EnterMnc {
            get {
                return ResourceManager.GetString("EnterMnc", resourceCulture);
            }
        }

        public static string EnterName {
            get {
                return ResourceManager.GetString("EnterName", resourceCulture);
            }
        }

        public static string EnterPassword {
            get {
                return ResourceManager.GetString("EnterPassword", resourceCulture);
            }
        }

        public static string EnterPhoneNumber {
            get {
                return ResourceManager.GetString("EnterPhoneNumber", resourceCulture);
            }
        }

        public static string EnterSerialNumber {
            get {
                return ResourceManager.GetString("EnterSerialNumber", resourceCulture);
            }
        }

        public static string EnterServiceCode {
            get {
                return ResourceManager.GetString("EnterServiceCode", resourceCulture);
            }
        }

        public static string EnterSimCardPin {
            get {
                return ResourceManager.GetString("EnterSimCardPin", resourceCulture);
            }
        }

        public static string EnterTestMessage {
            get {
                return ResourceManager.GetString("EnterTestMessage", resourceCulture);
            }
        }

        public static string EnterUserCode {
            get {
                return ResourceManager.GetString("EnterUserCode", resourceCulture);
            }
        }

        public static string EOL_NC {
            get {
                return ResourceManager.GetString("EOL_NC", resourceCulture);
            }
        }

        public static string EOL_NO {
            get {
                return ResourceManager.GetString("EOL_NO", resourceCulture);
            }
        }

        public static string Error {
            get {
                return ResourceManager.GetString("Error", resourceCulture);
            }
        }

        public static string ErrorFieldSelected {
            get {
                return ResourceManager.GetString("ErrorFieldSelected", resourceCulture);
            }
        }

        public static string Ethernet {
            get {
                return ResourceManager.GetString("Ethernet", resourceCulture);
            }
        }

        public static string EthernetAndWifi {
            get {
                return ResourceManager.GetString("EthernetAndWifi", resourceCulture);
            }
        }

        public static string Even {
            get {
                return ResourceManager.GetString("Even", resourceCulture);
            }
        }

        public static string Event {
            get {
                return ResourceManager.GetString("Event", resourceCulture);
            }
        }

        public static string EventControl {
            get {
                return ResourceManager.GetString("EventControl", resourceCulture);
            }
        }

        public static string EventMessages {
            get {
                return ResourceManager.GetString("EventMessages", resourceCulture);
            }
        }

        public static string Events {
            get {
                return ResourceManager.GetString("Events", resourceCulture);
            }
        }

        public static string EventsGroupDescription_OnOff {
            get {
                return ResourceManager.GetString("EventsGroupDescription_OnOff", resourceCulture);
            }
        }

        public static string EventsGroupDescription_OnOff_Lock_Tamper {
            get {
                return ResourceManager.GetString("EventsGroupDescription_OnOff_Lock_Tamper", resourceCulture);
            }
        }

        public static string EventsGroupDescription_OnOff_Tamper {
            get {
                return ResourceManager.GetString("EventsGroupDescription_OnOff_Tamper", resourceCulture);
            }
        }

        public static string EventsHistory {
            get {
                return ResourceManager.GetString("EventsHistory", resourceCulture);
            }
        }

        public static string EventsHistoryList {
            get {
                return ResourceManager.GetString("EventsHistoryList", resourceCulture);
            }
        }

        public static string EventsModifiers {
            get {
                return ResourceManager.GetString("EventsModifiers", resourceCulture);
            }
        }

        public static string EventsOfEmergencyEventsGroup {
            get {
                return ResourceManager.GetString("EventsOfEmergencyEventsGroup", resourceCulture);
            }
        }

        public static string EventsOfEmergencyEventsGroupDescription {
            get {
                return ResourceManager.GetString("EventsOfEmergencyEventsGroupDescription", resourceCulture);
            }
        }

        public static string EventsOfEmergencyEventsGroupDescription300W {
            get {
                return ResourceManager.GetString("EventsOfEmergencyEventsGroupDescription300W", resourceCulture);
            }
        }

        public static string EventsSavedSuccefully {
            get {
                return ResourceManager.GetString("EventsSavedSuccefully", resourceCulture);
            }
        }

        public static string EventsSentToServer {
            get {
                return ResourceManager.GetString("EventsSentToServer", resourceCulture);
            }
        }

        public static string EventsSentToUser {
            get {
                return ResourceManager.GetString("EventsSentToUser", resourceCulture);
            }
        }

        public static string EveryPeriod {
            get {
                return ResourceManager.GetString("EveryPeriod", resourceCulture);
            }
        }

        public static string ExtensionsModules {
            get {
                return ResourceManager.GetString("ExtensionsModules", resourceCulture);
            }
        }

        public static string ExternalControlPanelPowerSupplyVoltage {
            get {
                return ResourceManager.GetString("ExternalControlPanelPowerSupplyVoltage", resourceCulture);
            }
        }

        public static string ExternalWiredDetectorConnected {
            get {
                return ResourceManager.GetString("ExternalWiredDetectorConnected", resourceCulture);
            }
        }

        public static string ExtraButtons {
            get {
                return ResourceManager.GetString("ExtraButtons", resourceCulture);
            }
        }

        public static string ExtraData {
            get {
                return ResourceManager.GetString("ExtraData", resourceCulture);
            }
        }

        public static string ExtraFiltering {
            get {
                return ResourceManager.GetString("ExtraFiltering", resourceCulture);
            }
        }

        public static string Factory {
            get {
                return ResourceManager.GetString("Factory", resourceCulture);
            }
        }

        public static string FastEventMode {
            get {
                return ResourceManager.GetString("FastEventMode", resourceCulture);
            }
        }

        public static string FileDoesNotExist {
            get {
                return ResourceManager.GetString("FileDoesNotExist", resourceCulture);
            }
        }

        public static string FileFilterCMI {
            get {
                return ResourceManager.GetString("FileFilterCMI", resourceCulture);
            }
        }

        public static string FileFilterCSV {
            get {
                return ResourceManager.GetString("FileFilterCSV", resourceCulture);
            }
        }

        public static string FileFilterEFI2 {
            get {
                return ResourceManager.GetString("FileFilterEFI2", resourceCulture);
            }
        }

        public static string FileFilterEFIZ {
            get {
                return ResourceManager.GetString("FileFilterEFIZ", resourceCulture);
            }
        }

        public static string FileFilterELG {
            get {
                return ResourceManager.GetString("FileFilterELG", resourceCulture);
            }
        }
    }
}
