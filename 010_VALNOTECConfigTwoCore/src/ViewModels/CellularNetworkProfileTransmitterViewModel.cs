/*
 * Edits one cellular-network profile of a transmitter in a device's memory map. Initialize loads
 * the profile's name, MCC/MNC codes, primary and backup server, APN credentials and, where the
 * device supports it, DNS values into the inherited list items. UpdateContext writes those items
 * back for the profile's index and mirrors the server settings into the shared channel object.
 * Validate reports bad operator codes before the base checks run, and ClearChannelFromMap blanks
 * only the server addresses and ports.
 */
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using SelriRix.Core.ObservableDevice.Transmitter.ConnectionChannel;
using System;
using System.Collections.Generic;
using static GaltaLio.Resources.Resource;
using Functions = GaltaLio.Utils.Functions;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Adds mobile country and network code entries to the profile group of the base cellular
    /// profile editor.
    /// </summary>
    public class CellularNetworkProfileTransmitterViewModel : CellularNetworkProfileTransmitterBaseViewModel
    {
        private readonly ProfileOperatorTextListItemModel _mccNumber;
        private readonly ProfileOperatorTextListItemModel _mncNumber;

        public CellularNetworkProfileTransmitterViewModel(IDataContext context, IMemoryMapService memoryMapService)
            : base(context, memoryMapService)
        {
            _mccNumber = new ProfileOperatorTextListItemModel(3, _messenger)
            {
                Text = Mcc,
                ValueRegexAction = Functions.IsValidMcc,
                Hint = EnterMcc
            };
            _mncNumber = new ProfileOperatorTextListItemModel(3, _messenger)
            {
                Text = Mnc,
                ValueRegexAction = Functions.IsValidMnc,
                Hint = EnterMnc
            };
            // Called only after both code items exist, because the overrides below put them in the
            // group and attach their actions.
            InitializeGroups();
            AddActions();
        }

        protected override void InitializeGroups()
        {
            base.InitializeGroups();
            // Replaces the group's items, so the order shown is name, MCC, then MNC.
            _profileGroup.Items = new List<ListItemModel> { _profileName, _mccNumber, _mncNumber };
        }

        protected override void AddActions()
        {
            base.AddActions();
            // Each edit to a code is copied straight into the observable profile, not only on
            // UpdateContext.
            _mccNumber.ChangeStateAction = () => _profile.Mcc = _mccNumber.Value;
            _mncNumber.ChangeStateAction = () => _profile.Mnc = _mncNumber.Value;
        }

        public override void Initialize(ConnectionChannelProfileObservable profile)
        {
            var currentConfig = _context.CurrentContext.Config;
            var globalOptions = _memoryMapService.GetParam<TransmitterGlobalOptions>(currentConfig);
            // Profile is set before any reads; every parameter below is read at this profile's
            // index.
            Profile = profile;

            var index = profile.Index;
            var operatorsCodes = _memoryMapService.GetParam<TransmitterProfileOperatorsCodes>(currentConfig, index);
            profile.Name= _memoryMapService.GetParam<TransmitterProfileName>(currentConfig, index).Value;
            _profileName.Value = profile.Name;
            _profileName.Hint = profile.GetDefaultName;
            _mccNumber.Value = operatorsCodes.Mcc;
            _mncNumber.Value = operatorsCodes.Mnc;

            _primaryAddress.Value = _memoryMapService.GetParam<TransmitterProfileCellularNetworkPrimaryServerAddress>(currentConfig, index).Value;
            // The stored port passes through Int64.TryParse, so "0080" shows as "80" and a value
            // that does not parse shows as an empty field.
            _primaryPortNumber.Value = Int64.TryParse(_memoryMapService.GetParam<TransmitterProfileCellularNetworkPrimaryServerPortNumber>(currentConfig, index).Value, out Int64 convertedTmp) ? convertedTmp.ToString() : string.Empty;
            _primaryApnName.Value = _memoryMapService.GetParam<TransmitterProfilePrimaryUserNameApn>(currentConfig, index).Value;
            _primaryApnUserId.Value = _memoryMapService.GetParam<TransmitterProfilePrimaryUserIdApn>(currentConfig, index).Value;
            _primaryApnUserPassword.Value = _memoryMapService.GetParam<TransmitterProfilePrimaryUserPasswordApn>(currentConfig, index).Value;

            // Without DNS support the two DNS items are not loaded and keep whatever they held
            // before.
            if (_context.CurrentContext.Properties.Support.DNS)
            {
                _networkParameterDns1.Value = _memoryMapService.GetParam<TransmitterProfilePrimaryServerDns1>(currentConfig, index).Value;
                _networkParameterDns2.Value = _memoryMapService.GetParam<TransmitterProfilePrimaryServerDns2>(currentConfig, index).Value;
            }

            _backupAddress.Value = _memoryMapService.GetParam<TransmitterProfileCellularNetworkBackupServerAddress>(currentConfig, index).Value;
            _backupPortNumber.Value = Int64.TryParse(_memoryMapService.GetParam<TransmitterProfileCellularNetworkBackupServerPortNumber>(currentConfig, index).Value, out Int64 converted) ? converted.ToString() : string.Empty;

            // The backup section starts checked only when a backup address is stored; an empty
            // address leaves it unchecked.
            _backupServerGroup.Checked = _backupAddress.Value != string.Empty;

            // Applies the device's dual-path option to this view, with UpdateContext set to false
            // on the message.
            DualPathChanged(new DualPathChangedMessage(this)
            {
                IsDualPathSelected = globalOptions.IsDualPath,
                UpdateContext = false
            });

            // Links the shared channel to the profile; UpdateContext later writes server values
            // into this same object.
            Profile.CellularNetworkChannel = _channel;
        }

        public override void UpdateContext(IDevice device, bool validates = true)
        {
            // A profile that is not shown writes nothing to the device.
            if (!IsShown) return;
            var config = device.Config;
            var index = Profile.Index;

            // Name and operator codes are written without any validation check.
            _memoryMapService.SetParam<TransmitterProfileName>(config, _profileName.Value, index);

            // The codes parameter is read from the target config first, so only Mcc and Mnc are
            // replaced before its combined Value is written back.
            var operatorsCodes = _memoryMapService.GetParam<TransmitterProfileOperatorsCodes>(config, index);
            operatorsCodes.Mcc = _mccNumber.Value;
            operatorsCodes.Mnc = _mncNumber.Value;
            _memoryMapService.SetParam<TransmitterProfileOperatorsCodes>(config, operatorsCodes.Value, index);

            // Address and port are stored together: if either fails validation, neither reaches
            // the map or the channel. Passing validates as false skips all checks.
            if (!validates || ValidatorAssistant.AllFieldsValidates(_primaryAddress, _primaryPortNumber))
            {
                _memoryMapService.SetParam<TransmitterProfileCellularNetworkPrimaryServerAddress>(config, _primaryAddress.Value, index);
                // The port is normalised through long.TryParse, so an empty entry is stored as "" and
                // "0080" as "80"; a value that does not parse is stored as entered.
                _memoryMapService.SetParam<TransmitterProfileCellularNetworkPrimaryServerPortNumber>(config, _primaryPortNumber.Value.NormalizePort(), index);
                _channel.PrimaryServer.Address = _primaryAddress.Value;
                _channel.PrimaryServer.Port = _primaryPortNumber.Value;
            }

            _memoryMapService.SetParam<TransmitterProfilePrimaryUserNameApn>(config, _primaryApnName.Value, index);
            _memoryMapService.SetParam<TransmitterProfilePrimaryUserIdApn>(config, _primaryApnUserId.Value, index);
            _memoryMapService.SetParam<TransmitterProfilePrimaryUserPasswordApn>(config, _primaryApnUserPassword.Value, index);

            if (_context.CurrentContext.Properties.Support.DNS)
            {
                _memoryMapService.SetParam<TransmitterProfilePrimaryServerDns1>(config, _networkParameterDns1.Value, index);
                _memoryMapService.SetParam<TransmitterProfilePrimaryServerDns2>(config, _networkParameterDns2.Value, index);
            }

            // The backup flag is set on the channel whether or not the backup fields validate.
            _channel.BackupServer.IsActive = _backupServerGroup.Checked;

            // Unlike the primary server, backup address and port are checked and stored
            // separately, so a valid address can be saved with an invalid port left out.
            if (!validates || ValidatorAssistant.FieldValidates(_backupAddress))
            {
                _memoryMapService.SetParam<TransmitterProfileCellularNetworkBackupServerAddress>(config, _backupAddress.Value, index);
                _channel.BackupServer.Address = _backupAddress.Value;
            }

            if (!validates || ValidatorAssistant.FieldValidates(_backupPortNumber))
            {
                _memoryMapService.SetParam<TransmitterProfileCellularNetworkBackupServerPortNumber>(config, _backupPortNumber.Value.NormalizePort(), index);
                _channel.BackupServer.Port = _backupPortNumber.Value;
            }

            _logger.Info($"{this} updated context");
        }

        protected override void Validate(BrabeTia.MvvmApp.Messages.ValidateMessage message)
        {
            if (IsShown)
            {
                // Errors are labelled with a path of section, profile display name and field, and
                // are only added while the profile is shown.
                ValidatorAssistant.AddIfWrong(message, _mccNumber, CellularNetwork + " -> " + Profile.DisplayName + " -> " + Mcc, this);
                ValidatorAssistant.AddIfWrong(message, _mncNumber, CellularNetwork + " -> " + Profile.DisplayName + " -> " + Mnc, this);
            }
            // The base checks run in every case, after these two.
            base.Validate(message);
        }

        /// <summary>
        /// Clears both servers' address and port at the profile index; name, codes, APN and DNS
        /// values stay in the map.
        /// </summary>
        protected override void ClearChannelFromMap(IDevice device)
        {
            var index = Profile.Index;
            _memoryMapService.SetParam<TransmitterProfileCellularNetworkPrimaryServerAddress>(device.Config, string.Empty, index);
            _memoryMapService.SetParam<TransmitterProfileCellularNetworkPrimaryServerPortNumber>(device.Config, string.Empty, index);
            _memoryMapService.SetParam<TransmitterProfileCellularNetworkBackupServerAddress>(device.Config, string.Empty, index);
            _memoryMapService.SetParam<TransmitterProfileCellularNetworkBackupServerPortNumber>(device.Config, string.Empty, index);
        }
    }
}
