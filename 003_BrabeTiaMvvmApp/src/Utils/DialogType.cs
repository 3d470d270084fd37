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
        LineRoleChanging,
        // Ok and Cancel around a title and message the caller sets; Ok answers Custom.
        Ok,

        // Names the callers use for the members above.
        BTNoYes = YesNo,
        Confirmation = DiscardCurrentConfiguration,
        ConfirmationUnsaved = DiscardCurrentConfiguration,
        RemoveManyItems = RemoveItems,
        RemoveObjects = RemoveItems,
        ZoneOrDeviceRemove = RemoveItems,
        WarningMigration = ImportedConfiguration,
        BadFirmwareVersion = FirmwareIncompatibleConfiguration,
        Legacy = FirmwareUpdateIncompatible,
        ConfirmNotCloseSmartRules = RemoveConnectedSmartRules,
        SmartRulesDevicesRemove = RemoveConnectedSmartRules,
        MaybeWrongSimTypeToWrite = DualSimIncompatible,
        ConfirmChangeRoll = LineRoleChanging
    }
}
