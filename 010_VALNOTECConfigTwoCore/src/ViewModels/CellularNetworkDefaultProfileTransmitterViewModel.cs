/*
 * Edits the transmitter's default cellular network profile. Initialize copies the profile name,
 * primary and backup server addresses and ports, APN credentials and, when the device supports
 * DNS, two DNS servers from the memory map into the form fields. UpdateContext writes those fields
 * back into a device config and copies the server settings onto the live monitoring channel.
 * ViewAppearing finds that channel by ChannelType, and UpdateContext finds it again before
 * writing, so the channel Initialize attaches to the profile is whichever one was found last.
 * ClearChannelFromMap blanks the server entries and zeroes the priority.
 */
#region

using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Utils;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.MemoryMap;
using SelriRix.Core.ObservableDevice.Transmitter.ConnectionChannel;
using ValidationType = GaltaLio.Domain.Monitoring.ValidationType;
using static GaltaLio.Factories.ConnectionChannelFactory;

#endregion

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class CellularNetworkDefaultProfileTransmitterViewModel : CellularNetworkProfileTransmitterBaseViewModel
    {
        public CellularNetworkDefaultProfileTransmitterViewModel(IDataContext context, IMemoryMapService memoryMapService) : base(context, memoryMapService)
        {
            InitializeGroups();
            AddActions();
        }

        /// <summary>
        /// Base groups are built first, then the profile group is cut down to the name field alone;
        /// the server and APN fields are still filled and saved by Initialize and UpdateContext.
        /// </summary>
        protected override void InitializeGroups()
        {
            base.InitializeGroups();
            ProfileGroup.Items = new List<BrabeTia.MvvmApp.Models.ListModels.ListItemModel>()
            {
                _profileName
            };
        }

        public override void ViewAppearing()
        {
            base.ViewAppearing();
            // SingleOrDefault gives null when no monitoring channel has this type and throws when
            // more than one does; the cast throws if the match is a different channel class.
            _channel = (CellularNetworkChannel)_context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type == ChannelType);
        }

        public override void Initialize(ConnectionChannelProfileObservable profile)
        {
            var config = _context.CurrentContext.Config;
            var tgo = _memoryMapService.GetParam<TransmitterGlobalOptions>(config);
            Profile = profile;
            // The stored name replaces the name the profile object carried, and the profile's
            // default name is only offered as the hint.
            profile.Name = _memoryMapService.GetParam<TransmitterDefaultProfileName>(config).Value;
            _profileName.Value = profile.Name;
            _profileName.Hint = profile.GetDefaultName;
            _primaryAddress.Value = _memoryMapService.GetParam<TransmitterCellularNetworkPrimaryServerAddress>(config).Value;
            // The stored port is parsed as a long and turned back into text, so "0080" shows as
            // "80", and text that is not a number, including an empty value, shows as an empty
            // field.
            _primaryPortNumber.Value = long.TryParse(_memoryMapService.GetParam<TransmitterCellularNetworkPrimaryServerPortNumber>(config).Value, out var portNo)
                ? portNo.ToString()
                : string.Empty;
            _primaryApnName.Value = _memoryMapService.GetParam<TransmitterPrimaryNameApn>(config).Value;
            _primaryApnUserId.Value = _memoryMapService.GetParam<TransmitterPrimaryUserIdApn>(config).Value;
            _primaryApnUserPassword.Value = _memoryMapService.GetParam<TransmitterPrimaryUserPasswordApn>(config).Value;
            if (_context.CurrentContext.Properties.Support.DNS)
            {
                _networkParameterDns1.Value = _memoryMapService.GetParam<TransmitterCellularNetworkNetworkParametersDns1>(config).Value;
                _networkParameterDns2.Value = _memoryMapService.GetParam<TransmitterCellularNetworkNetworkParametersDns2>(config).Value;
            }

            _backupAddress.Value = _memoryMapService.GetParam<TransmitterGprsServerBackupAddress>(config).Value;
            _backupPortNumber.Value = long.TryParse(_memoryMapService.GetParam<TransmitterGprsServerBackupPortNumber>(config).Value, out portNo)
                ? portNo.ToString()
                : string.Empty;
            // The backup group starts ticked only when a backup address is stored; an empty
            // address means no backup server.
            _backupServerGroup.Checked = _backupAddress.Value != string.Empty;

            // The dual-path flag from the global options read above goes through the same handler
            // a dual-path change uses, with the message's UpdateContext flag set to false.
            DualPathChanged(new DualPathChangedMessage(this)
            {
                IsDualPathSelected = tgo.IsDualPath,
                UpdateContext = false
            });
            // _channel here comes from the last ViewAppearing or UpdateContext, so the profile
            // gets null if neither has found a channel.
            Profile.CellularNetworkChannel = _channel;
        }

        public override void UpdateContext(IDevice device, bool validates = true)
        {
            // Nothing is written while the view is hidden, so a hidden profile leaves the config
            // as it was.
            if (!IsShown)
                return;

            var config = device.Config;
            // The channel is looked up again because the device's monitoring channels may have
            // changed since ViewAppearing.
            _channel = (CellularNetworkChannel) _context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type == ChannelType);

            _memoryMapService.SetParam<TransmitterDefaultProfileName>(config, _profileName.Value);
            // The primary server is written only when a standard cellular channel exists. Without
            // one, it is cleared in the map, and _channel is then likely null, so the backup
            // writes below check that it exists.
            if (_context.ObservableDevice.MonitoringChannels.Count(e => e.Type == GaltaLio.Domain.Monitoring.ChannelType.CellularNetwork) > 0)
            {
                // With validation off, a port that is not a number is written as entered.
                if (!validates || ValidatorAssistant.AllFieldsValidates(_primaryAddress, _primaryPortNumber))
                {
                    _memoryMapService.SetParam<TransmitterCellularNetworkPrimaryServerAddress>(config, _primaryAddress.Value);
                    // The map gets the port after NormalizePort, while the channel below gets the
                    // text exactly as typed.
                    _memoryMapService.SetParam<TransmitterCellularNetworkPrimaryServerPortNumber>(config,
                        _primaryPortNumber.Value.NormalizePort());

                    _channel.PrimaryServer.Address = _primaryAddress.Value;
                    _channel.PrimaryServer.Port = _primaryPortNumber.Value;
                }
            }
            else
            {
                _memoryMapService.SetParam<TransmitterCellularNetworkPrimaryServerAddress>(config, string.Empty);
                _memoryMapService.SetParam<TransmitterCellularNetworkPrimaryServerPortNumber>(config, string.Empty);
            }
            // APN and DNS values are written on every shown call, without validation and whether
            // or not a primary server exists.
            _memoryMapService.SetParam<TransmitterPrimaryNameApn>(config, _primaryApnName.Value);
            _memoryMapService.SetParam<TransmitterPrimaryUserIdApn>(config, _primaryApnUserId.Value);
            _memoryMapService.SetParam<TransmitterPrimaryUserPasswordApn>(config, _primaryApnUserPassword.Value);
            if (_context.CurrentContext.Properties.Support.DNS)
            {
                _memoryMapService.SetParam<TransmitterCellularNetworkNetworkParametersDns1>(config, _networkParameterDns1.Value);
                _memoryMapService.SetParam<TransmitterCellularNetworkNetworkParametersDns2>(config, _networkParameterDns2.Value);
            }

            // The backup on/off state reaches the channel even when the address or port below
            // fails validation.
            if (_channel != null)
                _channel.BackupServer.IsActive = _backupServerGroup.Checked;
            // Address and port are validated apart, so a valid address can be saved while an
            // invalid port keeps its old value in the map.
            if (!validates || ValidatorAssistant.FieldValidates(_backupAddress))
            {
                _memoryMapService.SetParam<TransmitterGprsServerBackupAddress>(config, _backupAddress.Value);
                if (_channel != null)
                    _channel.BackupServer.Address = _backupAddress.Value;
            }

            if (!validates || ValidatorAssistant.FieldValidates(_backupPortNumber))
            {
                _memoryMapService.SetParam<TransmitterGprsServerBackupPortNumber>(config,
                    _backupPortNumber.Value.NormalizePort());
                if (_channel != null)
                    _channel.BackupServer.Port = _backupPortNumber.Value;
            }

            _logger.Info($"{this} updated context");
        }

        protected override void ClearChannelFromMap(IDevice device)
        {
            // Only the priority and the server entries are cleared; the profile name, APN and DNS
            // values stay in the map.
            _memoryMapService.SetParam<TransmitterCellularNetworkPriority>(device.Config, 0);
            _memoryMapService.SetParam<TransmitterCellularNetworkPrimaryServerAddress>(device.Config, string.Empty);
            _memoryMapService.SetParam<TransmitterCellularNetworkPrimaryServerPortNumber>(device.Config, string.Empty);
            _memoryMapService.SetParam<TransmitterGprsServerBackupAddress>(device.Config, string.Empty);
            _memoryMapService.SetParam<TransmitterGprsServerBackupPortNumber>(device.Config, string.Empty);
        }
    }
}
