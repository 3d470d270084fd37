using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using BrabeTia.Desktop.Services;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Services;
using GaltaLio.Domain.Device;
using GaltaLio.Models;
using GaltaLio.Resources;
using MvvmCross;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;
using VALNOTEC.Config.Two.Core.Utils;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels;
using Xunit;

namespace Core.Tests
{
    // The settings pages as the desktop runs them: a new configuration from a blank template, the page chosen in
    // the left menu, a value changed on it, the configuration saved as a .cmi file through the Save menu entry,
    // and the file opened again: the page built for the opened file shows the changed value.
    [Collection("Process container")]
    public partial class SettingsPagesTests : IDisposable
    {
        private readonly string _file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".cmi");
        private MainViewModel _main;
        private HeadlessSetup _setup;

        // The pages of this test leave the messenger with their main view model, before the next test starts the app.
        public void Dispose() => File.Delete(_file);

        // The connection channels dialog of the left menu: the chosen channels ticked and saved.
        private void SelectChannels(params string[] channels)
        {
            var node = _main.LeftMenuTabs.OfType<MenuNodeModel>().First(m => m.Content is ConnectionChannelsBaseViewModel);
            _main.SetContentCommand(node);
            var dialog = (ConnectionChannelsBaseViewModel)node.Content;
            Appear(dialog);
            foreach (var channel in channels)
                dialog.ChannelsGroup.Items.OfType<CheckableListItemModel>().Single(i => i.Text == channel).Checked = true;
            dialog.SaveCommand();
        }

        // The save dialog: the user picks the test's file.
        // StartViewModel's New: NewConfigurationViewModel.NewConfigurationCommand with the chosen device.
        private void NewConfiguration(DeviceType type)
        {
            _setup = HeadlessSetup.StartApp();
            Mvx.IoCProvider.RegisterSingleton<IWindowsDialogService>(new ChosenFile { Path = _file });
            _main = (MainViewModel)_setup.Shown.Single();
            var newConfiguration = _main.RightMenuModelsDevice.OfType<MenuItemModel>().Select(m => m.Content).OfType<NewConfigurationViewModel>().Single();
            newConfiguration.NewConfigurationCommand(newConfiguration.ControlPanels.Concat(newConfiguration.Transmitters).First(d => d.Type == type));
            Appear((BaseViewModel)_main.LeftMenuSelectedItem.GetType().GetProperty("Content").GetValue(_main.LeftMenuSelectedItem));
        }

        // What the window does when it shows a page's view (the test's presenter only records it).
        private static void Appear(BaseViewModel page)
        {
            page.ViewAppearing();
            page.ViewAppeared();
        }

        // Chooses the page in the left menu; the page is queued to write its fields when it is left or saved.
        private T Open<T>() where T : BaseViewModel => (T)Open(typeof(T));

        private BaseViewModel Open(Type pageType)
        {
            var item = _main.LeftMenuTabs.OfType<MenuItemModel>().First(m => pageType.IsInstanceOfType(m.Content));
            // The selection runs SetContent, which has ended when NavigateTo has run the queued pages' UpdateContext.
            var click = AsyncVoidCall.Start(() => _main.LeftMenuSelectedItem = item);
            Assert.True(SpinWait.SpinUntil(() => click.Ended, 60000));
            Appear(item.Content);
            return item.Content;
        }

        // The Save menu entry (Save As), with the file dialog answered.
        private bool Save()
        {
            var save = Mvx.IoCProvider.IoCConstruct<SaveConfigurationDesktopViewModel>();
            _main.SetContentCommand(new MenuItemModel { Content = save });
            return File.Exists(_file);
        }

        // Open: the saved file loaded through ConfigurationService, which builds the left menu anew.
        private T Reopen<T>() where T : BaseViewModel => (T)Reopen(typeof(T));

        private BaseViewModel Reopen(Type pageType)
        {
            Assert.True(Mvx.IoCProvider.Resolve<IConfigurationService>().LoadConfiguration(File.ReadAllBytes(_file), false, null, false).Result);
            return _main.LeftMenuTabs.Select(m => m.Content).First(pageType.IsInstanceOfType);
        }

        // The page's first visible list item shown under the given text (in the given group).
        private static TItem Item<TItem>(BaseViewModel page, string text, string group = null) where TItem : ListItemModel
        {
            var groups = page.GetType().GetProperties().Where(p => typeof(ListItemModel).IsAssignableFrom(p.PropertyType) && (group == null || p.Name == group))
                .Select(p => (ListItemModel)p.GetValue(page)).Where(g => g != null);
            return All(groups).OfType<TItem>().First(i => i.Text == text && i.IsVisible && (i is CheckableListItemModel || i is ComboBoxListItemModel || i is ComboBoxTimeItemModel || i is SliderListItemModel || i is NumericListItemModel || i is TextListItemModel || i is PasswordTextListItemModel));
        }

        private static string Text(string resourceName) => (string)typeof(Resource).GetProperty(resourceName)?.GetValue(null) ?? resourceName;

        // What the user does on an item: a box toggled, another choice picked, another number or the given text entered.
        private static void Change(ListItemModel item, string text)
        {
            switch (item)
            {
                case CheckableListItemModel box: box.Checked = !box.Checked; break;
                case ComboBoxListItemModel list: list.SelectedItem = list.ComboBoxItems.First(i => !Equals(i, list.SelectedItem)); break;
                case ComboBoxTimeItemModel time: time.SelectedItem = time.ComboBoxItems.First(i => !Equals(i, time.SelectedItem) && !Equals(i, TimeElement.CUSTOM)); break;
                case SliderListItemModel slider: slider.Value = slider.Value == slider.Min ? slider.Max : slider.Min; break;
                case NumericListItemModel number: number.Value = number.Value == number.Min ? number.Max : number.Min; break;
                case TextListItemModel field: field.Value = text; break;
            }
        }

        private static object Shown(ListItemModel item) => item switch
        {
            CheckableListItemModel box => box.Checked,
            ComboBoxListItemModel list => list.SelectedItem,
            ComboBoxTimeItemModel time => time.SelectedItem,
            SliderListItemModel slider => slider.Value,
            NumericListItemModel number => number.Value,
            TextListItemModel field => field.Value,
            _ => null
        };

        private static IEnumerable<ListItemModel> All(IEnumerable<ListItemModel> items, HashSet<ListItemModel> seen = null)
        {
            seen = seen ?? new HashSet<ListItemModel>();
            foreach (var item in items.Where(seen.Add))
            {
                yield return item;
                foreach (var child in All(item.Items ?? new List<ListItemModel>(), seen))
                    yield return child;
            }
        }

        // One page of each family on a panel or transmitter type that shows it: the item changed on the page is shown changed
        // on the page built for the saved and reopened file.
        [Theory]
        [InlineData(DeviceType.CPX230NWB, typeof(SmsSettingsViewModel), null, "OptionsGroup", nameof(Resource.CallBeforeSendingSms), null)]
        [InlineData(DeviceType.CPX200NB, typeof(SmsSettingsViewModel), null, "ValidityPeriodGroup", nameof(Resource.EventsSentToUser), null)]
        [InlineData(DeviceType.CPX300W, typeof(TcpIpMonitoringViewModel), null, "EventsGroup", "Input 1 arm", null)]
        [InlineData(DeviceType.CPX200NB, typeof(SmsMonitoringViewModel), null, "EventsGroup", "Input 1 tamper", null)]
        [InlineData(DeviceType.CPX230NWB, typeof(EventsModifiersViewModel), null, "SendWithAllTestsGroup", nameof(Resource.SignalQuality), null)]
        [InlineData(DeviceType.CPX300W, typeof(EthernetViewModel), nameof(Resource.Ethernet), "ConnectionGroup", nameof(Resource.TestEventsPeriod), null)]
        [InlineData(DeviceType.CPX300W, typeof(WifiViewModel), nameof(Resource.Wifi), "ConnectionGroup", nameof(Resource.IntervalBetweenSubsequentConnectionAttempts), null)]
        [InlineData(DeviceType.CPX230NWB, typeof(CellularNetworkViewModel), nameof(Resource.CellularNetwork), "ServersGroup", "APN", "internet.example")]
        [InlineData(DeviceType.CPX300W, typeof(CellularNetworkViewModel), nameof(Resource.CellularNetwork), "LinkControlGroup", "GPRS watchdog", null)]
        [InlineData(DeviceType.WX2NB, typeof(TransmitterSettingsViewModel), null, "CommunicationStabilityGroup", nameof(Resource.ReportPowerFailureLongerThan), null)]
        [InlineData(DeviceType.WX2NB, typeof(TransmitterTcpIpMonitoringViewModel), null, "DualPathGroup", nameof(Resource.ConnectivityTestPeriodBackupChannel), null)]
        [InlineData(DeviceType.LX2NB, typeof(SmsSettingsTransmitterViewModel), null, "LimitsGroup", nameof(Resource.Active), null)]
        public void PageChangeIsInTheSavedFile(DeviceType type, Type pageType, string channel, string group, string text, string value)
        {
            NewConfiguration(type);
            if (channel != null)
                SelectChannels(Text(channel));
            var page = Open(pageType);
            if (channel != null)
            {
                // A channel page is saved only with its primary server filled in.
                Change(Item<ListItemModel>(page, Resource.Address, "ServersGroup"), "127.0.0.2");
                Change(Item<ListItemModel>(page, Resource.Port, "ServersGroup"), "4711");
            }
            var item = Item<ListItemModel>(page, Text(text), group);
            var before = Shown(item);
            Change(item, value);
            var changed = Shown(item);
            Assert.NotEqual(before, changed);

            Assert.True(Save(), ValidatorAssistant.FirstWrongField?.Text);

            var opened = Reopen(pageType);
            Appear(opened);
            Assert.Equal(changed, Shown(Item<ListItemModel>(opened, Text(text), group)));
            if (channel != null)
                Assert.Equal("127.0.0.2", Shown(Item<ListItemModel>(opened, Resource.Address, "ServersGroup")));
        }

        [Fact]
        public void ControlPanelSettingsChangeIsInTheSavedFile()
        {
            NewConfiguration(DeviceType.CPX300W);
            var page = Open<ControlPanelSettingsViewModel>();
            var premises = Item<CheckableListItemModel>(page, Resource.PremisesArming);
            var was = premises.Checked;
            premises.Checked = !was;
            Item<NumericListItemModel>(page, Resource.AccessCodeLength).Value = 6;

            Assert.True(Save());

            var opened = Reopen<ControlPanelSettingsViewModel>();
            Assert.NotSame(page, opened);
            Assert.Equal(!was, Item<CheckableListItemModel>(opened, Resource.PremisesArming).Checked);
            Assert.Equal(6, Item<NumericListItemModel>(opened, Resource.AccessCodeLength).Value);
        }

        // A lock ticked on the panel settings page is listed on the summary of the reopened file.
        [Fact]
        public void LockOfTheReopenedFileIsOnTheSummary()
        {
            NewConfiguration(DeviceType.CPX300W);
            Item<CheckableListItemModel>(Open<ControlPanelSettingsViewModel>(), Resource.PremisesArming).Checked = true;

            Assert.True(Save());

            Reopen<ControlPanelSettingsViewModel>();
            Assert.Contains(Resource.PremisesArming, Open<SummaryViewModel>().Locks);
        }

        // Remote user management toggled on a panel without an administrator while an admin code is kept: the admin code
        // is asked for, and the box goes back when the dialog is closed.
        [Fact]
        public async System.Threading.Tasks.Task RemoteUserManagementWithoutAnAdministratorAsksForTheAdminCode()
        {
            NewConfiguration(DeviceType.CPX300W);
            var users = Mvx.IoCProvider.Resolve<IDataContext>().ObservableDevice.Users;
            users.Remove(users.Single(u => u.Category == GaltaLio.Domain.Users.UserCategoryType.Administrator));
            Mvx.IoCProvider.Resolve<IAppConfigurationService>().SetAdminCode("1111");
            var box = Item<CheckableListItemModel>(Open<ControlPanelSettingsViewModel>(), Resource.UsersRemoteManagementEnable);
            var was = box.Checked;

            AsyncVoidCall.Start(() => box.Checked = !was);
            await Assert.IsType<AccessToModifyUsersDialogViewModel>(_setup.Shown.Last()).CloseCommand();
            Assert.True(SpinWait.SpinUntil(() => box.Checked == was, 10000));
        }

        // The SMS settings page's Add notification: the dialog takes a number and the chosen events, the page lists the
        // notification, and the saved file carries it.
        [Fact]
        public void SmsNotificationAddedOnTheSmsPageIsInTheSavedFile()
        {
            NewConfiguration(DeviceType.CPX230NWB);
            var page = Open<SmsSettingsViewModel>();

            page.AddSmsNotificationCommand();
            var dialog = _setup.Shown.OfType<AddSmsNotificationDialogViewModel>().Single();
            Assert.False(dialog.IsValid);
            ((PhoneNumberListItemModel)dialog.PhoneNumberGroup.Single()).Value = "+48600100200";
            Assert.True(dialog.IsValid);
            dialog.EventsGroup.OfType<MonitoringGroupListItemModel>().First().CheckedObservable = true;
            dialog.AddCommand();
            WindowHelper.WaitUntil(() => page.SmsNotifications.Count == 1, 10);

            Assert.True(Save());

            var notification = Assert.Single(Reopen<SmsSettingsViewModel>().SmsNotifications);
            Assert.Equal("+48600100200", notification.PhoneNumber);
            Assert.Contains(true, notification.EventsState.Values);
        }

        // The search box: each page adds what matches, the search view lists it, and choosing a result opens its page.
        [Fact]
        public void SearchFindsAnItemOnASettingsPageAndOpensThePage()
        {
            NewConfiguration(DeviceType.CPX300W);
            SelectChannels(Resource.Ethernet);

            _main.FilterText = Resource.CallBeforeSendingSms.ToUpper();

            var search = _setup.Shown.OfType<SearchViewModel>().Single();
            var found = search.SearchedElementsGroups.SelectMany(g => g.SearchedElements).ToList();
            var element = found.Single(e => e.Item is CheckableListItemModel box && box.Text == Resource.CallBeforeSendingSms);
            Assert.IsType<SmsSettingsViewModel>(element.ViewModel);
            search.NavigateToSelectedItemCommand(element);
            WindowHelper.WaitUntil(() => _main.LeftMenuSelectedItem != null, 10);
            Assert.Same(element.ViewModel, ((MenuItemModel)_main.LeftMenuSelectedItem).Content);
            Assert.Same(element, SearchAssistant.SearchedElement);

            // A channel page adds its items only while its channel is chosen.
            _main.FilterText = Resource.Address;
            search = _setup.Shown.OfType<SearchViewModel>().Last();
            var pages = search.SearchedElementsGroups.SelectMany(g => g.SearchedElements).Select(e => e.ViewModel).ToList();
            search.CloseCommand();
            Assert.Contains(pages, p => p is EthernetViewModel);
            Assert.DoesNotContain(pages, p => p is WifiViewModel);
        }

        // Validation: a field outside its rule is shown invalid, the save stops before the file dialog, and the page
        // holding the field is chosen in the menu.
        [Fact]
        public void ValueOutsideItsRuleStopsTheSaveAndLeadsToItsPage()
        {
            NewConfiguration(DeviceType.CPX300W);
            SelectChannels(Resource.Ethernet);
            var page = Open<EthernetViewModel>();
            Item<TextListItemModel>(page, Resource.Address, "ServersGroup").Value = "127.0.0.2";
            var port = Item<TextListItemModel>(page, Resource.Port, "ServersGroup");
            port.Value = "70000";
            Open<SummaryViewModel>();

            Assert.False(Save());

            Assert.False(port.Validates);
            Assert.Same(port, ValidatorAssistant.FirstWrongField);
            Assert.Same(page, ((MenuItemModel)_main.LeftMenuSelectedItem).Content);
        }

        // A field the page hides (the backup server while it is off) is not checked, whatever it holds.
        [Fact]
        public void HiddenFieldOutsideItsRuleDoesNotStopTheSave()
        {
            NewConfiguration(DeviceType.CPX300W);
            SelectChannels(Resource.Ethernet);
            var page = Open<EthernetViewModel>();
            Item<TextListItemModel>(page, Resource.Address, "ServersGroup").Value = "127.0.0.2";
            Item<TextListItemModel>(page, Resource.Port, "ServersGroup").Value = "4711";
            var backup = Item<CheckableListItemModel>(page, Resource.BackupServer, "ServersGroup");
            backup.Checked = true;
            var backupPort = All(backup.Items).OfType<TextListItemModel>().Concat(All(new[] { page.ServersGroup }).OfType<TextListItemModel>())
                .First(i => i.Text == Resource.Port && i.IsVisible && i.Value == "");
            backupPort.Value = "port";
            backup.Checked = false;

            Assert.False(backupPort.IsVisible);
            Assert.True(Save());
        }

        // A code field takes no text outside its rule as its value; text typed in the box is written by UpdateContext
        // only without validation, with validation the stored code stays.
        [Fact]
        public void UpdateContextWritesAFieldOutsideItsRuleOnlyWithoutValidation()
        {
            NewConfiguration(DeviceType.CPX200NB);
            var page = Open<ControlPanelSettingsViewModel>();
            var context = Mvx.IoCProvider.Resolve<IDataContext>().CurrentContext;
            var memoryMap = Mvx.IoCProvider.Resolve<IMemoryMapService>();
            var stored = memoryMap.GetParam<CpxInstallerCode>(context.Config).Value;
            var code = Item<PasswordTextListItemModel>(page, Resource.InstallerCode);
            code.Value = "12x";
            Assert.Equal(stored, code.Value);
            // Text typed in the box is kept as it is and checked at the save.
            code.SetAnyValue("12x");
            Assert.False(code.FieldValidates());

            page.UpdateContext(context);
            Assert.Equal(stored, memoryMap.GetParam<CpxInstallerCode>(context.Config).Value);

            page.UpdateContext(context, false);
            Assert.Equal("12x", memoryMap.GetParam<CpxInstallerCode>(context.Config).Value);
        }
    }
}
