using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Resources;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Messages;
using MvvmCross.Plugin.Messenger;
using System.Collections.Generic;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Transmitter counterpart of EventsModifiersViewModel: what the transmitter appends to every
    /// test transmission (dword slots 90 and 91 of its memory map).
    /// </summary>
    public class TransmitterEventsModifiersViewModel : BaseViewModel, IContextUpdater
    {
        private GroupListItemModel _sendWithAllTestsGroup = new GroupListItemModel { Text = Resource.SendWithEveryTest };
        public GroupListItemModel SendWithAllTestsGroup
        {
            get => _sendWithAllTestsGroup;
            set => SetProperty(ref _sendWithAllTestsGroup, value);
        }

        private readonly CheckableListItemModel _isPowerSupplyVoltage = new CheckableListItemModel { Text = Resource.PowerSupplyVoltage };
        private readonly CheckableListItemModel _isConnectionStatus = new CheckableListItemModel { Text = Resource.GsmStatus };
        private readonly CheckableListItemModel _isSignalQuality = new CheckableListItemModel { Text = Resource.SignalQuality };
        private readonly CheckableListItemModel _isBatteryVoltage = new CheckableListItemModel { Text = Resource.BatteryVoltage };
        private readonly CheckableListItemModel _isConnectionMode = new CheckableListItemModel { Text = Resource.UsedConnectionMode };

        private readonly IMemoryMapService _memoryMapService;
        private readonly IDataContext _context;

        public TransmitterEventsModifiersViewModel(IMemoryMapService memoryMapService, IDataContext context)
        {
            _memoryMapService = memoryMapService;
            _context = context;

            Title = Resource.EventsModifiers;
            SendWithAllTestsGroup.Items = new List<ListItemModel>
            {
                _isPowerSupplyVoltage,
                _isConnectionStatus,
                _isSignalQuality,
                _isBatteryVoltage,
                _isConnectionMode
            };

            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search, MvxReference.Strong));
        }

        private void Search(SearchMessage message)
        {
            SearchedElementsGroup searchedElements = new SearchedElementsGroup { Header = Title };
            SearchAssistant.AddGroup(this, SendWithAllTestsGroup, searchedElements, message.SearchText, null, null);
            message.SearchElementsGroups.Add(searchedElements);
        }

        private void Initialize(NewConfigurationMessage message)
        {
            GaltaLio.Domain.MemoryMap.Config config = _context.CurrentContext.Config;

            TransmitterSendWithEveryTestModifiers1 modifiers = _memoryMapService.GetParam<TransmitterSendWithEveryTestModifiers1>(config);
            _isPowerSupplyVoltage.Checked = modifiers.IsPowerSupplyVoltage;
            _isConnectionStatus.Checked = modifiers.IsConnectionStatus;
            _isSignalQuality.Checked = modifiers.IsSignalQuality;
            _isBatteryVoltage.Checked = modifiers.IsBatteryVoltage;

            _isConnectionMode.Checked = _memoryMapService.GetParam<TransmitterSendWithEveryTestModifiers2>(config).IsConnectionMode;
        }

        public void UpdateContext(IDevice device, bool validates = true)
        {
            TransmitterSendWithEveryTestModifiers1 modifiers = _memoryMapService.GetParam<TransmitterSendWithEveryTestModifiers1>(device.Config);
            modifiers.IsPowerSupplyVoltage = _isPowerSupplyVoltage.Checked;
            modifiers.IsConnectionStatus = _isConnectionStatus.Checked;
            modifiers.IsSignalQuality = _isSignalQuality.Checked;
            modifiers.IsBatteryVoltage = _isBatteryVoltage.Checked;
            _memoryMapService.SetParam(device.Config, modifiers);

            TransmitterSendWithEveryTestModifiers2 connectionMode = _memoryMapService.GetParam<TransmitterSendWithEveryTestModifiers2>(device.Config);
            connectionMode.IsConnectionMode = _isConnectionMode.Checked;
            _memoryMapService.SetParam(device.Config, connectionMode);

            _logger.Info($"{this} updated context");
        }
    }
}
