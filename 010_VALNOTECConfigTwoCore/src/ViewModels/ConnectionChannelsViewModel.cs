using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Messages;
using System.Collections.ObjectModel;
using System.Linq;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// The connection channels view model.
    /// </summary>
    public class ConnectionChannelsViewModel : ConnectionChannelsBaseViewModel
    {
        #region Public Constructors


        /// <summary>
        /// Initializes a new instance of the <see cref="ConnectionChannelsViewModel"/> class.
        /// </summary>
        /// <param name="context">The context.</param>
        /// <param name="memoryMapService">The memory map service.</param>
        public ConnectionChannelsViewModel(IDataContext context, IMemoryMapService memoryMapService) : base(context, memoryMapService)
        {
        }


        #endregion Public Constructors




        #region Protected Methods


        /// <summary>
        /// Gets the channel param.
        /// </summary>
        /// <param name="config">The config.</param>
        /// <param name="type">The type.</param>
        /// <returns><see cref="ByteParam"/> that needs to be updated in the memory map.</returns>
        protected override ByteParam GetChannelParam(GaltaLio.Domain.MemoryMap.Config config, ChannelType type)
        {
            // Stays null for any channel type not named below, so callers that set Value on the
            // result must only pass these four types.
            ByteParam param = null;
            switch (type)
            {
                case ChannelType.Sms:
                    param = _memoryMapService.GetParam<CpxSmsPriority>(config);
                    break;
                case ChannelType.Ethernet:
                    param = _memoryMapService.GetParam<CpxEthernetPriority>(config);
                    break;
                case ChannelType.CellularNetwork:
                    param = _memoryMapService.GetParam<CpxCellularNetworkPriority>(config);
                    break;
                case ChannelType.Wifi:
                    param = _memoryMapService.GetParam<CpxWifiPriority>(config);
                    break;
            }
            return param;
        }


       

        #endregion Protected Methods




        #region Public Methods

        /// <summary>
        /// Writes the chosen channel priorities into the device's memory map, then publishes a
        /// refresh and replaces the device's channel list with clones of the monitoring channels.
        /// The device config is written in place and nothing is returned.
        /// </summary>
        public override void UpdateContext(IDevice device, bool validates = true)
        {
            var config = device.Config;
            // Sets the priority state value of configuration parameters
            if (_context.CurrentContext.Properties.Support.ChannelPriorities)
            {
                // When the selection is null, the loop below zeroes every channel type.
                if (_selectedChannels != null)
                {
                    foreach (var channel in _selectedChannels)
                    {
                        var param = GetChannelParam(config, channel.Type);
                        param.Value = channel.Priority;
                        _memoryMapService.SetParam(config, param);
                    }
                }

                // Cleared params for other types setting values for values to 0
                foreach (var channelType in AllChannelTypes)
                {
                    // A type gets priority 0 only when no selected channel has it, so a selected
                    // channel's priority is never overwritten by the clearing pass.
                    if (_selectedChannels == null || _selectedChannels.Count(e => e.Type == channelType) == 0)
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
                // Without channel-priority support, priorities are not written; unused channels
                // are only cleared from the map.
                ClearUnusedChannelsFromMap(device);
            }
            
            // Notifies other containers to refresh the channels
            _messenger.Publish<RefreshSummaryMessage>(new RefreshSummaryMessage(this) { RefreshChannels = true });
            // A new collection is assigned rather than cleared, so a list held from an earlier
            // call keeps its old items.
            device.ChannelTypes = new ObservableCollection<IChannel>();
            foreach (var item in _context.ObservableDevice.MonitoringChannels)
            {
                // Each channel is cloned so that edits made through the device do not change the
                // monitoring channels in the context.
                device.ChannelTypes.Add((IChannel)item.Clone());
            }
           
            _logger.Info($"{this} updated context");
        }

        #endregion Public Methods
    }
}
