using System.Globalization;
using System.Linq;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Converters;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Monitor;
using GaltaLio.Factories;
using GaltaLio.Models;
using GaltaLio.Resources;
using MvvmCross;
using MvvmCross.Navigation;
using MvvmCross.Plugin.Messenger;
using MvvmCross.UI;
using Xunit;

namespace Core.Tests
{
    public class MvvmAppTests
    {
        private class SettingsPage : BaseViewModel
        {
        }

        [Fact]
        public async Task ConfirmationDialogReturnsTheChosenActionToTheAwaitingCaller()
        {
            var navigation = Mvx.IoCProvider.Resolve<IMvxNavigationService>();
            var dialog = DialogAssistant.AskUser(DialogType.BadFirmwareVersion, new[] { "CPX", "1.2", "1.4" });

            var result = navigation.Navigate<DialogResult>(dialog);
            // The middle slot is None here: its button is hidden and its command ignored.
            dialog.Action2Command();
            Assert.False(result.IsCompleted);

            // "Continue anyway" answers Yes, the answer the firmware check goes on with.
            dialog.Action1Command();
            Assert.Equal(DialogResult.Yes, await result);
        }

        [Fact]
        public void SearchViewModelShowsTheMatchingVisibleItemsOfThePagesGroups()
        {
            var page = new SettingsPage();
            var group = new GroupListItemModel { Text = "Connection" };
            var port = new ListItemModel { Text = "Port number" };
            port.Items.Add(new ListItemModel { Text = "Port speed" });
            group.Items.Add(port);
            group.Items.Add(new ListItemModel { Text = "Timeout" });
            group.Items.Add(new ListItemModel { Text = "Backup port", IsVisible = false });

            var messenger = Mvx.IoCProvider.Resolve<IMvxMessenger>();
            using (messenger.Subscribe<SearchMessage>(message =>
            {
                var found = new SearchedElementsGroup { Header = "Page" };
                page.AddGroup(group, found, message.SearchText);
                message.SearchElementsGroups.Add(found);
                message.SearchElementsGroups.Add(new SearchedElementsGroup { Header = "Empty" });
            }, MvxReference.Strong))
            {
                var search = new SearchViewModel(Mvx.IoCProvider.Resolve<IMvxNavigationService>());
                search.FilterText = "PORT";

                var shown = Assert.Single(search.SearchedElementsGroups);
                Assert.Equal(new[] { "Connection -> Port number", "Connection -> Port speed" },
                    shown.SearchedElements.Select(e => e.Message));
                Assert.All(shown.SearchedElements, e => Assert.Same(page, e.ViewModel));
                Assert.All(shown.SearchedElements, e => Assert.Equal("PORT", e.SearchPattern));

                search.ClearFilterTextCommand();
                Assert.Null(search.SearchedElementsGroups);
            }
        }

        [Fact]
        public void RangeSliderIsFoundByItsUpperValue()
        {
            var group = new GroupListItemModel { Text = "Dimmer" };
            group.Items.Add(new RangeSliderListItemModel { Min = 1, Max = 100, Value = 80, LowerValue = 20, Text = "Brightness" });
            var found = new SearchedElementsGroup();

            new SettingsPage().AddGroup(group, found, "brightness: 80");

            Assert.Equal("Dimmer -> Brightness: 80", Assert.Single(found.SearchedElements).Message);
        }

        [Fact]
        public void HidingACheckedOptionHidesTheSettingsUnderIt()
        {
            var group = new GroupListItemModel { Text = "Link control" };
            var watchdog = new CheckableListItemModel { Text = "Watchdog", Checked = true };
            var resetDevice = new CheckableListItemModel { Text = "Device reset" };
            watchdog.Items.Add(resetDevice);
            group.Items.Add(watchdog);

            group.IsVisible = false;
            Assert.False(resetDevice.IsVisible);

            group.IsVisible = true;
            Assert.True(resetDevice.IsVisible);
        }

        [Fact]
        public void CheckingAnEventUpdatesEveryMonitoringGroupAboveIt()
        {
            var all = new MonitoringGroupListItemModel { Text = "All events" };
            var alarms = new MonitoringGroupListItemModel { Text = "Alarms", Parent = all };
            var zones = new MonitoringGroupListItemModel { Text = "Zone alarms", Parent = alarms };
            var zone1 = new CheckableListItemModel { Text = "Zone 1", Parent = zones };
            zones.Items.Add(zone1);
            zones.Items.Add(new CheckableListItemModel { Text = "Zone 2", Parent = zones });
            alarms.Items.Add(zones);
            all.Items.Add(alarms);
            all.CreateSubItemsActions();

            zone1.CheckedObservable = true;

            Assert.All(new[] { zones, alarms, all }, g => Assert.True(g.CheckedObservable));
            Assert.All(new[] { zones, alarms, all }, g => Assert.Equal(Resource.Selected, g.ToggleButtonText));
        }

        [Fact]
        public void GroupHeaderIsHiddenForTheFirstGroupItCanJoin()
        {
            var converter = new GroupItemToVisibilityConverter();
            var joinable = new ModelGroup(3, "Outputs", new long[] { 3, 5 });
            var other = new ModelGroup(5, "Remotes", new long[] { 3, 5 });
            var logDay = new LogEventGroup(System.DateTime.Today, 0);

            Assert.Equal(MvxVisibility.Collapsed, converter.Convert(joinable, null, null, CultureInfo.InvariantCulture));
            Assert.Equal(MvxVisibility.Visible, converter.Convert(other, null, null, CultureInfo.InvariantCulture));
            Assert.Equal(MvxVisibility.Collapsed, converter.Convert(logDay, null, null, CultureInfo.InvariantCulture));
        }

        [Fact]
        public void TimeChoiceEqualsItsDurationInAnyUnitAndDiffersFromNoTime()
        {
            var hour = TimeElementFactory.TimeValues[TimeElement.HOUR_1];
            TimeValue none = null;

            Assert.True(hour == new TimeValue(TimeValue.TimeType.MIN, 60));
            Assert.True(hour != none);
            Assert.False(none == hour);
            Assert.False(hour.Equals(none));
        }

        [Fact]
        public void CombinedConverterSkipsUnsetStepsAndConvertsBackToTheSource()
        {
            var converter = new CombiningConverter { Converter2 = new MathConverter() };

            Assert.Equal(15.0, converter.Convert(20.0, typeof(double), "-5", CultureInfo.InvariantCulture));
            Assert.Equal(20.0, converter.ConvertBack(15.0, typeof(double), "-5", CultureInfo.InvariantCulture));

            var firstAndLast = new CombiningConverter { Converter1 = new MathConverter(), Converter3 = new MathConverter() };
            Assert.Equal(20.0, firstAndLast.ConvertBack(10.0, typeof(double), "-5", CultureInfo.InvariantCulture));
        }
    }
}
