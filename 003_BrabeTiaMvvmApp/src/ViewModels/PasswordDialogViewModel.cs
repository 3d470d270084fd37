/*
 * Code and password prompt shared by several dialog types. Prepare must run before RetryCommand.
 * It stores the incoming parameters, starts an outgoing copy, picks the title and prefilled input
 * models for the dialog type, and publishes them as GeneralGroup. RetryCommand then acts on the
 * same type. Service codes, the OSM password and OSM data are saved to app configuration and read
 * back into the result, while firmware and monitor codes go straight into the result. Each handled
 * type closes the dialog with that result.
 */
namespace BrabeTia.MvvmApp.ViewModels
{
    using BrabeTia.MvvmApp.Models.ListModels;
    using GaltaLio.Domain.Connection;
    using GaltaLio.Models;
    using GaltaLio.Resources;
    using GaltaLio.Services;
    using GaltaLio.Utils;
    using System;
    using System.Collections.Generic;

    public class PasswordDialogViewModel : BaseDialogViewModel<PasswordDialogParams, PasswordDialogParams>
    {
        /// <summary>
        /// Prepare replaces the whole collection rather than editing it, so the view receives a
        /// change notification.
        /// </summary>
        private ICollection<ListItemModel> _generalGroup;
        public ICollection<ListItemModel> GeneralGroup
        {
            get { return _generalGroup; }
            set { SetProperty(ref _generalGroup, value); }
        }
        /// <summary>
        /// Cleared only on a first try; on later tries it keeps whatever it already held.
        /// </summary>
        public string ExtraInfo { get; set; }

        private readonly IAppConfigurationService _appConfigurationService;

        /// <summary>
        /// One instance serves ServiceCode, ServiceOrInstallerCode, DeviceTemporarilyBlocked and
        /// OsmData. Prepare relabels its Text per type, and RetryCommand reads its Value for those
        /// same types.
        /// </summary>
        private readonly PasswordTextListItemModel _passwordBoxService = new PasswordTextListItemModel(7) { CanPeek = true, IsVisible = true, Text = Resource.ServiceOrInstallerCode, Hint = Resource.EnterCode, ValueRegexAction = Functions.IsCodeText };

        private readonly PasswordTextListItemModel _passwordBoxFirmware = new PasswordTextListItemModel(7) { CanPeek = true, IsVisible = true, Text = Resource.FirmwareChangeCode, Hint = Resource.EnterCode, ValueRegexAction = Functions.IsOnlyDigitsEmptyable };

        private readonly PasswordTextListItemModel _monitorDeviceCode = new PasswordTextListItemModel(7) { Hint = Resource.EnterDeviceStateCode, Text = Resource.DeviceStateCode, CanPeek = true, IsVisible = true, ValueRegexAction = Functions.IsOnlyDigitsEmptyable };

        private readonly PasswordTextListItemModel _passwordBoxOSM = new PasswordTextListItemModel(64) { CanPeek = true, IsVisible = true, Text = Resource.OsmPassword, Hint = Resource.EnterPassword, IsNumericOnly = false, ValueRegexAction = Functions.IsValidBasicText };

        private readonly TextListItemModel _serialNumberOSM = new TextNumericListItemModel (32) { Text = Resource.SerialNumber, Hint = Resource.EnterSerialNumber, IsVisible = true};

        /// <summary>
        /// The combo items are OsmDeviceType values, so SelectedItem unboxes back to OsmDeviceType
        /// in RetryCommand.
        /// </summary>
        private readonly ComboBoxListItemModel _deviceType = new ComboBoxListItemModel() { Text = Resource.Type, ComboBoxItems = new List<object>() { OsmDeviceType.MiniOsm, OsmDeviceType.MasterOsm} };
        
        /// <summary>
        /// enterParams keeps the caller's parameters as given; exitParams is the result that
        /// RetryCommand fills and closes with.
        /// </summary>
        private PasswordDialogParams enterParams;

        private PasswordDialogParams exitParams;

        public PasswordDialogViewModel(IAppConfigurationService appConfigurationService)
        {
            Title = String.Empty;
            _appConfigurationService = appConfigurationService;
        }

        public async void RetryCommand()
        {
            // Any dialog type not listed here does nothing and leaves the dialog open.
            switch (enterParams.DialogType)
            {
                case PasswordDialogType.ServiceOrInstallerCode:
                case PasswordDialogType.DeviceTemporarilyBlocked:
                case PasswordDialogType.ServiceCode:
                    // TryParse leaves 0 on failure: "12345" gives 12345, while null or "A1" gives
                    // 0, so the code is stored under serial 0.
                    uint tempSerial = 0;
                    uint.TryParse(enterParams.SerialNumber, out tempSerial);
                    // The code is stored for this serial and device type, then read back, so the
                    // result carries what configuration holds rather than the raw entry.
                    _appConfigurationService.SetServiceOrInstallerCode(tempSerial, enterParams.DeviceType, _passwordBoxService.Value);
                    exitParams.DeviceCode = _appConfigurationService.GetServiceOrInstallerCode(tempSerial, enterParams.DeviceType);
                    await CloseCommand(exitParams);
                    break;
                case PasswordDialogType.OsmPassword:
                    _appConfigurationService.SetOsmPassword(_passwordBoxOSM.Value);
                    exitParams.Password = _appConfigurationService.GetOsmPassword();
                    await CloseCommand(exitParams);
                    break;
                case PasswordDialogType.OsmData:
                    _appConfigurationService.SetOsmDeviceCode(_passwordBoxService.Value);
                    _appConfigurationService.SetOsmSerial(_serialNumberOSM.Value);
                    // Unboxing works because the combo holds only OsmDeviceType values and Prepare
                    // always selects one for OsmData.
                    _appConfigurationService.SetOsmDeviceType((OsmDeviceType)_deviceType.SelectedItem);
                    exitParams.DeviceCode = _appConfigurationService.GetOsmDeviceCode();
                    exitParams.SerialNumber = _appConfigurationService.GetOsmSerial();
                    exitParams.OsmDeviceType = _appConfigurationService.GetOsmDeviceType();
                    await CloseCommand(exitParams);
                    break;
                case PasswordDialogType.FirmwareCode:
                    // Firmware and monitor codes are returned as typed and are not saved to
                    // configuration.
                    exitParams.DeviceCode = _passwordBoxFirmware.Value;
                    await CloseCommand(exitParams);
                    break;
                case PasswordDialogType.MonitorDeviceCode:
                    exitParams.MonitorDeviceCode = _monitorDeviceCode.Value;
                    await CloseCommand(exitParams);
                    break;
            }
        }

        public override void Prepare(PasswordDialogParams dialogParams)
        {
            enterParams = dialogParams;
            // Only DeviceCode, SerialNumber and Password are copied. OsmDeviceType and
            // MonitorDeviceCode keep their defaults until RetryCommand sets them.
            exitParams = new PasswordDialogParams()
            {
                DeviceCode = dialogParams.DeviceCode,
                SerialNumber = dialogParams.SerialNumber,
                Password = dialogParams.Password
            };

            if (dialogParams.IsFirstTry)
            {
                ExtraInfo = String.Empty;
            }

            switch (enterParams.DialogType)
            {
                case PasswordDialogType.ServiceCode:
                    // A first try shows the code-required title; any later try shows the
                    // wrong-code title.
                    Title = (dialogParams.IsFirstTry ? Resource.ServiceCodeRequired : Resource.WrongServiceCode);
                    _passwordBoxService.Text = Resource.ServiceCode;
                    // A null or empty incoming code prefills as an empty string.
                    _passwordBoxService.Value = (String.IsNullOrEmpty(enterParams.DeviceCode) ? string.Empty : enterParams.DeviceCode);
                    GeneralGroup = new List<ListItemModel>() { _passwordBoxService };
                    break;
                case PasswordDialogType.ServiceOrInstallerCode:
                    Title = (dialogParams.IsFirstTry ? Resource.ServiceOrInstallerCodeRequired : Resource.WrongServiceOrInstallerCode);
                    _passwordBoxService.Text = Resource.ServiceOrInstallerCode;
                    _passwordBoxService.Value = (String.IsNullOrEmpty(enterParams.DeviceCode) ? string.Empty : enterParams.DeviceCode);
                    GeneralGroup = new List<ListItemModel>() { _passwordBoxService };
                    break;
                case PasswordDialogType.DeviceTemporarilyBlocked:
                    // The blocked title appears whatever the value of IsFirstTry.
                    Title = Resource.DeviceIsTemporarilyBlocked;
                    _passwordBoxService.Text = Resource.ServiceOrInstallerCode;
                    _passwordBoxService.Value = (String.IsNullOrEmpty(enterParams.DeviceCode) ? string.Empty : enterParams.DeviceCode);
                    GeneralGroup = new List<ListItemModel>() { _passwordBoxService };
                    break;
                case PasswordDialogType.OsmPassword:
                    Title = (dialogParams.IsFirstTry ? Resource.OsmPasswordRequred : Resource.WrongOsmPassword);
                    _passwordBoxOSM.Value = (String.IsNullOrEmpty(enterParams.Password) ? string.Empty : enterParams.Password);
                    GeneralGroup = new List<ListItemModel>() { _passwordBoxOSM };
                    break;
                case PasswordDialogType.OsmData:
                    Title = (dialogParams.IsFirstTry ? Resource.OsmDataRequired : Resource.WrongOsmData);
                    _passwordBoxService.Text = Resource.DeviceAccessCode;
                    _passwordBoxService.Value = (String.IsNullOrEmpty(enterParams.DeviceCode) ? string.Empty : enterParams.DeviceCode);
                    _serialNumberOSM.Value = (String.IsNullOrEmpty(enterParams.SerialNumber) ? string.Empty : enterParams.SerialNumber);
                    // None falls back to MiniOsm, so the combo always has a selection for
                    // RetryCommand to cast.
                    _deviceType.SelectedItem = (enterParams.OsmDeviceType == OsmDeviceType.None ? OsmDeviceType.MiniOsm : enterParams.OsmDeviceType);
                    // Display order is serial number, access code, then device type.
                    GeneralGroup = new List<ListItemModel>() { _serialNumberOSM, _passwordBoxService, _deviceType };
                    break;
                case PasswordDialogType.FirmwareCode:
                    Title = (dialogParams.IsFirstTry ? Resource.FirmwareUpdateCodeRequired : Resource.WrongFirmwareChangeCode);
                    _passwordBoxFirmware.Text = Resource.FirmwareChangeCode;
                    // The firmware field always starts empty, ignoring any DeviceCode passed in.
                    _passwordBoxFirmware.Value = string.Empty;
                    GeneralGroup = new List<ListItemModel>() { _passwordBoxFirmware };
                    break;
                case PasswordDialogType.MonitorDeviceCode:
                    Title = Resource.DeviceStateCodeRequired;
                    _monitorDeviceCode.Value = String.IsNullOrEmpty(enterParams.MonitorDeviceCode) ? string.Empty : enterParams.MonitorDeviceCode;
                    GeneralGroup = new List<ListItemModel>() { _monitorDeviceCode };
                    break;
                // An unlisted type leaves Title and GeneralGroup as they were.
                default:
                    break;
            }
        }
    }
}
