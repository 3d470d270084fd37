using System;
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;
using GaltaLio.Services;
using MvvmCross;
using VALNOTEC.Config.Two.Core.ViewModels;
using Xunit;

namespace Core.Tests
{
    // The transmitters' monitoring pages, through the same left menu, Save entry and reopening as the other pages.
    public partial class SettingsPagesTests
    {
        [Theory]
        [InlineData(DeviceType.LX3NB, typeof(DescriptionOfEventsViewModel), "DescriptionsGroup", "Input 1 on", "Entrance door")]
        [InlineData(DeviceType.EPX400, typeof(MonitoringAdvancedViewModel), "SkipInitialStatesGroup", "Input 1 on", null)]
        public void MonitoringPageChangeIsInTheSavedFile(DeviceType type, Type pageType, string group, string text, string value)
            => PageChangeIsInTheSavedFile(type, pageType, null, group, text, value);

        // The SMS monitoring page is shown under the transmitter's default protocol once the SMS channel is chosen; an event
        // left out of SMS monitoring stays out in the reopened file.
        [Fact]
        public void TransmitterSmsMonitoringChangeIsInTheSavedFile()
        {
            NewConfiguration(DeviceType.EPX400);
            SelectChannels(Resource.SmsMode);
            // The SMS channel is saved only with its primary phone number filled in.
            Change(Item<ListItemModel>(Open<SmsModeTransmitterViewModel>(), Resource.PhoneNumber, "ServerGroup"), "+48600100200");
            var page = Open<TransmitterSmsMonitoringViewModel>();
            Assert.True(page.IsVisible);
            var inputOff = Item<CheckableListItemModel>(page, "Input 1 off", "EventsGroup");
            Assert.True(inputOff.Checked);
            inputOff.Checked = false;

            Assert.True(Save(), ValidatorAssistant.FirstWrongField?.Text);

            var opened = Reopen<TransmitterSmsMonitoringViewModel>();
            Appear(opened);
            Assert.True(opened.IsVisible);
            Assert.False(Item<CheckableListItemModel>(opened, "Input 1 off", "EventsGroup").Checked);
        }

        // A group whose chosen events all lie in its subgroups is ticked on the page built for the configuration.
        [Theory]
        [InlineData(DeviceType.EPX400, typeof(TransmitterTcpIpMonitoringViewModel))]
        [InlineData(DeviceType.CPX300W, typeof(TcpIpMonitoringViewModel))]
        public void MonitoringGroupIsTickedByTheChosenEventsOfItsSubgroups(DeviceType type, Type pageType)
        {
            NewConfiguration(type);
            var page = _main.LeftMenuTabs.Select(m => m.Content).First(pageType.IsInstanceOfType);
            var groups = ((GroupListItemModel)pageType.GetProperty("EventsGroup").GetValue(page)).Items.OfType<MonitoringGroupListItemModel>();

            var group = groups.First(g => !g.Items.OfType<CheckableListItemModel>().Any() && g.GetAllCheckBoxes().Any(c => c.CheckedObservable));

            Assert.True(group.CheckedObservable);
        }

        // The RS232 test timer's pair in a transmitter's event catalogue, listed as the other timer pairs: the timeout
        // entry is the timer timeout event, then the update entry the timer update event.
        [Theory]
        [InlineData(DeviceType.EPX400)]
        [InlineData(DeviceType.LX20B)]
        [InlineData(DeviceType.PX200NB)]
        public void Rs232TestTimerEntriesAreTheTimeoutThenTheUpdateEvent(DeviceType type)
        {
            NewConfiguration(type);
            var groups = Mvx.IoCProvider.Resolve<IEventMonitoringService>().GetEvents(Mvx.IoCProvider.Resolve<IDataContext>().CurrentContext);
            IEnumerable<MonitoringEventModelBase> All(IEnumerable<MonitoringEventGroupModel> g) => g.SelectMany(e => e.MonitoringEvents.Concat(All(e.SubGroups)));

            Assert.Equal(new[] { MonitoringEventType.TimerTimeout, MonitoringEventType.TimerUpdate },
                All(groups).Where(e => e.Name == Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__RS232_TEST).Select(e => e.DeviceEvent.EventType));
        }
    }
}
