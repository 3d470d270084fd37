using System;
using BrabeTia.MvvmApp.Models.ListModels;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes.CustomParams;
using GaltaLio.Utils;

namespace VALNOTEC.Config.Two.Core.Utils
{
    /// <summary>
    /// Assistant for handling of watchdog settings
    /// </summary>
    public static class WatchdogAssistant
    {
        /// <summary>
        /// Apply watchdog settings onto the controls.
        /// </summary>
        /// <param name="watchdogActiveControl">Checkable list control for "active" setting</param>
        /// <param name="watchdogTimeoutControl">Combo box control for timeout setting</param>
        /// <param name="watchdogResetDeviceControl">Checkable list control for "device reset" setting</param>
        /// <param name="watchdogSettings">Requested watchdog settings</param>
        public static void SetWatchdogControls<TTimeoutParam, TOptionsParam>(CheckableListItemModel watchdogActiveControl, ComboBoxTimeItemModel watchdogTimeoutControl, CheckableListItemModel watchdogResetDeviceControl,
            WatchdogSettingsParam<TTimeoutParam, TOptionsParam> watchdogSettings)
            where TTimeoutParam : DwordParam
            where TOptionsParam : WatchdogOptionsParam
        {
            // temporarily disable action property
            var stateAction = watchdogTimeoutControl.ChangeStateAction;
            // Detaching the handler keeps the programmatic timeout load below from firing the
            // control's change action as if the user had picked a value; it is restored at the
            // end, so an exception in between would leave it detached.
            watchdogTimeoutControl.ChangeStateAction = null;

            // read timeout value
            uint timeoutTenMili = watchdogSettings.Timeout.Value;

            // watchdog is "active" if timeout value is NOT zero
            watchdogActiveControl.Checked = timeoutTenMili != 0;

            // if timeout value is zero, set a default value related to an specific watchdog type
            if (timeoutTenMili == 0)
                timeoutTenMili = watchdogSettings.DefaultTimeout;

            // update timeout UI value
            watchdogTimeoutControl.LoadValueFrom(Converters.TenMilisecondsToMinutes(timeoutTenMili), true);

            // read "device reset" option value
            watchdogResetDeviceControl.Checked = watchdogSettings.Options.IsDeviceReset;

            // reactivate action property
            watchdogTimeoutControl.ChangeStateAction = stateAction;
        }

        /// <summary>
        /// Build watchdog settings based on user selections from controls.
        /// </summary>
        /// <param name="watchdogActiveControl">Checkable list control for "active" setting</param>
        /// <param name="watchdogTimeoutControl">Combo box control for timeout setting</param>
        /// <param name="watchdogResetDeviceControl">Checkable list control for "device reset" setting</param>
        /// <returns>User watchdog settings</returns>
        public static WatchdogSettingsParam<TTimeoutParam, TOptionsParam> GetWatchdogParams<TWatchdogSettingsParam, TTimeoutParam, TOptionsParam>(WatchdogType watchdogType, CheckableListItemModel watchdogActiveControl,
            ComboBoxTimeItemModel watchdogTimeoutControl, CheckableListItemModel watchdogResetDeviceControl)
            where TWatchdogSettingsParam : WatchdogSettingsParam<TTimeoutParam, TOptionsParam>
            where TTimeoutParam : DwordParam
            where TOptionsParam : WatchdogOptionsParam
        {
            // The settings type must have a public constructor taking a WatchdogType, or
            // CreateInstance throws at runtime; the generic constraints cannot enforce this.
            TWatchdogSettingsParam watchdogSettings = (TWatchdogSettingsParam)Activator.CreateInstance(typeof(TWatchdogSettingsParam), watchdogType);
            // Read before the active check, so a missing selection throws even when the watchdog
            // is unchecked.
            double watchdogTimeoutValue = watchdogTimeoutControl.SelectedValueInCustomValueType.Value;

            // watchdog "Timeout" setting: convert minutes read from UI to ten miliseconds.
            // Restriction, if watchdog is "not checked" by user, timeout value must be 0
            uint timeoutTenMili = (uint)(watchdogActiveControl.Checked ? Converters.MinutesToTenMiliseconds(watchdogTimeoutValue) : 0);
            // A zero timeout is how the device encodes "watchdog off", so the unchecked case must
            // store exactly 0 rather than the selected minutes.
            watchdogSettings.Timeout.Value = timeoutTenMili;

            // watchdog "Options"
            watchdogSettings.Options.IsSubmoduleReset = !watchdogResetDeviceControl.CheckedObservable;
            // Device reset and submodule reset are always written as opposites, so exactly one of
            // the two flags is set.
            watchdogSettings.Options.IsDeviceReset = watchdogResetDeviceControl.CheckedObservable;

            return watchdogSettings;
        }

        /// <summary>
        /// Same as GetWatchdogParams, but the settings type is built with the given options, so its
        /// constructor must accept a WatchdogType and a WatchdogOptionsParam.
        /// </summary>
        public static WatchdogSettingsParam<TTimeoutParam, TOptionsParam> SetWatchdogParams<TWatchdogSettingsParam, TTimeoutParam, TOptionsParam>(WatchdogType watchdogType, WatchdogOptionsParam watchdogOptions, CheckableListItemModel watchdogActiveControl,
            ComboBoxTimeItemModel watchdogTimeoutControl, CheckableListItemModel watchdogResetDeviceControl)
            where TWatchdogSettingsParam : WatchdogSettingsParam<TTimeoutParam, TOptionsParam>
            where TTimeoutParam : DwordParam
            where TOptionsParam : WatchdogOptionsParam
        {
            TWatchdogSettingsParam watchdogSettings = (TWatchdogSettingsParam)Activator.CreateInstance(typeof(TWatchdogSettingsParam), watchdogType, watchdogOptions);
            double watchdogTimeoutValue = watchdogTimeoutControl.SelectedValueInCustomValueType.Value;

            // watchdog "Timeout" setting: convert minutes read from UI to ten miliseconds.
            // Restriction, if watchdog is "not checked" by user, timeout value must be 0
            uint timeoutTenMili = (uint)(watchdogActiveControl.Checked ? Converters.MinutesToTenMiliseconds(watchdogTimeoutValue) : 0);
            // Zero means inactive, matching the rule SetWatchdogControls uses when reading the
            // value back.
            watchdogSettings.Timeout.Value = timeoutTenMili;

            // watchdog "Options"
            watchdogSettings.Options.IsSubmoduleReset = !watchdogResetDeviceControl.CheckedObservable;
            // Overwrites whatever reset flags the passed options carried with the user's
            // selection.
            watchdogSettings.Options.IsDeviceReset = watchdogResetDeviceControl.CheckedObservable;

            return watchdogSettings;
        }
    }
}
