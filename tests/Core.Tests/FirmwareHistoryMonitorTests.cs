using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using BrabeTia.Desktop.Services;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.History;
using GaltaLio.Domain.Monitor;
using GaltaLio.Domain.Monitor.MonitorEvents;
using GaltaLio.Exceptions;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Services.HistoryService;
using GaltaLio.Services.MonitorState;
using MvvmCross;
using MvvmCross.Navigation;
using MvvmCross.Plugin.Messenger;
using PanelStandIn;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels.CommunicationViewModels.ControlPanelStatusViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels.CommunicationViewModels.EventsHistoryViewModels;
using Xunit;

namespace Core.Tests
{
    [Collection("Process container")]
    public class FirmwareHistoryMonitorTests
    {
        private readonly ChosenFile picked = new ChosenFile();
        private readonly string folder = Directory.CreateTempSubdirectory().FullName;

        /// <summary>A CPX230NWB with room for its history ring.</summary>
        private static AlarmPanel Panel() => new AlarmPanel(0x00600400, 0x0002030E, 0x8000, 0, 0x00A1B2C3, "1234", "5678", memorySize: 0x20000);

        private HeadlessSetup Start(AlarmPanel panel)
        {
            var setup = HeadlessSetup.StartApp(panel, panel.InformationPort);
            Mvx.IoCProvider.RegisterSingleton<IWindowsDialogService>(picked);
            return setup;
        }

        private static T Until<T>(Func<T> value, int seconds = 60)
        {
            var end = DateTime.Now.AddSeconds(seconds);
            T result;
            while (EqualityComparer<T>.Default.Equals(result = value(), default) && DateTime.Now < end)
                Thread.Sleep(50);
            return result;
        }

        /// <summary>The user types the code into the code dialog the program shows.</summary>
        private static void Answer(HeadlessSetup setup, string code)
        {
            var dialog = Until(() => setup.Shown.OfType<PasswordDialogViewModel>().FirstOrDefault());
            setup.Shown.Remove(dialog);
            dialog.GeneralGroup.OfType<PasswordTextListItemModel>().Single().Value = code;
            dialog.RetryCommand();
        }

        /// <summary>A firmware image: its version text lies at offset 288.</summary>
        private static byte[] Image(string version)
        {
            var image = Enumerable.Range(0, 700).Select(i => (byte)(i * 7)).ToArray();
            var text = Encoding.ASCII.GetBytes("{\"v\":\"" + version + "\"}\0");
            text.CopyTo(image, 288);
            return image;
        }

        private string Pack(params (string key, byte[] image)[] files)
        {
            var path = Path.Combine(folder, "pack.efiz");
            using (var zip = ZipFile.Open(path, ZipArchiveMode.Create))
            {
                var manifest = "{\"Version\":\"1\",\"Familes\":[{\"Files\":[" + string.Join(",", files.Select(f => $"{{\"IdReferenceKey\":\"{f.key}\",\"FilePath\":\"{f.key}.efi2\",\"FirmwareVersion\":\"1.3.5\"}}")) + "]}]}";
                using (var writer = new StreamWriter(zip.CreateEntry("manifest.json").Open()))
                    writer.Write(manifest);
                foreach (var file in files)
                    using (var stream = zip.CreateEntry(file.key + ".efi2").Open())
                        stream.Write(file.image);
            }
            return path;
        }

        private async Task<FirmwareUpdateDesktopViewModel> Update(HeadlessSetup setup, string path, string code)
        {
            var vm = (FirmwareUpdateDesktopViewModel)Mvx.IoCProvider.Resolve<IFirmwareUpdateViewModel>();
            await Mvx.IoCProvider.Resolve<IMvxNavigationService>().Navigate(vm);
            vm.FilePath = path;
            vm.UpdateCommand();
            if (code != null)
                Answer(setup, code);
            Until(() => vm.IsFinished || vm.ErrorCaught && !vm.InProgress);
            return vm;
        }

        [Fact]
        public async Task FirmwareFileIsSentAfterTheFirmwareCodeAndThePanelRunsItsVersion()
        {
            var panel = Panel();
            var setup = Start(panel);
            var path = Path.Combine(folder, "cpx.efi2");
            File.WriteAllBytes(path, Image("1.3.5"));

            var vm = await Update(setup, path, "1234");

            Assert.True(vm.IsFinished, vm.ErrorText);
            Assert.Equal(Image("1.3.5"), panel.Firmware);
            Assert.Equal("00010385", panel.Info[AlarmPanel.FirmwareInfo]);
        }

        [Fact]
        public async Task FirmwarePackGivesThePanelTheImageOfItsReferenceKey()
        {
            var panel = Panel();
            panel.ReferenceKey = "CPX230NWB";
            var setup = Start(panel);

            var vm = await Update(setup, Pack(("LX20", Image("2.0.1")), ("CPX230NWB", Image("1.4.2"))), "1234");

            Assert.True(vm.IsFinished, vm.ErrorText);
            Assert.Equal(Image("1.4.2"), panel.Firmware);
            Assert.Equal("00010482", panel.Info[AlarmPanel.FirmwareInfo]);
        }

        [Fact]
        public async Task FirmwarePackForAnotherDeviceTypeIsRefused()
        {
            var panel = Panel();
            panel.ReferenceKey = "CPX230NWB";
            var setup = Start(panel);

            var vm = await Update(setup, Pack(("LX20", Image("2.0.1"))), null);

            Assert.False(vm.IsFinished);
            Assert.Equal(Resource.ProblemWithFirmwareUpdate, vm.ErrorText);
            Assert.Empty(panel.Firmware);
            Assert.Equal("00010080", panel.Info[AlarmPanel.FirmwareInfo]);
        }

        /// <summary>The panel logs power failures with numbers 1 to count (event class 0, type 30).</summary>
        private static void LogPowerFailures(AlarmPanel panel, int count)
        {
            for (var i = 1; i <= count; i++)
                panel.Log(0, new byte[] { 0, 30, (byte)i, 0, 0, 0, 0 });
        }

        private static async Task<EventsHistoryDesktopViewModel> ReadHistory(int expected)
        {
            Mvx.IoCProvider.Resolve<IAppConfigurationService>().SetServiceOrInstallerCode(0x00A1B2C3, DeviceType.CPX230NWB, "5678");
            var vm = (EventsHistoryDesktopViewModel)Mvx.IoCProvider.Resolve<IEventsHistoryViewModel>();
            await Mvx.IoCProvider.Resolve<IMvxNavigationService>().Navigate(vm);
            // The window's chart loads its plot when shown.
            ((EventsHistoryChartViewModel)vm.ChartViewModel).LoadDataPlot();
            vm.StartConnectionCommand();
            Until(() => vm.LogEvents.Count >= expected && !vm.IsReadingHistory);
            return vm;
        }

        [Fact]
        public async Task HistoryPagesBecomeNamedEventsSavedAsCsvAndElgAndImportedBack()
        {
            var panel = Panel();
            LogPowerFailures(panel, 200);
            Start(panel);

            var vm = await ReadHistory(200);
            picked.Path = Path.Combine(folder, "history.csv");
            await vm.SaveToFileCommand();
            picked.Path = Path.Combine(folder, "history.elg");
            await vm.SaveToFileCommand();
            var csv = (EventsHistoryDesktopViewModel)Mvx.IoCProvider.Resolve<IEventsHistoryViewModel>();
            await csv.ImportFromFile(Path.Combine(folder, "history.csv"));
            var elg = (EventsHistoryDesktopViewModel)Mvx.IoCProvider.Resolve<IEventsHistoryViewModel>();
            await elg.ImportFromFile(Path.Combine(folder, "history.elg"));

            Assert.Equal(200, vm.LogEvents.Count);
            Assert.Equal(vm.LogEvents.Count, ((EventsHistoryChartViewModel)vm.ChartViewModel).Series_Signal.Points.Count);
            Assert.Equal("Output 1 power failure", vm.LogEvents[0].Text);
            Assert.Equal(DeviceType.CPX230NWB, vm.Type);
            Assert.Equal(vm.LogEvents.Select(e => e.Text), csv.LogEvents.Select(e => e.Text));
            Assert.Equal(vm.LogEvents.Select(e => e.Text), elg.LogEvents.Select(e => e.Text));
            Assert.Equal(vm.SerialNumber, elg.SerialNumber);
        }

        // The events read page by page stand under one date header a day: the one over the day's newest event.
        [Fact]
        public async Task HistoryEventsStandUnderOneDateHeaderADayOverItsNewest()
        {
            var panel = Panel();
            LogPowerFailures(panel, 200);
            Start(panel);

            var vm = await ReadHistory(200);

            var shown = vm.FilteredLogEvents;
            Assert.Equal(shown.Where((e, i) => i == 0 || e.GroupDate != shown[i - 1].GroupDate), shown.Where(e => e.IsGroupStarter));
        }

        // With the date filter on, the start date cleared leaves the range open at its start.
        [Fact]
        public async Task HistoryDateFilterWithTheStartDateClearedKeepsTheEventsUpToTheEnd()
        {
            var panel = Panel();
            LogPowerFailures(panel, 3);
            Start(panel);
            var vm = await ReadHistory(3);

            vm.IsFilterDate = true;
            vm.FilterDateStart = null;

            Assert.Equal(3, vm.FilteredLogEvents.Count);
        }

        [Fact]
        public async Task HistoryReadStopsAtAPageWithABadCrc()
        {
            var panel = Panel();
            LogPowerFailures(panel, 200);
            // The first entry of the oldest page (its CRC follows the page header and the guard mark).
            panel.Memory[panel.HistoryStart + AlarmPanel.HistoryHeaderSize + 1] ^= 0xFF;
            Start(panel);

            var vm = await ReadHistory(1);
            Thread.Sleep(500);

            Assert.False(vm.IsReadingHistory);
            // The newest page is read; the oldest one ends the read.
            Assert.Equal(200 - 157, vm.LogEvents.Count);
            Assert.Equal("Output 158 power failure", vm.LogEvents[0].Text);
        }

        [Fact]
        public void HistoryPageCrcCoversEachEntrysSizeAndFrame()
        {
            var panel = Panel();
            LogPowerFailures(panel, 3);
            var history = new HistoryService(null, new CrcService());
            HistoryLogicalSector Page() => new BinarySerializeService().Deserialize<HistoryLogicalSector>(panel.Memory.Skip(panel.HistoryStart).Take(AlarmPanel.HistoryPageSize).ToArray());

            history.CheckPageCrc(Page());
            panel.Memory[panel.HistoryStart + AlarmPanel.HistoryHeaderSize + 9] ^= 0x01;
            Assert.Throws<WrongCrcException>(() => history.CheckPageCrc(Page()));
            panel.Memory[panel.HistoryStart] = 0xFF;
            Assert.Throws<HistoryOverridenException>(() => history.CheckPageCrc(Page()));
        }

        [Fact]
        public void MonitorFramesAreDecodedWithTheCodeAndOneWithABadCrcIsSkipped()
        {
            var panel = Panel();
            var port = panel.InformationPort;
            var state = new MonitorState(new CrcService(), new BinarySerializeService()) { DecryptionCode = "4321" };
            port.MonitorCode = "4321";
            port.OpenPort();
            panel.Report(0, new byte[] { 0, 30, 1, 0 });
            state.Feed(port.Read(), true);
            var first = Assert.IsType<EventMonitorEvent>(state.Consume());

            port.MonitorCode = state.DecryptionCode = null;
            port.OpenPort();
            panel.Report(0, new byte[] { 0, 30, 2, 0 });
            var bad = port.Read();
            bad[bad.Length - 1] ^= 0x80;
            panel.Report(0, new byte[] { 0, 30, 3, 0 });
            state.Feed(bad.Concat(port.Read()).ToArray(), true);

            Assert.Equal((30, 1), ((int)first.Type, (int)first.Number));
            Assert.Equal(3, Assert.IsType<EventMonitorEvent>(state.Consume()).Number);
            Assert.Null(state.Consume());
        }

        /// <summary>Opens the panel's state window and has the panel send its description, a power failure and a status until stopped.</summary>
        private static async Task<ControlPanelViewModel> Monitor(HeadlessSetup setup, AlarmPanel panel, string code, CancellationToken stop)
        {
            var vm = Mvx.IoCProvider.IoCConstruct<ControlPanelViewModel>();
            await Mvx.IoCProvider.Resolve<IMvxNavigationService>().Navigate(vm);
            _ = Task.Run(() =>
            {
                while (!stop.IsCancellationRequested)
                {
                    panel.Describe();
                    panel.Report(0, new byte[] { 0, 30, 1, 0 }, 20);
                    panel.Report(36, new byte[] { 1, 7, 2, 0x30, 0x33 }, 20);
                    Thread.Sleep(200);
                }
            });
            Answer(setup, code);
            return vm;
        }

        [Fact]
        public async Task PanelStateFillsWithTheUsersCodeAndItsLogIsSavedAndImported()
        {
            var panel = Panel();
            panel.InformationPort.MonitorCode = "4321";
            var setup = Start(panel);
            var stop = new CancellationTokenSource();

            var vm = await Monitor(setup, panel, "4321", stop.Token);
            var log = (ControlPanelLogDesktopViewModel)vm.LogViewModel;
            Until(() => log.LogEvents.Any() && vm.DevicesViewModel.Partitions.Any() && vm.StatusViewModel.Battery.Value > 0);
            stop.Cancel();
            vm.StopConnectionCommand();
            // The listening loop hands on the events it holds before it ends.
            Thread.Sleep(1000);
            picked.Path = Path.Combine(folder, "state.csv");
            log.SaveToFileCommand();
            var saved = File.ReadAllLines(picked.Path);
            var shown = log.LogEvents.Select(e => e.ToStringCSV()).ToList();
            // A device log holds the information port's raw stream as "RAW:" lines (its first bytes
            // decrypt only once the cipher has caught up, so it opens with a spare description).
            panel.InformationPort.Clear();
            panel.InformationPort.OpenPort();
            panel.Describe();
            panel.Describe();
            panel.Report(0, new byte[] { 0, 30, 7, 0 });
            picked.Path = Path.Combine(folder, "device.log");
            File.WriteAllText(picked.Path, "RAW: " + Convert.ToHexString(panel.InformationPort.Read()) + "\n");
            log.ImportLogCommand();
            Until(() => log.LogEvents.Any(e => !shown.Contains(e.ToStringCSV())));

            Assert.Equal(0x00A1B2C3u, vm.StatusViewModel.SerialNumber);
            Assert.Equal(13.104, vm.StatusViewModel.Battery.Value, 3);
            Assert.Equal(2, vm.DevicesViewModel.Partitions.Count);
            Assert.Equal(shown, saved);
            Assert.Equal("Output 7 power failure", Assert.Single(log.LogEvents).Text);
        }

        [Fact]
        public void EventsStreamedToALogFileAreWrittenAsText()
        {
            Start(Panel());
            var log = (ControlPanelLogDesktopViewModel)Mvx.IoCProvider.Resolve<IControlPanelLogViewModel>();
            picked.Path = Path.Combine(folder, "stream.log");
            log.IsFileLogging = true;
            var received = new LogEvent(DateTime.Now, LogEvent.GetMonitorEventFromClass(MonitorEventClass.Event))
            {
                EventClass = MonitorEventClass.Event, Text = "Output 7 power failure", ShowOnLog = true, SaveToFile = true
            };
            Mvx.IoCProvider.Resolve<IMvxMessenger>().Publish(new ReceivedSingleEventMessage(this, received));
            log.IsFileLogging = false;

            Assert.Equal(new[] { received.ToString() }, File.ReadAllLines(picked.Path));
        }

        [Fact]
        public async Task LogIsListedWhileTheListeningLoopAddsAnEvent()
        {
            var panel = Panel();
            Start(panel);
            var monitor = Mvx.IoCProvider.Resolve<IMonitorService>();
            async Task Receive(bool initDevice)
            {
                panel.Describe();
                panel.Report(0, new byte[] { 0, 30, 1, 0 });
                monitor.FeedRawData(panel.InformationPort.Read());
                await monitor.ForceConsumeEvents(null, null, initDevice);
            }
            panel.InformationPort.OpenPort();
            await Receive(true);
            await Receive(false);
            var before = monitor.GetLogEventsCount();

            var listed = new List<LogEvent>();
            foreach (var e in monitor.GetLogEvents(e => true))
            {
                listed.Add(e);
                if (listed.Count == 1)
                    await Receive(false);
            }

            Assert.Equal(before, listed.Count);
            Assert.True(monitor.GetLogEventsCount() > before);
        }

        [Fact]
        public async Task WrongMonitorCodeYieldsNoDecodedEvents()
        {
            var panel = Panel();
            panel.InformationPort.MonitorCode = "4321";
            var setup = Start(panel);
            var stop = new CancellationTokenSource();

            var vm = await Monitor(setup, panel, "1111", stop.Token);
            Thread.Sleep(2000);
            stop.Cancel();
            vm.StopConnectionCommand();

            Assert.Empty(((ControlPanelLogDesktopViewModel)vm.LogViewModel).LogEvents);
            Assert.Equal(0u, vm.StatusViewModel.SerialNumber);
        }
    }
}
