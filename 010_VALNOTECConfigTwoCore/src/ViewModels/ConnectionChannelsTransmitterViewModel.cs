/*
 * Writes a transmitter's channel priorities into a device's memory-map config and then refreshes
 * the channel summary. GetChannelParam maps each channel type to its transmitter priority
 * parameter. UpdateContext uses that mapping to store the priority of every selected channel and
 * write 0 for every other known type. If the current context does not support channel priorities,
 * it calls the base class's ClearUnusedChannelsFromMap instead. In both cases it publishes a
 * refresh message and rebuilds the device's channel list from the monitoring channels.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.Monitoring;
using GaltaLio.DataContext;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Messages;
using MvvmCross.Navigation;
using MvvmCross.ViewModels;
using System;
using System.Collections.ObjectModel;
using System.Linq;
using MvvmCross;
using MvvmCross.Plugin.Messenger;
using GaltaLio.Resources;
using GaltaLio.Utils;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class ConnectionChannelsTransmitterViewModel : ConnectionChannelsBaseViewModel
    {
        /// <summary>
        /// Filled once from a resource template; the setter goes through SetProperty so a bound
        /// view is notified of a change.
        /// </summary>
        private string _settingsSavedByWiredOnlyInfo = Resource.ChannelsSettingsWontBeSavedByWirelessConnection.FormatTemplateWith();

        public string SettingsSavedByWiredOnlyInfo
        {
            get => _settingsSavedByWiredOnlyInfo;
            set => SetProperty(ref _settingsSavedByWiredOnlyInfo, value);
        }
        public ConnectionChannelsTransmitterViewModel(IDataContext context,
            IMemoryMapService memoryMapService)
            : base(context, memoryMapService)
        {
        }

        /// <summary>
        /// Only Sms, Ethernet, CellularNetwork and Wifi have a case; any other type falls through
        /// and the method returns null.
        /// </summary>
        protected override ByteParam GetChannelParam(GaltaLio.Domain.MemoryMap.Config config, ChannelType type)
        {
            ByteParam result = null;
            switch (type)
            {
                case ChannelType.Sms:
                    result = _memoryMapService.GetParam<TransmitterSmsPriority>(config);
                    break;
                case ChannelType.Ethernet:
                    result = _memoryMapService.GetParam<TransmitterEthernetPriority>(config);
                    break;
                case ChannelType.CellularNetwork:
                    result = _memoryMapService.GetParam<TransmitterCellularNetworkPriority>(config);
                    break;
                case ChannelType.Wifi:
                    result = _memoryMapService.GetParam<TransmitterWifiNetworkPriority>(config);
                    break;
            }

            return result;
        }

        public override void UpdateContext(IDevice device, bool validates = true)
        {
            var config = device.Config;
            // Priorities are written only when the current context supports them; otherwise the
            // base class clears unused channels.
            if (_context.CurrentContext.Properties.Support.ChannelPriorities)
            {
                if (_selectedChannels != null)
                {
                    foreach (var channel in _selectedChannels)
                    {
                        var param = GetChannelParam(config, channel.Type);
                        param.Value = channel.Priority;
                        _memoryMapService.SetParam(config, param);
                    }
                }

                // A type gets priority 0 when no selected channel has it, or when nothing is
                // selected. For example, if only Sms and Wifi are selected, Ethernet and
                // CellularNetwork are set to 0.
                foreach (var channelType in AllChannelTypes)
                {
                    if (_selectedChannels == null ||
                        _selectedChannels.Count(e => e.Type == channelType) <= 0)
                    {
                        var param = GetChannelParam(config, channelType);
                        // A type with no priority parameter (Cs14) has nothing to clear.
                        if (param == null)
                            continue;
                        param.Value = 0;
                        _memoryMapService.SetParam(config, param);
                    }
                }
            }
            else
            {
                ClearUnusedChannelsFromMap(device);
            }

            // Published after the map is updated, so the summary refreshes its channel section
            // from the new values.
            _messenger.Publish(new RefreshSummaryMessage(this) { RefreshChannels = true });

            // Replaces the collection rather than clearing it, then fills it with the Clone()
            // result of each monitoring channel.
            device.ChannelTypes = new ObservableCollection<IChannel>();
            foreach (var c in _context.ObservableDevice.MonitoringChannels)
            {
                device.ChannelTypes.Add((IChannel)c.Clone());
            }

            _logger.Info($"{this} updated context");
        }
    }
}
