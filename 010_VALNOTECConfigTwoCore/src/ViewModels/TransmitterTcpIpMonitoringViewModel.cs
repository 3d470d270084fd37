/*
 * Shows and edits a transmitter's TCP/IP monitoring settings: the encryption key, the dual-path
 * option and its connectivity test period. A NewConfigurationMessage triggers Initialize, which
 * reads these values from the current device config through the memory map service. A
 * ConnectionChannelsChangedMessage recomputes dual-path visibility from the device's monitoring
 * channels. UpdateContext writes the edited values back into a device config. The Initializing
 * flag is held true while values load, so the dual-path change action and the channel-change
 * handler do not react to the loading itself.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Extensions;
using BrabeTia.MvvmApp.Utils.Enums;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Models;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class TransmitterTcpIpMonitoringViewModel : TransmitterMonitoringViewModelBase, IContextUpdater
    {
        readonly IMemoryMapService _memoryMapService;

        string _noChannelsInfo;
        public override string Title => Resource.TcpIpMonitoring;
        public string NoChannelsInfo
        {
            get => _noChannelsInfo;
            set
            {
                SetProperty(ref _noChannelsInfo, value);
            }
        }

        /// <summary>
        /// Shown only outside installer mode and only for the ValnotecOsm protocol, matching the
        /// protocol check that guards key loading and saving.
        /// </summary>
        public bool IsSecurityVisible => !IsInstallerMode && _context.TransmitterObservableDevice.ProtocolType == MonitoringStationProtocolType.ValnotecOsm;
        public bool SupportsDualPath => _context.CurrentContext.Properties.Support.DualPath;

        bool _isDualPathVisible;
        public bool IsDualPathVisible
        {
            get => _isDualPathVisible;
            set
            {
                SetProperty(ref _isDualPathVisible, value);
            }
        }

        /// <summary>
        /// An event counts as selected for TCP/IP when either its Ethernet or its GPRS flag is set;
        /// SetEvent always sets both flags to the same value.
        /// </summary>
        protected override Func<TransmitterMonitoringEventModel, bool> IsEventSelected => e => e.IsEthernet || e.IsGprs;
        protected override Action<SetMonitoringEventModel> SetEvent => e =>
        {
            // Models of any other type are left untouched.
            if (!(e.MonitoringEventModel is TransmitterMonitoringEventModel eventModel))
                return;

            eventModel.IsEthernet = e.IsSelected;
            eventModel.IsGprs = e.IsSelected;
        };

        protected override MonitoringType Type => MonitoringType.TcpIp;

        public TransmitterTcpIpMonitoringViewModel(IMemoryMapService memoryMapService, IDataContext context) : base(context)
        {
            _memoryMapService = memoryMapService;

            // Both subscriptions are kept in _subscriptionTokens alongside the base class tokens.
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize));
            _subscriptionTokens.Add(_messenger.Subscribe<ConnectionChannelsChangedMessage>(ConnectionChannelsChanged));
        }

        protected override void Initialize(NewConfigurationMessage message)
        {
            // Set before base.Initialize so that nothing triggered during loading publishes
            // messages or handles channel changes; it is cleared at the end of the method.
            Initializing = true;

            base.Initialize(message);

            var config = _context.CurrentContext.Config;
            var transmitterGlobalOptions = _memoryMapService.GetParam<TransmitterGlobalOptions>(config);

            if (_context.TransmitterObservableDevice.ProtocolType == MonitoringStationProtocolType.ValnotecOsm)
            {
                string value = _memoryMapService.GetParam<TransmitterTcpEncryptionKey>(config).Value;
                // A stored key equal to DefaultKey is shown as an empty value with the Factory
                // option, and any other key as Custom. UpdateContext maps an empty value back to
                // DefaultKey, so an unedited factory key is saved unchanged.
                EncryptionKeyValue = (value == DefaultKey) ? string.Empty : value;
                EncryptionKey.SelectedItem = (value == DefaultKey) ? Resource.Factory : Resource.Custom;
            }
            // Publishes DualPathChangedMessage only for user changes: while Initializing is true,
            // setting CheckedObservable below does not publish.
            MantainConnectionUsingTwoCommunicationChannel.ChangeStateAction = () =>
            {
                if (Initializing)
                    return;
                else
                    _messenger.Publish(new DualPathChangedMessage(this) { IsDualPathSelected = MantainConnectionUsingTwoCommunicationChannel.CheckedObservable });
            };

            if (SupportsDualPath)
            {
                var channelTypes = _context.ObservableDevice.MonitoringChannels.Select(c => c.Type);
                // The same visibility rule is applied again in ConnectionChannelsChanged, using
                // Functions.ContainsAll over the channel types and the pair Ethernet and Sms.
                IsDualPathVisible = Functions.ContainsAll(channelTypes, new[] { ChannelType.Ethernet, ChannelType.Sms });
                MantainConnectionUsingTwoCommunicationChannel.CheckedObservable = transmitterGlobalOptions.IsDualPath;
                uint value = _memoryMapService.GetParam<TransmitterDualPathConnectivityTestPeriod>(config).Value;
                // A stored period of zero is replaced by the parameter's Default before it is
                // converted for display; UpdateContext converts the shown value back with
                // SecondsToTenMiliseconds.
                if (value == 0) value = TransmitterDualPathConnectivityTestPeriod.Default;
                ConnectivityTestPeriod.LoadValueFrom(Converters.TenMilisecondsToSeconds(value), false);
            }

            Initializing = false;
        }

        protected void ConnectionChannelsChanged(ConnectionChannelsChangedMessage message)
        {
            // Channel changes raised while a configuration is loading are ignored.
            if (Initializing)
                return;

            if (SupportsDualPath)
            {
                var channelTypes = _context.ObservableDevice.MonitoringChannels.Select(c => c.Type);
                IsDualPathVisible = Functions.ContainsAll(channelTypes, new[] { ChannelType.Ethernet, ChannelType.Sms });
            }

            // If the channels no longer allow dual path, a checked option is cleared so that a
            // hidden setting is not saved as enabled.
            if (MantainConnectionUsingTwoCommunicationChannel.CheckedObservable && !IsDualPathVisible)
            {
                MantainConnectionUsingTwoCommunicationChannel.CheckedObservable = false;
            }

            // The sender decides whether the current values are written to the current device
            // right away.
            if (message.UpdateContext)
                UpdateContext(_context.CurrentContext);
        }

        public override void ViewAppearing()
        {
            base.ViewAppearing();

            var support = _context.CurrentContext.Properties.Support;

            // Lists the supported channel types in a fixed order: Ethernet, Wifi, then Sms for
            // cellular. Their descriptions are joined with ", " and put in place of "{1}" in the
            // resource text.
            var types = new List<ChannelType>();
            if (support.Ethernet) types.Add(ChannelType.Ethernet);
            if (support.Wifi) types.Add(ChannelType.Wifi);
            if (support.CellularNetwork) types.Add(ChannelType.Sms);

            var names = types.Select(c => Functions.EnumDescriptionToString(c));
            NoChannelsInfo = Resource.NoConnectionChannelsUsingTcpIp.Replace("{1}", string.Join(", ", names));

            // The page is visible only if at least one monitoring channel is Ethernet, Sms or
            // Wifi.
            IsVisible = _context.ObservableDevice.MonitoringChannels.Any(e => e.Type == ChannelType.Ethernet || e.Type == ChannelType.Sms || e.Type == ChannelType.Wifi);

            if (SupportsDualPath)
            {
                // In installer mode the dual-path controls are disabled and read-only.
                MantainConnectionUsingTwoCommunicationChannel.IsEnabled = !IsInstallerMode;
                MantainConnectionUsingTwoCommunicationChannel.IsInactive = IsInstallerMode;
                MantainConnectionUsingTwoCommunicationChannel.IsReadOnly = IsInstallerMode;
                ConnectivityTestPeriod.IsEnabled = !IsInstallerMode;
                FrequencyOfSendingDeviceStatusReports.IsEnabled = !IsInstallerMode;
            }
        }

        public void UpdateContext(IDevice device, bool validates = true)
        {
            var config = device.Config;
            // The options are read first, so that only IsDualPath changes before the whole object
            // is written back; when dual path is not supported, the options are not written.
            var transmitterGlobalOptions = _memoryMapService.GetParam<TransmitterGlobalOptions>(config);

            if (_context.TransmitterObservableDevice.ProtocolType == MonitoringStationProtocolType.ValnotecOsm)
            {
                // An empty field saves DefaultKey, which is the reverse of the mapping in
                // Initialize.
                var key = (EncryptionKeyValue == string.Empty) ? DefaultKey : EncryptionKeyValue;
                _memoryMapService.SetParam<TransmitterTcpEncryptionKey>(device.Config, key);
                _logger.Info($"{this} updated context");
            }

            if (SupportsDualPath)
            {
                transmitterGlobalOptions.IsDualPath = MantainConnectionUsingTwoCommunicationChannel.CheckedObservable;
                var seconds = ConnectivityTestPeriod.SelectedValueInCustomValueType.Value;
                // The seconds from the control are converted back to the stored unit and cast to
                // uint.
                _memoryMapService.SetParam<TransmitterDualPathConnectivityTestPeriod>(config, (uint)Converters.SecondsToTenMiliseconds(seconds));
                _memoryMapService.SetParam(config, transmitterGlobalOptions);
            }
        }
    }
}
