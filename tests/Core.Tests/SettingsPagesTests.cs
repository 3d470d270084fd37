using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using BrabeTia.Desktop.Services;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Device;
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
        private T Open<T>() where T : BaseViewModel
        {
            var item = _main.LeftMenuTabs.OfType<MenuItemBaseModel>().First(m => m.Content is T);
            _main.LeftMenuSelectedItem = item;
            var queue = (Queue<IContextUpdater>)typeof(MainViewModel).GetField("_updateQueue", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(_main);
            WindowHelper.WaitUntil(() => queue.Contains(item.Content as IContextUpdater), 10);
            Appear(item.Content);
            return (T)item.Content;
        }

        // The Save menu entry (Save As), with the file dialog answered.
        private bool Save()
        {
            var save = Mvx.IoCProvider.IoCConstruct<SaveConfigurationDesktopViewModel>();
            _main.SetContentCommand(new MenuItemModel { Content = save });
            return File.Exists(_file);
        }

        // Open: the saved file loaded through ConfigurationService, which builds the left menu anew.
        private T Reopen<T>() where T : BaseViewModel
        {
            Assert.True(Mvx.IoCProvider.Resolve<IConfigurationService>().LoadConfiguration(File.ReadAllBytes(_file), false, null, false).Result);
            return (T)_main.LeftMenuTabs.First(m => m.Content is T).Content;
        }

        // The page's list item shown under the given text.
        private static TItem Item<TItem>(BaseViewModel page, string text) where TItem : ListItemModel
        {
            var groups = page.GetType().GetProperties().Where(p => typeof(ListItemModel).IsAssignableFrom(p.PropertyType))
                .Select(p => (ListItemModel)p.GetValue(page)).Where(g => g != null);
            return All(groups).OfType<TItem>().First(i => i.Text == text);
        }

        private static IEnumerable<ListItemModel> All(IEnumerable<ListItemModel> items) =>
            items.SelectMany(i => new[] { i }.Concat(All(i.Items ?? new List<ListItemModel>())));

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
