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
    /// Advanced monitoring of a transmitter: for each event that allows it
    /// (IsSkipInitialStateEvent), whether its initial state is left out of monitoring. The
    /// choices go back to the event models in SynchronizeEvents, like the other monitoring pages.
    /// </summary>
    public class MonitoringAdvancedViewModel : BaseViewModel, IEventsSynchronizer
    {
        private GroupListItemModel _skipInitialStatesGroup = new GroupListItemModel { Text = Resource.SkipInitialStates };
        public GroupListItemModel SkipInitialStatesGroup
        {
            get => _skipInitialStatesGroup;
            set => SetProperty(ref _skipInitialStatesGroup, value);
        }

        private readonly IDataContext _context;
        private MonitoringHelper _monitoringHelper;

        public override string Title => Resource.Advanced;

        public int SynchronizeOrder => 0;

        public MonitoringAdvancedViewModel(IDataContext context)
        {
            _context = context;
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize, MvxReference.Strong));
        }

        private void Initialize(NewConfigurationMessage message)
        {
            SkipInitialStatesGroup.Items.Clear();
            _monitoringHelper = new MonitoringHelper(_context.ObservableDevice);
            foreach (var monitoringEventGroup in _context.ObservableDevice.MonitoringEventGroups)
                AddEvents(monitoringEventGroup);
        }

        private void AddEvents(MonitoringEventGroupModel monitoringEventGroup)
        {
            foreach (var transmitterEvent in monitoringEventGroup.MonitoringEvents.OfType<TransmitterMonitoringEventModel>()
                         .Where(e => e.IsMonitoringEvent && e.IsSkipInitialStateEvent))
            {
                SkipInitialStatesGroup.Items.Add(new CheckableListItemModel
                {
                    Id = transmitterEvent.DeviceEvent.Id,
                    // Named as on the other monitoring pages, with the control in place of "{1}".
                    Text = _monitoringHelper.GetMonitoringEventControlName(transmitterEvent, false, out _),
                    ExtraData = transmitterEvent,
                    Checked = transmitterEvent.IsSkipInitialState
                });
            }
            foreach (var monitoringEventSubGroup in monitoringEventGroup.SubGroups)
                AddEvents(monitoringEventSubGroup);
        }

        public void SynchronizeEvents()
        {
            foreach (var item in SkipInitialStatesGroup.Items.OfType<CheckableListItemModel>())
                ((TransmitterMonitoringEventModel)item.ExtraData).IsSkipInitialState = item.Checked;
        }
    }
}
