/*
 * TCP/IP variant of the monitoring page, which covers the Ethernet, Wi-Fi and cellular channels
 * together. An event counts as selected when any of its three flags is set, and synchronizing sets
 * all three to the checkbox state, so one checkbox controls them at once. Initialization and
 * UpdateContext follow the SMS page but use the TCP encryption key parameter. ViewAppearing also
 * builds the message about missing channels from the channel types the device supports, and it
 * shows the page only when a TCP/IP channel is configured.
 */
using BrabeTia.MvvmApp.Services;
using GaltaLio.DataContext;
using GaltaLio.Models;
using GaltaLio.Resources;
using MvvmCross.Plugin.Messenger;
using System;
using System.Collections.Generic;
using System.Linq;
using AppCore.Messenger;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.Utils;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class TcpIpMonitoringViewModel : MonitoringViewModelBase, IContextUpdater
    {
        private string _noChannelsInfo;
        public override string Title => Resource.TcpIpMonitoring;

        public string NoChannelsInfo
        {
            get => _noChannelsInfo;
            set => SetProperty(ref _noChannelsInfo, value);
        }

        /// <summary>
        /// For example, an event with only IsWifi set shows as checked. If it is synchronized with
        /// the box still checked, IsEthernet, IsGprs and IsWifi all become true.
        /// </summary>
        protected override Func<CpxMonitoringEventModel, bool> IsEventSelected => e => e.IsEthernet || e.IsWifi || e.IsGprs;

        protected override Action<SetMonitoringEventModel> SetEvent => e =>
        {
            if (e.MonitoringEventModel is CpxMonitoringEventModel eventModel)
            {
                eventModel.IsEthernet = e.IsSelected;
                eventModel.IsGprs = e.IsSelected;
                eventModel.IsWifi = e.IsSelected;
            }
        };

        protected override MonitoringType Type => MonitoringType.TcpIp;
        private readonly IMemoryMapService _memoryMapService;

        public TcpIpMonitoringViewModel(IDataContext context, IMemoryMapService memoryMapService) : base(context)
        {

            _memoryMapService = memoryMapService;
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize));
        }

        protected override void Initialize(NewConfigurationMessage message)
        {
            // Initializing stays true during loading, so setting SelectedItem does not open the
            // key dialog.
            Initializing = true;
            base.Initialize(message);
            var config = _context.CurrentContext.Config;
            var valnotecEncryptionKey = _memoryMapService.GetParam<CpxTcpEncryptionKey>(config).Value;
            // A stored key equal to DefaultKey shows as Factory with an empty custom value; any
            // other value shows as Custom.
            EncryptionKeyValue = valnotecEncryptionKey == DefaultKey ? string.Empty : valnotecEncryptionKey;
            EncryptionKey.SelectedItem = valnotecEncryptionKey == DefaultKey ? Resource.Factory : Resource.Custom;
            Initializing = false;
        }

        public override void ViewAppearing()
        {
            base.ViewAppearing();
            // The list is built from the device's support flags in a fixed order: Ethernet, Wi-Fi,
            // cellular.
            var support = _context.CurrentContext.Properties.Support;
            var supportedChannels = new List<ChannelType>();
            if(support.Ethernet)
                supportedChannels.Add(ChannelType.Ethernet);
            if(support.Wifi)
                supportedChannels.Add(ChannelType.Wifi);
            if(support.CellularNetwork)
                supportedChannels.Add(ChannelType.CellularNetwork);

            // Each supported channel's enum description is joined with ", " and replaces the {1}
            // placeholder in the resource text. If the device supports Ethernet and Wi-Fi, both
            // descriptions appear in that order, separated by a comma.
            var names = supportedChannels.Select(c => Functions.EnumDescriptionToString(c));
            NoChannelsInfo = Resource.NoConnectionChannelsUsingTcpIp.Replace("{1}", string.Join(", ", names));
            // The page is visible when any configured monitoring channel is one of the three
            // TCP/IP types, independent of the support flags above.
            IsVisible = _context.ObservableDevice.MonitoringChannels.Any(e => e.Type == ChannelType.Ethernet || e.Type == ChannelType.CellularNetwork || e.Type == ChannelType.Wifi);
        }

        public void UpdateContext(GaltaLio.Domain.Device.IDevice device, bool validates = true)
        {
            // An empty custom value means the factory key, so DefaultKey is written instead.
            var encryptionKey = EncryptionKeyValue == string.Empty
                ? DefaultKey
                : EncryptionKeyValue;

            _memoryMapService.SetParam<CpxTcpEncryptionKey>(device.Config, encryptionKey);
            _logger.Info($"{this} updated context");
        }
    }
}
