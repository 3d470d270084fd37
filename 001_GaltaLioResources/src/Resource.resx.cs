/*
 * Serves a fixed set of interface texts as static read-only string properties of Resource, each
 * fetched by key when it is read. Every getter passes its own key literal and the shared
 * resourceCulture to ResourceManager.GetString and returns that result unchanged, with no caching,
 * formatting or fallback of its own. Both ResourceManager and resourceCulture are read at call
 * time, so a change to resourceCulture affects the next property read, and no call order is needed
 * beyond those two being usable. In every getter here the key literal equals the property name,
 * but only the literal decides which entry is read.
 */
namespace GaltaLio.Resources;


/// <summary>
///   A strongly-typed resource class, for looking up localized strings, etc.
/// </summary>
public partial class Resource
{
    /// <summary>
    /// Looks up key NoDisable again on every access; there is no backing field, so two reads can
    /// return different text if resourceCulture changed between them.
    /// </summary>
    public static string NoDisable {
        get {
            return ResourceManager.GetString("NoDisable", resourceCulture);
        }
    }

    /// <summary>
    /// Returns exactly what the lookup yields for NoFileChosen; the getter adds no default text, so
    /// whatever the lookup returns for an absent entry reaches the caller as is.
    /// </summary>
    public static string NoFileChosen {
        get {
            return ResourceManager.GetString("NoFileChosen", resourceCulture);
        }
    }

    /// <summary>
    /// Static and getter-only, so callers read it without an instance and cannot assign it;
    /// changing the wording means editing the entry named NoGsmSignal, not this getter.
    /// </summary>
    public static string NoGsmSignal {
        get {
            return ResourceManager.GetString("NoGsmSignal", resourceCulture);
        }
    }

    public static string NoInformation {
        get {
            return ResourceManager.GetString("NoInformation", resourceCulture);
        }
    }

    /// <summary>
    /// The string literal, not the property name, selects the entry: renaming this property keeps
    /// the lookup on NoMatchingFirmwareImageFound, while editing the literal points it at a
    /// different entry.
    /// </summary>
    public static string NoMatchingFirmwareImageFound {
        get {
            return ResourceManager.GetString("NoMatchingFirmwareImageFound", resourceCulture);
        }
    }

    /// <summary>
    /// Trace: reading Resource.None calls ResourceManager.GetString("None", resourceCulture) and
    /// hands back that string; here None is only key text and has nothing to do with null.
    /// </summary>
    public static string None {
        get {
            return ResourceManager.GetString("None", resourceCulture);
        }
    }

    public static string NoPorts {
        get {
            return ResourceManager.GetString("NoPorts", resourceCulture);
        }
    }

    public static string NoResults {
        get {
            return ResourceManager.GetString("NoResults", resourceCulture);
        }
    }

    public static string NoServerConfigured {
        get {
            return ResourceManager.GetString("NoServerConfigured", resourceCulture);
        }
    }

    /// <summary>
    /// The key keeps the mixed casing of the property name, ZWavemodule with a lowercase m, and is
    /// passed to the lookup exactly as written.
    /// </summary>
    public static string NoSmartHomeZWavemodule {
        get {
            return ResourceManager.GetString("NoSmartHomeZWavemodule", resourceCulture);
        }
    }

    public static string NoValidSmartDevices {
        get {
            return ResourceManager.GetString("NoValidSmartDevices", resourceCulture);
        }
    }

    /// <summary>
    /// Separate from NoViolation2 below, because each uses its own key, so the two can hold
    /// different text and editing one entry leaves the other unchanged.
    /// </summary>
    public static string NoViolation {
        get {
            return ResourceManager.GetString("NoViolation", resourceCulture);
        }
    }

    /// <summary>
    /// The trailing 2 is part of the key literal; this getter does not fall back to the NoViolation
    /// entry, so the two lookups stay independent.
    /// </summary>
    public static string NoViolation2 {
        get {
            return ResourceManager.GetString("NoViolation2", resourceCulture);
        }
    }

    public static string NoWifiSignal {
        get {
            return ResourceManager.GetString("NoWifiSignal", resourceCulture);
        }
    }

    public static string Number {
        get {
            return ResourceManager.GetString("Number", resourceCulture);
        }
    }

    /// <summary>
    /// The whole descriptive sentence is the key; lookup is by exact key text, so any edit to this
    /// literal must be matched in the resource entry.
    /// </summary>
    public static string NumberOfConnectionAttemptsBeforeSwitchingToBackupServer {
        get {
            return ResourceManager.GetString("NumberOfConnectionAttemptsBeforeSwitchingToBackupServer", resourceCulture);
        }
    }

    /// <summary>
    /// Differs from the preceding key only in Primary versus Backup, so a slip in either literal
    /// would quietly swap the two texts without any error here.
    /// </summary>
    public static string NumberOfConnectionAttemptsBeforeSwitchingToPrimaryServer {
        get {
            return ResourceManager.GetString("NumberOfConnectionAttemptsBeforeSwitchingToPrimaryServer", resourceCulture);
        }
    }

    public static string Odd {
        get {
            return ResourceManager.GetString("Odd", resourceCulture);
        }
    }

    /// <summary>
    /// Off and Off2 below are two distinct keys with independent lookups; nothing in this code
    /// keeps their texts equal or different.
    /// </summary>
    public static string Off {
        get {
            return ResourceManager.GetString("Off", resourceCulture);
        }
    }

    /// <summary>
    /// The digit belongs to the key, so Off2 is resolved on its own and never borrows the text of
    /// Off.
    /// </summary>
    public static string Off2 {
        get {
            return ResourceManager.GetString("Off2", resourceCulture);
        }
    }

    public static string Ok {
        get {
            return ResourceManager.GetString("Ok", resourceCulture);
        }
    }

    /// <summary>
    /// First of three keys On, On2 and On3, each read separately; a caller picks one by choosing
    /// the property, since this code does not relate them.
    /// </summary>
    public static string On {
        get {
            return ResourceManager.GetString("On", resourceCulture);
        }
    }

    public static string On2 {
        get {
            return ResourceManager.GetString("On2", resourceCulture);
        }
    }

    /// <summary>
    /// Third of the On variants; like the other two it makes its own lookup with resourceCulture.
    /// </summary>
    public static string On3 {
        get {
            return ResourceManager.GetString("On3", resourceCulture);
        }
    }

    public static string OneHour {
        get {
            return ResourceManager.GetString("OneHour", resourceCulture);
        }
    }

    public static string OnlyForWiredKeypad {
        get {
            return ResourceManager.GetString("OnlyForWiredKeypad", resourceCulture);
        }
    }

    public static string Open {
        get {
            return ResourceManager.GetString("Open", resourceCulture);
        }
    }

    public static string OpenDots {
        get {
            return ResourceManager.GetString("OpenDots", resourceCulture);
        }
    }

    /// <summary>
    /// Like every getter here, it makes no checks and adds no state; the text for
    /// OperationInProgress comes only from the lookup.
    /// </summary>
    public static string OperationInProgress {
        get {
            return ResourceManager.GetString("OperationInProgress", resourceCulture);
        }
    }

    public static string OperationNotRecommended {
        get {
            return ResourceManager.GetString("OperationNotRecommended", resourceCulture);
        }
    }

    public static string OperationWasCancelled {
        get {
            return ResourceManager.GetString("OperationWasCancelled", resourceCulture);
        }
    }

    public static string OrderNumber {
        get {
            return ResourceManager.GetString("OrderNumber", resourceCulture);
        }
    }

    /// <summary>
    /// Returns the template text raw: the getter does no formatting, so any placeholders in the
    /// stored text come back unfilled.
    /// </summary>
    public static string OsmCommandResultCommandErrorTemplate {
        get {
            return ResourceManager.GetString("OsmCommandResultCommandErrorTemplate", resourceCulture);
        }
    }

    /// <summary>
    /// One of five consecutive keys sharing the OsmCommandResult prefix; the prefix is just part of
    /// each literal and nothing here groups the five or maps them to values.
    /// </summary>
    public static string OsmCommandResultNotSend {
        get {
            return ResourceManager.GetString("OsmCommandResultNotSend", resourceCulture);
        }
    }

    public static string OsmCommandResultNotSendMsgTooLong {
        get {
            return ResourceManager.GetString("OsmCommandResultNotSendMsgTooLong", resourceCulture);
        }
    }

    public static string OsmCommandResultQueueFull {
        get {
            return ResourceManager.GetString("OsmCommandResultQueueFull", resourceCulture);
        }
    }

    /// <summary>
    /// Last of the OsmCommandResult keys; its lookup is as independent of the other four as theirs
    /// are of each other.
    /// </summary>
    public static string OsmCommandResultSendNoAck {
        get {
            return ResourceManager.GetString("OsmCommandResultSendNoAck", resourceCulture);
        }
    }

    public static string OsmConnectionError {
        get {
            return ResourceManager.GetString("OsmConnectionError", resourceCulture);
        }
    }

    public static string OsmDataRequired {
        get {
            return ResourceManager.GetString("OsmDataRequired", resourceCulture);
        }
    }

    public static string OsmPassword {
        get {
            return ResourceManager.GetString("OsmPassword", resourceCulture);
        }
    }

    /// <summary>
    /// The literal reads OsmPasswordRequred, matching the property name, so the lookup finds an
    /// entry only if it carries that exact spelling.
    /// </summary>
    public static string OsmPasswordRequred {
        get {
            return ResourceManager.GetString("OsmPasswordRequred", resourceCulture);
        }
    }

    public static string OsmServer {
        get {
            return ResourceManager.GetString("OsmServer", resourceCulture);
        }
    }

    public static string Other {
        get {
            return ResourceManager.GetString("Other", resourceCulture);
        }
    }

    public static string Out {
        get {
            return ResourceManager.GetString("Out", resourceCulture);
        }
    }

    /// <summary>
    /// A full-sentence key like this one is looked up as a single string, so the lookup treats it
    /// no differently from a short key such as Out above.
    /// </summary>
    public static string OutOfRangeValueProperSet {
        get {
            return ResourceManager.GetString("OutOfRangeValueProperSet", resourceCulture);
        }
    }

    public static string Output {
        get {
            return ResourceManager.GetString("Output", resourceCulture);
        }
    }

    /// <summary>
    /// Template text returned as stored; filling in a name or number is left to whoever reads it,
    /// since this getter passes nothing to the text.
    /// </summary>
    public static string OutputDefaultNameTemplate {
        get {
            return ResourceManager.GetString("OutputDefaultNameTemplate", resourceCulture);
        }
    }

    public static string OutputNumber {
        get {
            return ResourceManager.GetString("OutputNumber", resourceCulture);
        }
    }

    public static string OutputReactionTime {
        get {
            return ResourceManager.GetString("OutputReactionTime", resourceCulture);
        }
    }

    public static string Outputs {
        get {
            return ResourceManager.GetString("Outputs", resourceCulture);
        }
    }

    public static string OutputsEventsGroup {
        get {
            return ResourceManager.GetString("OutputsEventsGroup", resourceCulture);
        }
    }

    /// <summary>
    /// OutputsEventsGroupDescription and OutputsTransmitterEventsGroupDescription below share a
    /// prefix but are whole, separate keys, so neither lookup can return the other's text.
    /// </summary>
    public static string OutputsEventsGroupDescription {
        get {
            return ResourceManager.GetString("OutputsEventsGroupDescription", resourceCulture);
        }
    }

    public static string OutputsTransmitterEventsGroupDescription {
        get {
            return ResourceManager.GetString("OutputsTransmitterEventsGroupDescription", resourceCulture);
        }
    }

    public static string OutputZone {
        get {
            return ResourceManager.GetString("OutputZone", resourceCulture);
        }
    }

    public static string Pair {
        get {
            return ResourceManager.GetString("Pair", resourceCulture);
        }
    }

    public static string PairDevice {
        get {
            return ResourceManager.GetString("PairDevice", resourceCulture);
        }
    }

    public static string PairingDevices {
        get {
            return ResourceManager.GetString("PairingDevices", resourceCulture);
        }
    }

    public static string Parameters {
        get {
            return ResourceManager.GetString("Parameters", resourceCulture);
        }
    }

    public static string Parity {
        get {
            return ResourceManager.GetString("Parity", resourceCulture);
        }
    }

    /// <summary>
    /// The key starts with Parted, the same as the property name, and the getter passes that
    /// spelling through unchanged.
    /// </summary>
    public static string PartedSaveNotAvailable {
        get {
            return ResourceManager.GetString("PartedSaveNotAvailable", resourceCulture);
        }
    }

    public static string Partition {
        get {
            return ResourceManager.GetString("Partition", resourceCulture);
        }
    }

    public static string PartitionAccounts {
        get {
            return ResourceManager.GetString("PartitionAccounts", resourceCulture);
        }
    }

    public static string PartitionArmAway {
        get {
            return ResourceManager.GetString("PartitionArmAway", resourceCulture);
        }
    }

    /// <summary>
    /// Another raw template; compare OutputDefaultNameTemplate and ProfileDefaultNameTemplate,
    /// which are read the same way but from their own keys.
    /// </summary>
    public static string PartitionDefaultNameTemplate {
        get {
            return ResourceManager.GetString("PartitionDefaultNameTemplate", resourceCulture);
        }
    }

    public static string PartitionDisarmed {
        get {
            return ResourceManager.GetString("PartitionDisarmed", resourceCulture);
        }
    }

    public static string PartitionEventsGroup {
        get {
            return ResourceManager.GetString("PartitionEventsGroup", resourceCulture);
        }
    }

    public static string PartitionEventsGroupDescription {
        get {
            return ResourceManager.GetString("PartitionEventsGroupDescription", resourceCulture);
        }
    }

    public static string PartitionNumber {
        get {
            return ResourceManager.GetString("PartitionNumber", resourceCulture);
        }
    }

    public static string Partitions {
        get {
            return ResourceManager.GetString("Partitions", resourceCulture);
        }
    }

    /// <summary>
    /// PartitionSleepNight and PartitionStayDay below are separate entries; nothing here ties
    /// either one to PartitionArmAway or PartitionDisarmed.
    /// </summary>
    public static string PartitionSleepNight {
        get {
            return ResourceManager.GetString("PartitionSleepNight", resourceCulture);
        }
    }

    public static string PartitionStayDay {
        get {
            return ResourceManager.GetString("PartitionStayDay", resourceCulture);
        }
    }

    public static string Password {
        get {
            return ResourceManager.GetString("Password", resourceCulture);
        }
    }

    public static string Perimeter {
        get {
            return ResourceManager.GetString("Perimeter", resourceCulture);
        }
    }

    public static string PerimeterExit {
        get {
            return ResourceManager.GetString("PerimeterExit", resourceCulture);
        }
    }

    public static string Period {
        get {
            return ResourceManager.GetString("Period", resourceCulture);
        }
    }

    public static string Permissions {
        get {
            return ResourceManager.GetString("Permissions", resourceCulture);
        }
    }

    public static string PhoneLine {
        get {
            return ResourceManager.GetString("PhoneLine", resourceCulture);
        }
    }

    /// <summary>
    /// Paired with PhoneLineWithoutPstnEventsGroupDescription below; the two keys are read on their
    /// own and may differ freely.
    /// </summary>
    public static string PhoneLineEventsGroupDescription {
        get {
            return ResourceManager.GetString("PhoneLineEventsGroupDescription", resourceCulture);
        }
    }

    public static string PhoneLineSettings {
        get {
            return ResourceManager.GetString("PhoneLineSettings", resourceCulture);
        }
    }

    public static string PhoneLineWithoutPstnEventsGroupDescription {
        get {
            return ResourceManager.GetString("PhoneLineWithoutPstnEventsGroupDescription", resourceCulture);
        }
    }

    public static string PhoneNumber {
        get {
            return ResourceManager.GetString("PhoneNumber", resourceCulture);
        }
    }

    public static string PhotoServer {
        get {
            return ResourceManager.GetString("PhotoServer", resourceCulture);
        }
    }

    /// <summary>
    /// The key is spelled PiecesSufix, matching the property name; the lookup uses this literal as
    /// written.
    /// </summary>
    public static string PiecesSufix {
        get {
            return ResourceManager.GetString("PiecesSufix", resourceCulture);
        }
    }

    public static string PleaseWait {
        get {
            return ResourceManager.GetString("PleaseWait", resourceCulture);
        }
    }

    public static string Port {
        get {
            return ResourceManager.GetString("Port", resourceCulture);
        }
    }

    public static string PortConnectionFailed {
        get {
            return ResourceManager.GetString("PortConnectionFailed", resourceCulture);
        }
    }

    /// <summary>
    /// Hint texts such as this one and ServerAddressHint are plain strings to this code; the getter
    /// does not check or enforce the port number it describes.
    /// </summary>
    public static string PortNumberHint {
        get {
            return ResourceManager.GetString("PortNumberHint", resourceCulture);
        }
    }

    public static string PortSettings {
        get {
            return ResourceManager.GetString("PortSettings", resourceCulture);
        }
    }

    public static string PowerConsumption {
        get {
            return ResourceManager.GetString("PowerConsumption", resourceCulture);
        }
    }

    public static string PoweredBy {
        get {
            return ResourceManager.GetString("PoweredBy", resourceCulture);
        }
    }

    public static string PowerSupplyAndCommunicationStability {
        get {
            return ResourceManager.GetString("PowerSupplyAndCommunicationStability", resourceCulture);
        }
    }

    public static string PowerSupplyFault {
        get {
            return ResourceManager.GetString("PowerSupplyFault", resourceCulture);
        }
    }

    public static string PowerSupplyVoltage {
        get {
            return ResourceManager.GetString("PowerSupplyVoltage", resourceCulture);
        }
    }

    public static string PremisesArming {
        get {
            return ResourceManager.GetString("PremisesArming", resourceCulture);
        }
    }

    public static string PreventArmingUsingWiredKeypadWhenInputsAreAlarmingOrSabotaged {
        get {
            return ResourceManager.GetString("PreventArmingUsingWiredKeypadWhenInputsAreAlarmingOrSabotaged", resourceCulture);
        }
    }

    public static string Primary {
        get {
            return ResourceManager.GetString("Primary", resourceCulture);
        }
    }

    public static string PrimaryServer {
        get {
            return ResourceManager.GetString("PrimaryServer", resourceCulture);
        }
    }

    /// <summary>
    /// Template returned unformatted; it differs from the PrimaryServer key just above, which is a
    /// separate entry with its own text.
    /// </summary>
    public static string PrimaryServerTemplate {
        get {
            return ResourceManager.GetString("PrimaryServerTemplate", resourceCulture);
        }
    }

    /// <summary>
    /// First of a run of ProblemWith keys; each getter fetches only its own entry and none of them
    /// raises or records an error.
    /// </summary>
    public static string ProblemWithDownloadingUpdate {
        get {
            return ResourceManager.GetString("ProblemWithDownloadingUpdate", resourceCulture);
        }
    }

    public static string ProblemWithFirmwareUpdate {
        get {
            return ResourceManager.GetString("ProblemWithFirmwareUpdate", resourceCulture);
        }
    }

    public static string ProblemWithReadingConfiguration {
        get {
            return ResourceManager.GetString("ProblemWithReadingConfiguration", resourceCulture);
        }
    }

    public static string ProblemWithReadingEventsHistory {
        get {
            return ResourceManager.GetString("ProblemWithReadingEventsHistory", resourceCulture);
        }
    }

    public static string ProblemWithRestoringDefaults {
        get {
            return ResourceManager.GetString("ProblemWithRestoringDefaults", resourceCulture);
        }
    }

    public static string ProblemWithSerialNumber {
        get {
            return ResourceManager.GetString("ProblemWithSerialNumber", resourceCulture);
        }
    }

    /// <summary>
    /// The literal is ProblemWithStaringMonitoringCenter, the same as the property name, so the
    /// entry must carry that exact key for the lookup to match.
    /// </summary>
    public static string ProblemWithStaringMonitoringCenter {
        get {
            return ResourceManager.GetString("ProblemWithStaringMonitoringCenter", resourceCulture);
        }
    }

    public static string ProblemWithWritingConfiguration {
        get {
            return ResourceManager.GetString("ProblemWithWritingConfiguration", resourceCulture);
        }
    }

    public static string ProductID {
        get {
            return ResourceManager.GetString("ProductID", resourceCulture);
        }
    }

    public static string ProductTypeID {
        get {
            return ResourceManager.GetString("ProductTypeID", resourceCulture);
        }
    }

    public static string Profile {
        get {
            return ResourceManager.GetString("Profile", resourceCulture);
        }
    }

    /// <summary>
    /// Raw template like the other DefaultNameTemplate keys; the getter supplies no profile name or
    /// number.
    /// </summary>
    public static string ProfileDefaultNameTemplate {
        get {
            return ResourceManager.GetString("ProfileDefaultNameTemplate", resourceCulture);
        }
    }

    public static string Profiles {
        get {
            return ResourceManager.GetString("Profiles", resourceCulture);
        }
    }

    public static string ProfileSettings {
        get {
            return ResourceManager.GetString("ProfileSettings", resourceCulture);
        }
    }

    /// <summary>
    /// Differs from ProfileUsedInTheCellularNetworkChannel below only by the plural s; both entries
    /// exist side by side and are fetched separately.
    /// </summary>
    public static string ProfilesUsedInTheCellularNetworkChannel {
        get {
            return ResourceManager.GetString("ProfilesUsedInTheCellularNetworkChannel", resourceCulture);
        }
    }

    /// <summary>
    /// Plural counterpart of ProfileUsedInTheSmsModeChannel; picking the singular or plural text is
    /// up to the caller, since this code does not choose.
    /// </summary>
    public static string ProfilesUsedInTheSmsModeChannel {
        get {
            return ResourceManager.GetString("ProfilesUsedInTheSmsModeChannel", resourceCulture);
        }
    }

    public static string ProfileUsedInTheCellularNetworkChannel {
        get {
            return ResourceManager.GetString("ProfileUsedInTheCellularNetworkChannel", resourceCulture);
        }
    }

    public static string ProfileUsedInTheSmsModeChannel {
        get {
            return ResourceManager.GetString("ProfileUsedInTheSmsModeChannel", resourceCulture);
        }
    }

    public static string Protocol {
        get {
            return ResourceManager.GetString("Protocol", resourceCulture);
        }
    }

    public static string ReactToEvents {
        get {
            return ResourceManager.GetString("ReactToEvents", resourceCulture);
        }
    }

    public static string Read {
        get {
            return ResourceManager.GetString("Read", resourceCulture);
        }
    }

    public static string ReadAdvanced {
        get {
            return ResourceManager.GetString("ReadAdvanced", resourceCulture);
        }
    }

    public static string ReadConfiguration {
        get {
            return ResourceManager.GetString("ReadConfiguration", resourceCulture);
        }
    }

    public static string ReadDevice {
        get {
            return ResourceManager.GetString("ReadDevice", resourceCulture);
        }
    }

    /// <summary>
    /// ReadingConfiguration and ReadConfiguration above are separate keys, so changing one text
    /// does not change the other.
    /// </summary>
    public static string ReadingConfiguration {
        get {
            return ResourceManager.GetString("ReadingConfiguration", resourceCulture);
        }
    }

    public static string ReadingSmartDeviceParameters {
        get {
            return ResourceManager.GetString("ReadingSmartDeviceParameters", resourceCulture);
        }
    }

    public static string ReadingSmartHomeConfiguration {
        get {
            return ResourceManager.GetString("ReadingSmartHomeConfiguration", resourceCulture);
        }
    }

    public static string Recipient {
        get {
            return ResourceManager.GetString("Recipient", resourceCulture);
        }
    }

    public static string ReferencesRemoved {
        get {
            return ResourceManager.GetString("ReferencesRemoved", resourceCulture);
        }
    }

    public static string Refresh {
        get {
            return ResourceManager.GetString("Refresh", resourceCulture);
        }
    }

    public static string RefreshPorts {
        get {
            return ResourceManager.GetString("RefreshPorts", resourceCulture);
        }
    }

    public static string RegionalSettings {
        get {
            return ResourceManager.GetString("RegionalSettings", resourceCulture);
        }
    }

    public static string Register {
        get {
            return ResourceManager.GetString("Register", resourceCulture);
        }
    }

    public static string RegularUser {
        get {
            return ResourceManager.GetString("RegularUser", resourceCulture);
        }
    }

    /// <summary>
    /// The literal RemindMeLeter matches the property name letter for letter, and the lookup uses
    /// it unchanged.
    /// </summary>
    public static string RemindMeLeter {
        get {
            return ResourceManager.GetString("RemindMeLeter", resourceCulture);
        }
    }

    public static string Remote {
        get {
            return ResourceManager.GetString("Remote", resourceCulture);
        }
    }

    public static string RemoteController {
        get {
            return ResourceManager.GetString("RemoteController", resourceCulture);
        }
    }

    public static string RemoteControllers {
        get {
            return ResourceManager.GetString("RemoteControllers", resourceCulture);
        }
    }

    /// <summary>
    /// The trailing 2 makes this a separate key from RemoteControllers; this getter never falls
    /// back to that entry.
    /// </summary>
    public static string RemoteControllers2 {
        get {
            return ResourceManager.GetString("RemoteControllers2", resourceCulture);
        }
    }

    public static string RemoteControllerWithFiveButtons {
        get {
            return ResourceManager.GetString("RemoteControllerWithFiveButtons", resourceCulture);
        }
    }

    /// <summary>
    /// The key RemoteControllerWithFoursButtons is passed as written; it sits beside the two-button
    /// and five-button keys as a separate entry.
    /// </summary>
    public static string RemoteControllerWithFoursButtons {
        get {
            return ResourceManager.GetString("RemoteControllerWithFoursButtons", resourceCulture);
        }
    }

    public static string RemoteControllerWithTwoButtons {
        get {
            return ResourceManager.GetString("RemoteControllerWithTwoButtons", resourceCulture);
        }
    }

    public static string RemotelyControlled {
        get {
            return ResourceManager.GetString("RemotelyControlled", resourceCulture);
        }
    }

    public static string RemotelyControlledOutputsCannotBeRemoved {
        get {
            return ResourceManager.GetString("RemotelyControlledOutputsCannotBeRemoved", resourceCulture);
        }
    }

    public static string RemotesSmarts {
        get {
            return ResourceManager.GetString("RemotesSmarts", resourceCulture);
        }
    }

    /// <summary>
    /// The first of four RemovalConfirmation keys; each of the four getters reads its own entry and
    /// none of them asks for confirmation.
    /// </summary>
    public static string RemovalConfirmation {
        get {
            return ResourceManager.GetString("RemovalConfirmation", resourceCulture);
        }
    }

    public static string RemovalConfirmationForRulesBelongToInput {
        get {
            return ResourceManager.GetString("RemovalConfirmationForRulesBelongToInput", resourceCulture);
        }
    }

    public static string RemovalConfirmationForRulesBelongToPartition {
        get {
            return ResourceManager.GetString("RemovalConfirmationForRulesBelongToPartition", resourceCulture);
        }
    }

    /// <summary>
    /// Singular variant of RemovalConfirmation; choosing it for a single item is up to the caller,
    /// since this getter only returns text.
    /// </summary>
    public static string RemovalConfirmationSingle {
        get {
            return ResourceManager.GetString("RemovalConfirmationSingle", resourceCulture);
        }
    }

    public static string Remove {
        get {
            return ResourceManager.GetString("Remove", resourceCulture);
        }
    }

    public static string RemoveDevices {
        get {
            return ResourceManager.GetString("RemoveDevices", resourceCulture);
        }
    }

    public static string RemoveElementsConfirmation {
        get {
            return ResourceManager.GetString("RemoveElementsConfirmation", resourceCulture);
        }
    }

    public static string RemoveUnsentSmsMessagesOnPartitionDisarming {
        get {
            return ResourceManager.GetString("RemoveUnsentSmsMessagesOnPartitionDisarming", resourceCulture);
        }
    }

    public static string RepeatEvery {
        get {
            return ResourceManager.GetString("RepeatEvery", resourceCulture);
        }
    }

    public static string RepeatNotification {
        get {
            return ResourceManager.GetString("RepeatNotification", resourceCulture);
        }
    }

    public static string ReportAnIssue {
        get {
            return ResourceManager.GetString("ReportAnIssue", resourceCulture);
        }
    }

    public static string ReportDcPowerFailureLongerThan {
        get {
            return ResourceManager.GetString("ReportDcPowerFailureLongerThan", resourceCulture);
        }
    }

    public static string ReportGPRS {
        get {
            return ResourceManager.GetString("ReportGPRS", resourceCulture);
        }
    }

    /// <summary>
    /// The key keeps the lowercase f of Reportingformat and is passed with that exact casing.
    /// </summary>
    public static string Reportingformat {
        get {
            return ResourceManager.GetString("Reportingformat", resourceCulture);
        }
    }

    public static string ReportOffHookTimeLongerThan {
        get {
            return ResourceManager.GetString("ReportOffHookTimeLongerThan", resourceCulture);
        }
    }

    public static string ReportPowerFailureLongerThan {
        get {
            return ResourceManager.GetString("ReportPowerFailureLongerThan", resourceCulture);
        }
    }

    public static string ReportWhenIntervalsBetweenDialledDigits {
        get {
            return ResourceManager.GetString("ReportWhenIntervalsBetweenDialledDigits", resourceCulture);
        }
    }

    public static string RequestArmingConfirmationInCaseOfFailure {
        get {
            return ResourceManager.GetString("RequestArmingConfirmationInCaseOfFailure", resourceCulture);
        }
    }

    public static string RequireDoubleArmingInTheEventOfZoneOrSystemFailure {
        get {
            return ResourceManager.GetString("RequireDoubleArmingInTheEventOfZoneOrSystemFailure", resourceCulture);
        }
    }

    public static string RequiredParameters {
        get {
            return ResourceManager.GetString("RequiredParameters", resourceCulture);
        }
    }

    public static string ResetSmartModule {
        get {
            return ResourceManager.GetString("ResetSmartModule", resourceCulture);
        }
    }

    public static string ResponseType {
        get {
            return ResourceManager.GetString("ResponseType", resourceCulture);
        }
    }

    /// <summary>
    /// Template text returned unfilled; the ResponseType entry above is a separate key and is not
    /// combined with this one here.
    /// </summary>
    public static string ResponseTypeDelayedTemplate {
        get {
            return ResourceManager.GetString("ResponseTypeDelayedTemplate", resourceCulture);
        }
    }

    public static string ResponseTypeOutput {
        get {
            return ResourceManager.GetString("ResponseTypeOutput", resourceCulture);
        }
    }

    public static string ResponseTypeZone {
        get {
            return ResourceManager.GetString("ResponseTypeZone", resourceCulture);
        }
    }

    public static string Restart {
        get {
            return ResourceManager.GetString("Restart", resourceCulture);
        }
    }

    /// <summary>
    /// Raw confirmation template; the getter fills in nothing, so any placeholders are still in the
    /// text it returns.
    /// </summary>
    public static string RestoreDefaultsConfirmationTemplate {
        get {
            return ResourceManager.GetString("RestoreDefaultsConfirmationTemplate", resourceCulture);
        }
    }

    public static string RestoreDefaultsOsmServerConnectionNotSupported {
        get {
            return ResourceManager.GetString("RestoreDefaultsOsmServerConnectionNotSupported", resourceCulture);
        }
    }

    public static string RestoringDefaults {
        get {
            return ResourceManager.GetString("RestoringDefaults", resourceCulture);
        }
    }

    public static string RetransmitTestMessageToTheServer {
        get {
            return ResourceManager.GetString("RetransmitTestMessageToTheServer", resourceCulture);
        }
    }

    public static string Retry {
        get {
            return ResourceManager.GetString("Retry", resourceCulture);
        }
    }

    /// <summary>
    /// The digits are simply part of the key literal, and RF433 and RF868 below are two independent
    /// lookups.
    /// </summary>
    public static string RF433 {
        get {
            return ResourceManager.GetString("RF433", resourceCulture);
        }
    }

    public static string RF868 {
        get {
            return ResourceManager.GetString("RF868", resourceCulture);
        }
    }

    public static string Role {
        get {
            return ResourceManager.GetString("Role", resourceCulture);
        }
    }

    /// <summary>
    /// Rs232, Rts and RtsCts are read exactly as spelled, and their casing in each literal must
    /// match the entries.
    /// </summary>
    public static string Rs232 {
        get {
            return ResourceManager.GetString("Rs232", resourceCulture);
        }
    }

    public static string Rts {
        get {
            return ResourceManager.GetString("Rts", resourceCulture);
        }
    }

    public static string RtsCts {
        get {
            return ResourceManager.GetString("RtsCts", resourceCulture);
        }
    }

    public static string Rule {
        get {
            return ResourceManager.GetString("Rule", resourceCulture);
        }
    }

    public static string Rules {
        get {
            return ResourceManager.GetString("Rules", resourceCulture);
        }
    }

    /// <summary>
    /// Template returned as stored, unlike RuleSceneDevicesNotFound below, which is a separate
    /// entry fetched the same way.
    /// </summary>
    public static string RuleSceneDevicesMissingTemplate {
        get {
            return ResourceManager.GetString("RuleSceneDevicesMissingTemplate", resourceCulture);
        }
    }

    public static string RuleSceneDevicesNotFound {
        get {
            return ResourceManager.GetString("RuleSceneDevicesNotFound", resourceCulture);
        }
    }

    /// <summary>
    /// Another raw template; the count or names it refers to are not supplied by this getter.
    /// </summary>
    public static string RulesRemovedTemplate {
        get {
            return ResourceManager.GetString("RulesRemovedTemplate", resourceCulture);
        }
    }

    public static string Run {
        get {
            return ResourceManager.GetString("Run", resourceCulture);
        }
    }

    public static string RunningSmartHomeScene {
        get {
            return ResourceManager.GetString("RunningSmartHomeScene", resourceCulture);
        }
    }

    /// <summary>
    /// SaturdayDescription and SaturdayShortcut below are two keys with two independent lookups,
    /// and nothing here keeps one in line with the other.
    /// </summary>
    public static string SaturdayDescription {
        get {
            return ResourceManager.GetString("SaturdayDescription", resourceCulture);
        }
    }

    public static string SaturdayShortcut {
        get {
            return ResourceManager.GetString("SaturdayShortcut", resourceCulture);
        }
    }

    public static string Save {
        get {
            return ResourceManager.GetString("Save", resourceCulture);
        }
    }

    public static string SaveAdvanced {
        get {
            return ResourceManager.GetString("SaveAdvanced", resourceCulture);
        }
    }

    public static string SaveAsDots {
        get {
            return ResourceManager.GetString("SaveAsDots", resourceCulture);
        }
    }

    public static string SaveAsType {
        get {
            return ResourceManager.GetString("SaveAsType", resourceCulture);
        }
    }

    public static string SaveCurrentConfigurationHeader {
        get {
            return ResourceManager.GetString("SaveCurrentConfigurationHeader", resourceCulture);
        }
    }

    public static string SaveToFile {
        get {
            return ResourceManager.GetString("SaveToFile", resourceCulture);
        }
    }

    public static string SavingConfigurationFailed {
        get {
            return ResourceManager.GetString("SavingConfigurationFailed", resourceCulture);
        }
    }

    public static string SavingEventsFailed {
        get {
            return ResourceManager.GetString("SavingEventsFailed", resourceCulture);
        }
    }

    public static string Scan {
        get {
            return ResourceManager.GetString("Scan", resourceCulture);
        }
    }

    public static string Scene {
        get {
            return ResourceManager.GetString("Scene", resourceCulture);
        }
    }

    public static string SceneRunSuccess {
        get {
            return ResourceManager.GetString("SceneRunSuccess", resourceCulture);
        }
    }

    public static string Scenes {
        get {
            return ResourceManager.GetString("Scenes", resourceCulture);
        }
    }

    public static string Search {
        get {
            return ResourceManager.GetString("Search", resourceCulture);
        }
    }

    public static string SearchResults {
        get {
            return ResourceManager.GetString("SearchResults", resourceCulture);
        }
    }

    /// <summary>
    /// First of a run of SEC_ keys; the underscores and digits are part of each literal, and the
    /// getters are ordered as text (SEC_10 before SEC_2), an order that only decides where they sit
    /// in the source.
    /// </summary>
    public static string SEC_1 {
        get {
            return ResourceManager.GetString("SEC_1", resourceCulture);
        }
    }

    /// <summary>
    /// A separate key from SEC_1 despite the shared start; the lookup matches whole keys, so this
    /// entry is never returned for SEC_1 or the other way round.
    /// </summary>
    public static string SEC_1_MS_500 {
        get {
            return ResourceManager.GetString("SEC_1_MS_500", resourceCulture);
        }
    }

    public static string SEC_10 {
        get {
            return ResourceManager.GetString("SEC_10", resourceCulture);
        }
    }

    public static string SEC_15 {
        get {
            return ResourceManager.GetString("SEC_15", resourceCulture);
        }
    }

    public static string SEC_2 {
        get {
            return ResourceManager.GetString("SEC_2", resourceCulture);
        }
    }

    public static string SEC_20 {
        get {
            return ResourceManager.GetString("SEC_20", resourceCulture);
        }
    }

    public static string SEC_3 {
        get {
            return ResourceManager.GetString("SEC_3", resourceCulture);
        }
    }

    public static string SEC_30 {
        get {
            return ResourceManager.GetString("SEC_30", resourceCulture);
        }
    }

    public static string SEC_45 {
        get {
            return ResourceManager.GetString("SEC_45", resourceCulture);
        }
    }

    public static string SEC_5 {
        get {
            return ResourceManager.GetString("SEC_5", resourceCulture);
        }
    }

    /// <summary>
    /// Last SEC_ key; like the rest it returns stored text and does no arithmetic on the number in
    /// its name.
    /// </summary>
    public static string SEC_7 {
        get {
            return ResourceManager.GetString("SEC_7", resourceCulture);
        }
    }

    public static string Second {
        get {
            return ResourceManager.GetString("Second", resourceCulture);
        }
    }

    /// <summary>
    /// SecondNumber is a key of its own, apart from Second above; the two are looked up separately.
    /// </summary>
    public static string SecondNumber {
        get {
            return ResourceManager.GetString("SecondNumber", resourceCulture);
        }
    }

    /// <summary>
    /// The getter returns fixed text only and does not measure or insert any elapsed time.
    /// </summary>
    public static string SecondsFromLastUpdate {
        get {
            return ResourceManager.GetString("SecondsFromLastUpdate", resourceCulture);
        }
    }

    public static string Security {
        get {
            return ResourceManager.GetString("Security", resourceCulture);
        }
    }

    public static string SelectAll {
        get {
            return ResourceManager.GetString("SelectAll", resourceCulture);
        }
    }

    public static string Selected {
        get {
            return ResourceManager.GetString("Selected", resourceCulture);
        }
    }

    public static string SelectedEvents {
        get {
            return ResourceManager.GetString("SelectedEvents", resourceCulture);
        }
    }

    public static string Send {
        get {
            return ResourceManager.GetString("Send", resourceCulture);
        }
    }

    public static string Sender {
        get {
            return ResourceManager.GetString("Sender", resourceCulture);
        }
    }

    public static string SendSystemEventsToAllAccounts {
        get {
            return ResourceManager.GetString("SendSystemEventsToAllAccounts", resourceCulture);
        }
    }

    public static string SendWithEvents {
        get {
            return ResourceManager.GetString("SendWithEvents", resourceCulture);
        }
    }

    public static string SendWithEveryTest {
        get {
            return ResourceManager.GetString("SendWithEveryTest", resourceCulture);
        }
    }

    public static string Sensitivity {
        get {
            return ResourceManager.GetString("Sensitivity", resourceCulture);
        }
    }

    public static string SerialNumber {
        get {
            return ResourceManager.GetString("SerialNumber", resourceCulture);
        }
    }

    /// <summary>
    /// Template text returned raw; the getter neither checks nor inserts any serial number length.
    /// </summary>
    public static string SerialNumberLengthTemplate {
        get {
            return ResourceManager.GetString("SerialNumberLengthTemplate", resourceCulture);
        }
    }

    public static string SerialPortSettings {
        get {
            return ResourceManager.GetString("SerialPortSettings", resourceCulture);
        }
    }

    public static string Server {
        get {
            return ResourceManager.GetString("Server", resourceCulture);
        }
    }

    public static string ServerAddressHint {
        get {
            return ResourceManager.GetString("ServerAddressHint", resourceCulture);
        }
    }

    public static string Servers {
        get {
            return ResourceManager.GetString("Servers", resourceCulture);
        }
    }

    /// <summary>
    /// Raw template, separate from Server and Servers above, which are plain keys looked up the
    /// same way.
    /// </summary>
    public static string ServerTemplate {
        get {
            return ResourceManager.GetString("ServerTemplate", resourceCulture);
        }
    }

    public static string Service {
        get {
            return ResourceManager.GetString("Service", resourceCulture);
        }
    }

    public static string ServiceCode {
        get {
            return ResourceManager.GetString("ServiceCode", resourceCulture);
        }
    }

    /// <summary>
    /// ServiceCodeRequired and ServiceCode above are independent entries; this getter does not
    /// check whether a code was given.
    /// </summary>
    public static string ServiceCodeRequired {
        get {
            return ResourceManager.GetString("ServiceCodeRequired", resourceCulture);
        }
    }

    /// <summary>
    /// Like every other getter in Resource, it passes its key and resourceCulture straight to
    /// ResourceManager.GetString and returns the result unchanged.
    /// </summary>
    public static string ServiceOrInstallerCode {
        get {
            return ResourceManager.GetString("ServiceOrInstallerCode", resourceCulture);
        }
    }
}
