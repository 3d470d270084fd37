using System;
using System.IO;
using System.Linq;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Device;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.ViewModels;
using Xunit;

namespace Core.Tests
{
    // The connection channels dialog, the SMS mode pages, the transmitters' channel pages and their serial port page,
    // through the same left menu, Save entry and reopening as the other settings pages.
    public partial class SettingsPagesTests
    {
        [Theory]
        [InlineData(DeviceType.EPX400, typeof(Rs232ViewModel), null, "AdvancedPortSettingsGroup", nameof(Resource.DisableDataReceiving), null)]
        [InlineData(DeviceType.EPX400, typeof(EthernetTransmitterViewModel), nameof(Resource.Ethernet), "ConnectionGroup", nameof(Resource.TestEventsPeriod), null)]
        [InlineData(DeviceType.WX2NB, typeof(WifiTransmitterViewModel), nameof(Resource.Wifi), "NetworkParametersGroup", nameof(Resource.NetworkName), "home")]
        [InlineData(DeviceType.LX2NB, typeof(CellularNetworkTransmitterViewModel), nameof(Resource.CellularNetwork), "ServersGroup", "APN", "internet.example")]
        public void ChannelPageChangeIsInTheSavedFile(DeviceType type, Type pageType, string channel, string group, string text, string value)
            => PageChangeIsInTheSavedFile(type, pageType, channel, group, text, value);

        // The channel ticked in the connection channels dialog is ticked in the dialog of the reopened file, the others not.
        [Theory]
        [InlineData(DeviceType.CPX300W, typeof(WifiViewModel), nameof(Resource.Wifi))]
        [InlineData(DeviceType.EPX400, typeof(CellularNetworkTransmitterViewModel), nameof(Resource.CellularNetwork))]
        public void ChannelTickedInTheDialogIsInTheSavedFile(DeviceType type, Type pageType, string channel)
        {
            NewConfiguration(type);
            SelectChannels(Text(channel));
            var page = Open(pageType);
            Change(Item<ListItemModel>(page, Resource.Address, "ServersGroup"), "127.0.0.2");
            Change(Item<ListItemModel>(page, Resource.Port, "ServersGroup"), "4711");

            Assert.True(Save(), ValidatorAssistant.FirstWrongField?.Text);

            Reopen(pageType);
            var dialog = (ConnectionChannelsBaseViewModel)_main.LeftMenuTabs.OfType<MenuNodeModel>().Single(m => m.Content is ConnectionChannelsBaseViewModel).Content;
            Appear(dialog);
            var ticked = dialog.ChannelsGroup.Items.OfType<CheckableListItemModel>().Where(i => i.Checked).Select(i => i.Text);
            Assert.Equal(new[] { Text(channel) }, ticked);
        }
    

        // The Rs232 page's check of the tests sent by the connected device, ticked in one file and unticked in the next:
        // each reopened file shows it as it was saved.
        [Fact]
        public void Rs232TestCheckTurnedOffIsOffInTheSavedFile()
        {
            NewConfiguration(DeviceType.EPX400);
            Item<CheckableListItemModel>(Open<Rs232ViewModel>(), Resource.CheckTestsSendByDeviceConnectedToThePort).Checked = true;
            Assert.True(Save());
            var check = Item<CheckableListItemModel>(Reopen<Rs232ViewModel>(), Resource.CheckTestsSendByDeviceConnectedToThePort);
            Assert.True(check.Checked);
            // The window shows the page chosen for the opened file; the file is saved anew.
            Appear((BaseViewModel)((MenuItemModel)_main.LeftMenuSelectedItem).Content);
            File.Delete(_file);
            Open<Rs232ViewModel>();
            check.Checked = false;

            Assert.True(Save());

            Assert.False(Item<CheckableListItemModel>(Reopen<Rs232ViewModel>(), Resource.CheckTestsSendByDeviceConnectedToThePort).Checked);
        }

        // The SMS mode channel ticked in the dialog: its page, with the server's number entered, saved and reopened.
        [Theory]
        [InlineData(DeviceType.CPX230NWB, typeof(SmsModeViewModel))]
        [InlineData(DeviceType.EPX400, typeof(SmsModeTransmitterViewModel))]
        [InlineData(DeviceType.EPX400XC, typeof(SmsModeProfilesTransmitterViewModel))]
        public void SmsModePageChangeIsInTheSavedFile(DeviceType type, Type pageType)
        {
            NewConfiguration(type);
            SelectChannels(Resource.SmsMode);
            var page = Open(pageType);
            Change(Item<ListItemModel>(Server(page), Resource.PhoneNumber, "ServerGroup"), "+48600100200");
            var period = Item<ComboBoxTimeItemModel>(page, Resource.TestEventsPeriod, "ConnectionGroup");
            Change(period, null);
            var changed = Shown(period);

            Assert.True(Save(), ValidatorAssistant.FirstWrongField?.Text);

            var opened = Reopen(pageType);
            Appear(opened);
            Assert.Equal(changed, Shown(Item<ComboBoxTimeItemModel>(opened, Resource.TestEventsPeriod, "ConnectionGroup")));
            Assert.Equal("+48600100200", Shown(Item<ListItemModel>(Server(opened), Resource.PhoneNumber, "ServerGroup")));
        }

        // The summary shows the Wi-Fi backup server as the page leaves it, also when the primary server's address is cleared.
        [Fact]
        public void SummaryShowsTheWifiBackupServerTurnedOffWithThePrimaryAddressCleared()
        {
            NewConfiguration(DeviceType.CPX300W);
            SelectChannels(Resource.Wifi);
            var page = Open<WifiViewModel>();
            Item<CheckableListItemModel>(page, Resource.BackupServer, "ServersGroup").Checked = true;
            var fields = All(new[] { page.ServersGroup }).OfType<TextListItemModel>().ToList();
            foreach (var field in fields)
                field.Value = field.Text == Resource.Port ? "4711" : "127.0.0.2";
            var summary = Open<SummaryViewModel>();
            Assert.True(summary.WiFiBackupActive);

            Open<WifiViewModel>();
            fields.First().Value = "";
            Item<CheckableListItemModel>(page, Resource.BackupServer, "ServersGroup").Checked = false;
            Open<SummaryViewModel>();

            Assert.False(summary.WiFiBackupActive);
        }

        // The page that holds the SMS server's number: a profiles page holds it in its default profile.
        private static BaseViewModel Server(BaseViewModel page)
        {
            if (!(page is SmsModeProfilesTransmitterViewModel profiles))
                return page;
            var profile = Assert.Single(profiles.DefaultProfileViewModels);
            Appear(profile);
            return profile;
        }
    }
}
