using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross.Plugin.Messenger;
using System.Linq;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// The SIA DC-09 description sent with each monitoring event of a transmitter. The texts go
    /// back to the event models in SynchronizeEvents; DeviceService stores them for devices
    /// supporting SIA DC-09.
    /// </summary>
    public class DescriptionOfEventsViewModel : BaseViewModel, IEventsSynchronizer
    {
        private GroupListItemModel _descriptionsGroup = new GroupListItemModel { Text = Resource.DescriptionsOfEvents };
        public GroupListItemModel DescriptionsGroup
        {
            get => _descriptionsGroup;
            set => SetProperty(ref _descriptionsGroup, value);
        }

        private readonly IDataContext _context;
        private MonitoringHelper _monitoringHelper;

        public override string Title => Resource.DescriptionsOfEvents;

        public int SynchronizeOrder => 0;

        public DescriptionOfEventsViewModel(IDataContext context)
        {
            _context = context;
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize, MvxReference.Strong));
        }

        private void Initialize(NewConfigurationMessage message)
        {
            DescriptionsGroup.Items.Clear();
            _monitoringHelper = new MonitoringHelper(_context.ObservableDevice);
            foreach (var monitoringEventGroup in _context.ObservableDevice.MonitoringEventGroups)
                AddEvents(monitoringEventGroup);
        }

        private void AddEvents(MonitoringEventGroupModel monitoringEventGroup)
        {
            foreach (var transmitterEvent in monitoringEventGroup.MonitoringEvents.OfType<TransmitterMonitoringEventModel>()
                         .Where(e => e.IsMonitoringEvent))
            {
                DescriptionsGroup.Items.Add(new TextListItemModel(31)
                {
                    Id = transmitterEvent.DeviceEvent.Id,
                    // Named as on the other monitoring pages, with the control in place of "{1}".
                    Text = _monitoringHelper.GetMonitoringEventControlName(transmitterEvent, false, out _),
                    ExtraData = transmitterEvent,
                    Value = transmitterEvent.SiaDc09DescriptionOnEvent
                });
            }
            foreach (var monitoringEventSubGroup in monitoringEventGroup.SubGroups)
                AddEvents(monitoringEventSubGroup);
        }

        public void SynchronizeEvents()
        {
            foreach (var item in DescriptionsGroup.Items.OfType<TextListItemModel>())
                ((TransmitterMonitoringEventModel)item.ExtraData).SiaDc09DescriptionOnEvent = item.Value ?? string.Empty;
        }
    }
}
