using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using BrabeTia.Desktop.Services;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Device;
using GaltaLio.Models;
using GaltaLio.Resources;
using MvvmCross;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;
using VALNOTEC.Config.Two.Core.Utils;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels;
using Xunit;
using Xunit.Abstractions;

namespace Core.Tests
{
    // The settings pages as the desktop runs them: a new configuration from a blank template, the page chosen in
    // the left menu, a value changed on it, the configuration saved as a .cmi file through the Save menu entry,
    // and the file opened again: the page built for the opened file shows the changed value.
    [Collection("Process container")]
    public class SettingsPagesTests : IDisposable
    {
        private readonly ITestOutputHelper _out;
        private readonly string _file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".cmi");
        private MainViewModel _main;

        public SettingsPagesTests(ITestOutputHelper o) { _out = o; }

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
        private class SaveTo : IWindowsDialogService
        {
            private readonly string _path;
            public SaveTo(string path) { _path = path; }
            public string GetPathToFileOpen(IEnumerable<string> filters, string defaultExt, string filePath = null) => _path;
            public string GetPathToFileSave(IEnumerable<string> filters, string defaultExt, string filePath = null) => _path;
        }

        // StartViewModel's New: NewConfigurationViewModel.NewConfigurationCommand with the chosen panel.
        private void NewConfiguration(DeviceType type)
        {
            var setup = HeadlessSetup.StartApp();
            Mvx.IoCProvider.RegisterSingleton<IWindowsDialogService>(new SaveTo(_file));
            _main = (MainViewModel)setup.Shown.Single();
            var newConfiguration = _main.RightMenuModelsDevice.OfType<MenuItemModel>().Select(m => m.Content).OfType<NewConfigurationViewModel>().Single();
            newConfiguration.NewConfigurationCommand(newConfiguration.ControlPanels.First(d => d.Type == type));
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
            _main.LeftMenuSelectedItem = item;
            var queue = (Queue<IContextUpdater>)typeof(MainViewModel).GetField("_updateQueue", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(_main);
            WindowHelper.WaitUntil(() => queue.Contains(item.Content as IContextUpdater), 10);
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
            return All(groups).OfType<TItem>().First(i => i.Text == text && i.IsVisible && (i is CheckableListItemModel || i is ComboBoxListItemModel || i is ComboBoxTimeItemModel || i is SliderListItemModel || i is NumericListItemModel || i is TextListItemModel));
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

        // One page of each family on a panel type that shows it: the item changed on the page is shown changed
        // on the page built for the saved and reopened file.
        [Theory]
        [InlineData(DeviceType.CPX230NWB, typeof(SmsSettingsViewModel), null, "OptionsGroup", nameof(Resource.CallBeforeSendingSms), null)]
        [InlineData(DeviceType.CPX200NB, typeof(SmsSettingsViewModel), null, "ValidityPeriodGroup", nameof(Resource.EventsSentToUser), null)]
        [InlineData(DeviceType.CPX300W, typeof(TcpIpMonitoringViewModel), null, "EventsGroup", "Input arm", null)]
        [InlineData(DeviceType.CPX200NB, typeof(SmsMonitoringViewModel), null, "EventsGroup", "Input tamper", null)]
        [InlineData(DeviceType.CPX230NWB, typeof(EventsModifiersViewModel), null, "SendWithAllTestsGroup", nameof(Resource.SignalQuality), null)]
        [InlineData(DeviceType.CPX300W, typeof(EthernetViewModel), nameof(Resource.Ethernet), "ConnectionGroup", nameof(Resource.TestEventsPeriod), null)]
        [InlineData(DeviceType.CPX300W, typeof(WifiViewModel), nameof(Resource.Wifi), "ConnectionGroup", nameof(Resource.IntervalBetweenSubsequentConnectionAttempts), null)]
        [InlineData(DeviceType.CPX230NWB, typeof(CellularNetworkViewModel), nameof(Resource.CellularNetwork), "ServersGroup", "APN", "internet.example")]
        [InlineData(DeviceType.CPX300W, typeof(CellularNetworkViewModel), nameof(Resource.CellularNetwork), "LinkControlGroup", "GPRS watchdog", null)]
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

            Assert.True(Save(), "wrong: " + BrabeTia.MvvmApp.Utils.ValidatorAssistant.FirstWrongField?.Text + " " + BrabeTia.MvvmApp.Utils.ValidatorAssistant.FirstWrongModel);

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
    }
}
