using System.IO;
using System.Linq;
using System.Threading;
using BrabeTia.Desktop.Services;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.Users;
using GaltaLio.Services;
using MvvmCross;
using MvvmCross.Plugin.Messenger;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels.LeftMenuViewModels.CpxViewModels.HardwareViewModels.SmartHomeViewModels;
using Xunit;

namespace Core.Tests
{
    // Each test starts the app, makes a new configuration, edits one page as the left menu opens it,
    // saves through the save page and opens the saved .emi back.
    [Collection("Process container")]
    public class DevicesUsersSmartHomePagesTests
    {
        private HeadlessSetup _setup;
        private MainViewModel _main;
        private IDataContext _context;
        private AsyncVoidCall _click;

        // The save dialog's file picker: answers with a file in a new folder.
        private static void Wait(System.Func<bool> done) => Assert.True(SpinWait.SpinUntil(done, 60000));

        // The app as the desktop starts it, then NewConfigurationViewModel.NewConfigurationCommand.
        private ICpxDevice NewConfiguration(DeviceType type, PanelStandIn.AlarmPanel panel = null)
        {
            _setup = HeadlessSetup.StartApp(panel);
            _main = (MainViewModel)_setup.Shown.Single();
            var dialog = Mvx.IoCProvider.IoCConstruct<NewConfigurationViewModel>();
            dialog.NewConfigurationCommand(dialog.ControlPanels.First(d => d.Type == type));
            _context = Mvx.IoCProvider.Resolve<IDataContext>();
            return (ICpxDevice)_context.CurrentContext;
        }

        // A click on the page's left-menu entry: MainViewModel.SetContent (BeforeNavigate, then NavigateTo).
        private T Click<T>() where T : BaseViewModel
        {
            var page = (T)_main.LeftMenuTabs.OfType<MenuItemModel>().Single(m => m.Content is T).Content;
            _click = AsyncVoidCall.Start(() => _main.SetContent(_main.LeftMenuTabs.OfType<MenuItemModel>().Single(m => m.Content == page), true));
            return page;
        }

        // SetContent has ended: NavigateTo has shown the page and run the queued pages' UpdateContext.
        private T Opened<T>(T page) where T : BaseViewModel
        {
            Wait(() => _click.Ended && _setup.Shown.Contains(page));
            return page;
        }

        private T Open<T>() where T : BaseViewModel => Opened(Click<T>());

        // Leaving the page for the summary runs its UpdateContext; then the right menu's "Save as" (its
        // RenavigateAction, as MainViewModel.NavigateTo runs it) writes the file, which is opened back.
        private ICpxDevice SaveAndOpen()
        {
            Open<SummaryViewModel>();
            var picker = new ChosenFile { Path = Path.Combine(Directory.CreateTempSubdirectory().FullName, "saved.emi") };
            var save = new SaveConfigurationDesktopViewModel(Mvx.IoCProvider.Resolve<IConfigurationService>(), picker,
                new FileDesktopService(), Mvx.IoCProvider.Resolve<IDeviceService>(), _context);
            Assert.True((bool)save.RenavigateAction().Result);
            var emi = Mvx.IoCProvider.Resolve<IEmiService>().Deserialize(File.ReadAllBytes(picker.Path));
            var code = Mvx.IoCProvider.Resolve<IMemoryMapService>().GetParam<CpxInstallerCode>(_context.CurrentContext.Config).Value;
            var access = Mvx.IoCProvider.Resolve<IConfigurationService>().AccessToEmiFromCode(code, emi);
            return (ICpxDevice)Mvx.IoCProvider.Resolve<IDeviceService>().CreateNewDevice(emi, access.AuthorizationType, true);
        }

        private T Dialog<T>() => Assert.IsType<T>(_setup.Shown.Last());

        [Fact]
        public void WiredZoneRemovedAndAddedBackOnZonesAndDevicesIsInTheSavedFile()
        {
            NewConfiguration(DeviceType.CPX230NWB);
            var page = Open<ZonesAndDevicesViewModel>();
            var zone1 = page.ZonesAndDevicesViewModelsSortedAndFiltered.OfType<WiredInputViewModel>().Single(z => z.Input.Id == 0);

            page.RemoveElementsCommand(new[] { zone1 });
            Dialog<ConfirmationDialogViewModel>().Action1Command();
            Wait(() => !page.ZonesAndDevicesViewModelsSortedAndFiltered.Contains(zone1));
            page.AddZoneOrDeviceCommand();
            var dialog = Assert.IsAssignableFrom<AddZoneOrDeviceDialogBaseViewModel>(_setup.Shown.Last());
            dialog.WiredInputSelectedCommand();
            var zoneNumber = dialog.DeviceLineGroup.Items.OfType<ComboBoxListItemModel>().First(c => c.IsVisible);
            zoneNumber.SelectedItem = Assert.Single(zoneNumber.ComboBoxItems);
            dialog.DeviceLineGroup.Items.OfType<TextListItemModel>().Single().Value = "Hall";
            dialog.AddCommand();
            var saved = SaveAndOpen();

            Assert.Equal("Hall", saved.WiredInputs.Single(i => i.Id == 0).Name);
        }
    
        // The copy of the configuration kept on save, read and write holds a wired output's emergency buttons.
        [Fact]
        public void DeviceCopyKeepsAWiredOutputsEmergencyButtons()
        {
            var output = NewConfiguration(DeviceType.CPX230NWB).WiredOutputs.OfType<ICpxOutput>().First();
            output.IsEmergencyButtonFire = true;

            Assert.Equal(output, Mvx.IoCProvider.Resolve<IDeviceService>().GetDeviceClone(_context.CurrentContext).WiredOutputs.First());
        }

        // The wired output page stores its output as the factory's copy.
        [Fact]
        public void OutputPagesCopyKeepsTheSilentAlarmButton()
        {
            var output = NewConfiguration(DeviceType.CPX230NWB).WiredOutputs.OfType<ICpxOutput>().First();
            output.IsEmergencyButtonSilentAlarm = true;

            Assert.True(GaltaLio.Factories.OutputFactory.GetCpxWiredOutput(output).IsEmergencyButtonSilentAlarm);
        }

        // A wired output left with its silent alarm box unchecked carries no silent alarm in its emergency buttons section.
        [Fact]
        public void WiredOutputWithoutTheSilentAlarmHasNoSilentAlarmInItsSection()
        {
            var device = NewConfiguration(DeviceType.CPX300W);
            var output = Open<ZonesAndDevicesViewModel>().ZonesAndDevicesViewModelsSortedAndFiltered.OfType<WiredOutputViewModel>().First();
            Assert.False(output.Output.IsEmergencyButtonSilentAlarm);
            Open<SummaryViewModel>();

            var sections = device.WiredOutputs.OfType<ICpxOutput>().Single(o => o.Id == output.Output.Id).SnapLSections;
            var buttons = (OutputEmergency.EventButton)SectionValue.GetValueIfAny<int>(sections, SectionType.OutputData_EmergencyButtons);
            Assert.False(buttons.HasFlag(OutputEmergency.EventButton.Silent));
        }

        [Fact]
        public async System.Threading.Tasks.Task WiredZoneCannotBeAddedWhenEveryWiredLineIsTaken()
        {
            NewConfiguration(DeviceType.CPX230NWB);
            var page = Open<ZonesAndDevicesViewModel>();

            page.AddZoneOrDeviceCommand();
            var dialog = Assert.IsAssignableFrom<AddZoneOrDeviceDialogBaseViewModel>(_setup.Shown.Last());
            dialog.WiredInputSelectedCommand();

            Assert.False(dialog.IsValid);
            Assert.False(dialog.IsCorrectDevice);
            Assert.Equal(GaltaLio.Resources.Resource.AllInputZonesOccupied, dialog.ZonesInfo);
            await dialog.CloseCommand();
        }

        // The add dialog's wireless tab with a serial number typed in.
        private AddZoneOrDeviceDialogBaseViewModel AddWireless(ZonesAndDevicesViewModel page, string serialNumber)
        {
            page.AddZoneOrDeviceCommand();
            var dialog = Assert.IsAssignableFrom<AddZoneOrDeviceDialogBaseViewModel>(_setup.Shown.Last());
            dialog.WirelessDeviceSelectedCommand();
            dialog.SerialNumberGroup.Items.OfType<SerialTextListItemModel>().Single().Value = serialNumber;
            return dialog;
        }

        [Fact]
        public void WirelessDetectorAddedByItsSerialNumberIsInTheSavedFile()
        {
            NewConfiguration(DeviceType.CPX230NWB);
            var page = Open<ZonesAndDevicesViewModel>();

            var dialog = AddWireless(page, "1111111");
            Assert.True(dialog.IsCorrectDevice);
            dialog.DeviceLineGroup.Items.OfType<TextListItemModel>().Single(t => t.IsVisible).Value = "Hall";
            dialog.AddCommand();
            var saved = SaveAndOpen();

            var detector = Assert.Single(saved.WirelessInputs);
            Assert.Equal(0x1111111u, detector.WirelessDevice.SerialNumber);
            Assert.Equal("Hall", detector.Name);
        }

        [Fact]
        public void WirelessKeypadAddedToAPartitionIsInTheSavedFile()
        {
            NewConfiguration(DeviceType.CPX230NWB);
            var page = Open<ZonesAndDevicesViewModel>();

            var dialog = AddWireless(page, "9100001");
            Assert.True(dialog.IsCorrectDevice);
            var partition = dialog.DeviceLineGroup.Items.OfType<ComboBoxListItemModel>().Last(c => c.IsVisible);
            partition.SelectedItem = 2;
            dialog.AddCommand();
            var saved = SaveAndOpen();

            var keypad = Assert.Single(saved.WirelessInputs);
            Assert.Equal(0x9100001u, keypad.WirelessDevice.SerialNumber);
            Assert.True(keypad.Partitions[1]);
        }

        // A wireless keypad's response type is in the section that the write to the panel sends.
        [Fact]
        public void WirelessKeypadResponseTypeIsInItsWriteSection()
        {
            var device = NewConfiguration(DeviceType.CPX230NWB);
            var page = Open<ZonesAndDevicesViewModel>();
            AddWireless(page, "9100001").AddCommand();
            var keypad = page.ZonesAndDevicesViewModelsSortedAndFiltered.OfType<WirelessKeypadViewModel>().Single();
            keypad.GeneralOptionsGroup.Items.OfType<ComboBoxListItemModel>().Single(c => c.Text == GaltaLio.Resources.Resource.ResponseTypeZone).SelectedItem = GaltaLio.Domain.Inputs.InputResponseType.Delayed;
            Open<SummaryViewModel>();

            var section = device.WirelessInputs.Single().SnapLSections.Single(s => s.Type == GaltaLio.Domain.Snap.Packets.SectionType.InputData_ResponseType);
            Assert.Equal((byte)GaltaLio.Domain.Inputs.InputResponseType.Delayed, System.Convert.ToByte(section.Values[0]));
        }

        [Fact]
        public void RemoteAndSmartTagGivenToAUserAreInTheSavedFile()
        {
            NewConfiguration(DeviceType.CPX300W);
            var page = Open<ZonesAndDevicesViewModel>();
            var admin = _context.ObservableDevice.Users.Single(u => u.Category == UserCategoryType.Administrator);

            foreach (var serialNumber in new[] { "820000001", "810000001" })
            {
                var dialog = AddWireless(page, serialNumber);
                Assert.True(dialog.IsCorrectDevice);
                dialog.DeviceLineGroup.Items.OfType<ComboBoxListItemModel>().Single(c => c.IsVisible).SelectedItem = admin;
                dialog.AddCommand();
            }
            var saved = SaveAndOpen();

            Assert.Equal(admin.Id, Assert.Single(saved.RemoteControllers).User.Id);
            Assert.Equal(admin.Id, Assert.Single(saved.SmartTags).User.Id);
        }

        [Fact]
        public async System.Threading.Tasks.Task WirelessDeviceAlreadyInTheConfigurationIsRefused()
        {
            NewConfiguration(DeviceType.CPX230NWB);
            var page = Open<ZonesAndDevicesViewModel>();
            AddWireless(page, "1111111").AddCommand();

            var again = AddWireless(page, "1111111");

            Assert.False(again.IsCorrectDevice);
            Assert.Equal(GaltaLio.Resources.Resource.WirelessDeviceWithThisSerialNumberAlreadyExists, again.ZonesInfo);
            await again.CloseCommand();
        }

        [Fact]
        public void PartitionRemovedAndAddedBackWithAZoneAssignedIsInTheSavedFile()
        {
            NewConfiguration(DeviceType.CPX300W);
            var page = Open<PartitionsViewModel>();
            var last = page.PartitionViewModels.OrderBy(p => p.Partition.Id).Last();

            var removed = false;
            using var token = Mvx.IoCProvider.Resolve<IMvxMessenger>().Subscribe<PartitionsChangedMessage>(m => removed |= m.Sender == page);
            page.RemovePartitionsCommand(new[] { last });
            Dialog<RemoveItemsDialogViewModel>().OpenCommand();
            Wait(() => removed);
            page.AddPartitionCommand();
            var partition = page.PartitionViewModels.Single(p => p.Partition.Id == last.Partition.Id);
            Assert.NotSame(last, partition);
            partition.AddDeviceCommand();
            var dialog = Dialog<AddDeviceToPartitionViewModel>();
            var zone1 = dialog.DevicesListGroup.OfType<CheckableListItemModel>().First();
            zone1.Checked = true;
            dialog.AddCommand();
            Wait(() => partition.ConnectedDevicesViewModels.Count > 0);
            var saved = SaveAndOpen();

            var id = partition.Partition.Id;
            Assert.Contains(saved.Partitions, p => p.Id == id);
            Assert.True(saved.WiredInputs.Single(i => i.Id == 0).Partitions[id]);
        }

        private string AdminCode => _context.ObservableDevice.Users.Single(u => u.Category == UserCategoryType.Administrator).Code;

        [Fact]
        public async System.Threading.Tasks.Task UsersPageStaysClosedOnAWrongAdminCode()
        {
            NewConfiguration(DeviceType.CPX200NB);
            var page = Click<UsersViewModel>();

            var check = Dialog<AccessToModifyUsersDialogViewModel>();
            check.Value = AdminCode == "1234" ? "4321" : "1234";
            check.OpenCommand();

            Assert.True(check.ErrorVisible);
            Assert.DoesNotContain(page, _setup.Shown);
            await check.CloseCommand();
            Assert.DoesNotContain(page, _setup.Shown);
        }

        private UsersViewModel OpenUsersPage()
        {
            NewConfiguration(DeviceType.CPX200NB);
            var page = Click<UsersViewModel>();
            var check = Dialog<AccessToModifyUsersDialogViewModel>();
            check.Value = AdminCode;
            check.OpenCommand();
            Opened(page);
            return page;
        }

        [Fact]
        public void UserAddedWithItsCodeIsInTheSavedFile()
        {
            var page = OpenUsersPage();

            page.AddUserCommand();
            var user = page.UserViewModels.Last();
            user.GeneralOptionsGroup.Items.OfType<PasswordTextListItemModel>().Single().Value = "2580";
            var saved = SaveAndOpen();

            Assert.Equal("2580", saved.Users.Single(u => u.Id == user.User.Id).Code);
        }
    
        // A user's code shorter than the panel's code length is checked like the other pages' fields: the save stops.
        [Fact]
        public void UserWithAShortCodeStopsTheSave()
        {
            var page = OpenUsersPage();

            page.AddUserCommand();
            var code = page.UserViewModels.Last().GeneralOptionsGroup.Items.OfType<PasswordTextListItemModel>().Single();
            // Text typed in the box is kept as it is and checked at the save.
            code.SetAnyValue("25");
            Open<SummaryViewModel>();
            var picker = new ChosenFile { Path = Path.Combine(Directory.CreateTempSubdirectory().FullName, "saved.emi") };
            var save = new SaveConfigurationDesktopViewModel(Mvx.IoCProvider.Resolve<IConfigurationService>(), picker,
                new FileDesktopService(), Mvx.IoCProvider.Resolve<IDeviceService>(), _context);

            Assert.False((bool)save.RenavigateAction().Result);
            Assert.False(File.Exists(picker.Path));
        }

        [Fact]
        public void SmartHomeRuleWithATimetableTriggerIsInTheSavedFile()
        {
            NewConfiguration(DeviceType.CPX300W);
            var rules = Open<SmartHomeDesktopViewModel>().SmartHomeRulesViewModel;

            rules.AddRuleCommand();
            var rule = rules.SmartHomeRuleViewModels.Single();
            rule.GeneralOptionsGroup.Items.OfType<TextListItemModel>().First().Value = "Evening";
            rule.EditTriggersCommand();
            var triggers = Dialog<SmartHomeEditTriggersViewModel>();
            triggers.AddTimetableCommand();
            var timetable = triggers.TimetableViewModels.Single();
            timetable.Time.Time = new System.DateTime(2026, 1, 1, 19, 30, 0);
            timetable.DaysOfWeekListItem.DaysOfWeek.First(d => d.DayOfWeek == System.DayOfWeek.Friday).IsSelected = true;
            triggers.SaveCommand();
            Wait(() => rule.Triggers.Count == 1);
            var saved = SaveAndOpen();

            var savedRule = Assert.Single(saved.SmartHomeConfiguration.Rules);
            Assert.Equal("Evening", savedRule.Name);
            Assert.Single(savedRule.Events);
        }

        [Fact]
        public void SmartHomeRulesStopAtThePanelsSectorCount()
        {
            NewConfiguration(DeviceType.CPX300W);
            var rules = Open<SmartHomeDesktopViewModel>().SmartHomeRulesViewModel;

            for (var i = 0; i <= _context.CurrentContext.Counts.SmartHomeAvailableSectors; i++)
                rules.AddRuleCommand();

            Assert.Equal(_context.CurrentContext.Counts.SmartHomeAvailableSectors, rules.SmartHomeRuleViewModels.Count);
        }
    }
}
