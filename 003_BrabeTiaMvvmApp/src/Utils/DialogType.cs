namespace BrabeTia.MvvmApp.Utils
{
    public enum DialogType
    {
        /// <summary>
        /// Only YesNo is pinned to 0, and the other values count up from it.
        /// </summary>
        YesNo = 0,
        DiscardCurrentConfiguration,
        RemoveItems,
        ImportedConfiguration,
        StopEventsListening,
        FirmwareIncompatibleConfiguration,
        FirmwareUpdateIncompatible,
        RemoveConnectedSmartRules,
        DualSimIncompatible,
        LineRoleChanging
    }
}
