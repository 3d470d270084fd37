/*
 * Builds the device summary page: identity and version strings, lock and extension-module lists,
 * used and maximum counts for users, devices, outputs and partitions, and the state of each
 * monitoring channel. Every figure is copied into a property by RefreshSummary, which runs the
 * refresh groups whose flags are set on the incoming message and then raises change notifications
 * for all properties. RefreshSummary runs on each RefreshSummaryMessage and on every
 * ViewAppearing. ViewAppearing also sets the installer-mode flag and DeviceProperties, which
 * RefreshMain and RefreshDevices read. The dual-SIM flag chooses the wording of the cellular and
 * SMS descriptions. A NewConfigurationMessage sets it from the global options parameter, and
 * ViewAppearing sets it from the observable device.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.DataContext;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.ConnectionChannel;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross.Plugin.Messenger;
using MvvmCross.ViewModels;
using ConnectionChannelTypes = GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SummaryViewModel : BrabeTia.MvvmApp.ViewModels.BaseViewModel
    {
        #region services

        private readonly IInputService _inputService;
        private readonly IRemoteControllerService _remoteControllerService;
        private readonly IWiredOutputService _wiredOutputService;
        private readonly ISmartTagService _smartTagService;
        private readonly IDataContext _context;
        private readonly IFirmwareService _firmwareService;
        private readonly IMemoryMapService _memoryMapService;

        #endregion services

        #region General Parameters Properties

        // Ethernet
        public bool EthernetPrimaryActive { get; private set; }
        public bool EthernetBackupActive { get; private set; }
        public string EthernetPrimaryServer { get; private set; }
        public string EthernetBackupServer { get; private set; }
        /// <summary>
        /// A channel counts as shown when either its primary or its backup server passed the checks
        /// in its refresh method.
        /// </summary>
        public bool EthernetActive => EthernetPrimaryActive || EthernetBackupActive;

        // Wifi
        public bool WiFiPrimaryActive { get; private set; }
        public bool WiFiBackupActive { get; private set; }
        public string WiFiPrimaryServer { get; private set; }
        public string WiFiBackupServer { get; private set; }
        public bool WiFiActive => WiFiPrimaryActive || WiFiBackupActive;

        // Sms
        public bool SmsModePrimaryActive { get; private set; }
        public bool SmsModeBackupActive { get; private set; }
        public string SmsModePrimaryPhoneNumber { get; private set; }
        public string SmsModeBackupPhoneNumber { get; private set; }
        /// <summary>
        /// On a dual-SIM device the two SMS entries are labelled as the two SIMs instead of primary
        /// and backup server.
        /// </summary>
        public string SmsModePrimaryDescription => IsDualSim ? Resource.SIM1 : Resource.PrimaryServer;
        public string SmsModeBackupDescription => IsDualSim ? Resource.SIM2 : Resource.BackupServer;
        public bool SmsModeActive => SmsModePrimaryActive || SmsModeBackupActive;

        /// <summary>
        /// Backing field that ViewAppearing writes directly, skipping the setter's notifications;
        /// the description texts still update through the RaiseAllPropertiesChanged that follows.
        /// </summary>
        private bool _IsDualSim;

        // Cellular
        public bool CellularPrimaryActive { get; private set; }
        public bool CellularBackupActive { get; private set; }
        public string CellularPrimaryServer { get; private set; }
        public string CellularBackupServer { get; private set; }

        /// <summary>
        /// With dual SIM the "{0}" placeholder in the server template is replaced by the SIM1
        /// label; otherwise the plain primary-server label is used.
        /// </summary>
        public string CellularPrimaryDescription =>
            !IsDualSim
                ? Resource.PrimaryServer
                : Resource.ServerTemplate.Replace("{0}", Resource.SIM1);

        public string CellularBackupDescription =>
            !IsDualSim
                ? Resource.BackupServer
                : Resource.ServerTemplate.Replace("{0}", Resource.SIM2);

        public bool CellularActive => CellularPrimaryActive || CellularBackupActive;

        private bool IsDualSim
        {
            get => _IsDualSim;
            // The four description properties are computed from this flag, so each of them is
            // notified whenever the flag changes.
            set
            {
                _IsDualSim = value;
                RaisePropertyChanged(nameof(CellularPrimaryDescription));
                RaisePropertyChanged(nameof(CellularBackupDescription));

                RaisePropertyChanged(nameof(SmsModePrimaryDescription));
                RaisePropertyChanged(nameof(SmsModeBackupDescription));
            }
        }

        #endregion General Parameters Propertie

        #region Devices Current and Max

        public int DetectorsCurrent { get; private set; }
        public int DetectorsMax { get; private set; }
        public int DetectorsPircamCurrent { get; private set; }
        public int DetectorsPircamMax { get; private set; }
        public int ZonesCurrent { get; private set; }
        public int ZonesMax { get; private set; }
        public int KeypadsCurrent { get; private set; }
        public int KeypadsMax { get; private set; }
        public int SirensCurrent { get; private set; }
        public int SirensMax { get; private set; }
        public int UsersCurrent { get; private set; }
        public int UsersMax { get; private set; }
        public int RemotesCurrent { get; private set; }
        public int RemotesMax { get; private set; }
        public int SmartTagsCurrent { get; private set; }
        public int SmartTagsMax { get; private set; }
        public int SmartDevicesCurrent { get; private set; }
        public int SmartDevicesMax { get; private set; }

        #endregion Devices Current and Max

        /// <summary>
        /// The total bars add groups in a fixed order: detectors and keypads, then PIR-camera
        /// detectors, then sirens.
        /// </summary>
        public int TotalCurrentTwoGroups => DetectorsCurrent + KeypadsCurrent;

        public int TotalCurrentThreeGroups => DetectorsCurrent + KeypadsCurrent + DetectorsPircamCurrent;

        public int TotalCurrentFourGroups => DetectorsCurrent + KeypadsCurrent + DetectorsPircamCurrent + SirensCurrent;
        public string Model { get; private set; }
        public string SerialNumber { get; private set; }
        public string Firmware { get; private set; }
        public string Hardware { get; private set; }
        public string Modules { get; private set; }
        public string Locks { get; private set; }
        public int WiredInputsCurrent { get; private set; }
        public int WiredInputsMax { get; private set; }
        public int WiredOutputsCurrent { get; private set; }
        public int WiredOutputsMax { get; private set; }
        public int PartitionsCurrent { get; private set; }
        public int PartitionsMax { get; private set; }
        public bool IsInstallerMode { get; private set; }
        public DeviceProperties DeviceProperties { get; private set; }
        /// <summary>
        /// Set in ViewAppearing from the device's wireless support flags.
        /// </summary>
        public bool ShowTotalProgressBar { get; set; }

        public SummaryViewModel(IInputService inputService,
            IWiredOutputService wiredOutputService,
            ISmartTagService smartTagService,
            IDataContext context,
            IFirmwareService firmwareService,
            IRemoteControllerService remoteControllerService,
            IMemoryMapService memoryMapService)
        {
            _inputService = inputService;
            _wiredOutputService = wiredOutputService;
            _smartTagService = smartTagService;
            _context = context;
            _firmwareService = firmwareService;
            _remoteControllerService = remoteControllerService;
            _memoryMapService = memoryMapService;

            Title = GaltaLio.Resources.Resource.Summary;

            _IsDualSim = false;

            // Both subscriptions use strong references and keep their tokens, so the handlers stay
            // live for as long as the tokens are kept.
            _subscriptionTokens.Add(
                _messenger.Subscribe<Messages.NewConfigurationMessage>(Initialize, MvxReference.Strong));
            _subscriptionTokens.Add(
                _messenger.Subscribe<Messages.RefreshSummaryMessage>(RefreshSummary, MvxReference.Strong));
        }

        public void Initialize(Messages.NewConfigurationMessage message)
        {
            GaltaLio.Domain.MemoryMap.Config config = _context.CurrentContext.Config;

            CpxGlobalOptions param =
                _memoryMapService
                    .GetParam<CpxGlobalOptions>(config);

            // Reads the dual-SIM option from the memory-map configuration of the current context
            // and goes through the setter, so the description texts are notified at once.
            IsDualSim = param.IsDualSimEnable;
        }

        public override void ViewAppearing()
        {
            // Installer mode hides the lock list in RefreshMain, so this flag must be set before
            // RefreshSummary runs below.
            IsInstallerMode = _context.CurrentContext.AuthorizationType ==
                              AuthorizationType.Installer;

            DeviceProperties = _context.CurrentContext.Properties;
            _IsDualSim = _context.ObservableDevice.IsDualSim;
            // Because && binds tighter than ||, sirens only count here when both
            // WirelessSirenWithZones and WirelessSiren are supported. Any one of the wireless
            // device, wireless keypad or PIR-camera flags is enough on its own.
            ShowTotalProgressBar = DeviceProperties.Support.WirelessDevice ||
                                   DeviceProperties.Support.WirelessKeypad ||
                                   DeviceProperties.Support.PirCam ||
                                   DeviceProperties.Support.WirelessSirenWithZones &&
                                   DeviceProperties.Support.WirelessSiren;

            RefreshSummary(new Messages.RefreshSummaryMessage(this));
        }

        private void RefreshSummary(Messages.RefreshSummaryMessage message)
        {
            // A page may ask for a refresh (e.g. while a configuration is loaded) before this page has appeared.
            DeviceProperties = _context.CurrentContext.Properties;
            // Each flag on the message selects one group of figures, so a sender can refresh only
            // the groups it changed; the other properties keep their old values.
            if (message.RefreshMain)
            {
                RefreshMain();
            }

            if (message.RefreshUsers)
            {
                RefreshUsers();
            }

            if (message.RefreshDevices)
            {
                RefreshDevices();
            }

            if (message.RefreshChannels)
            {
                RefreshChannels();
            }

            // One notification covering every property takes the place of per-property events for
            // the values set above.
            RaiseAllPropertiesChanged();
        }

        /// <summary>
        /// The four channel refreshes are independent, and each sets only the properties of its own
        /// channel.
        /// </summary>
        private void RefreshChannels()
        {
            RefreshWifiChannel();

            RefreshEthernetChannel();

            RefreshCellularNetworkChannel();

            RefreshSmsModeChannel();
        }

        private void RefreshWifiChannel()
        {
            // SingleOrDefault gives null when the device has no Wi-Fi channel and throws when it
            // has more than one; the result is cast to the Wi-Fi channel type.
            ConnectionChannelTypes
                    .WifiChannel wifiChannel =
                (ConnectionChannelTypes.WifiChannel) _context.ObservableDevice
                    .MonitoringChannels
                    .SingleOrDefault(e => e.Type == ChannelType.Wifi);

            if (wifiChannel != null)
            {
                // A primary server is shown only when it is active and has both an address and a
                // port. Its display text is the address and port joined by ": ".
                WiFiPrimaryActive = wifiChannel.PrimaryServer.IsActive;
                if (WiFiPrimaryActive)
                {
                    if (string.IsNullOrEmpty(wifiChannel.PrimaryServer.Address) ||
                        string.IsNullOrEmpty(wifiChannel.PrimaryServer.Port))
                    {
                        WiFiPrimaryActive = WiFiBackupActive = false;
                        // An incomplete primary server ends the method early and shows the channel
                        // as off; the server strings are not cleared, as below.
                        return;
                    }
                    else
                    {
                        WiFiPrimaryServer = wifiChannel.PrimaryServer.Address + ": " +
                                            wifiChannel.PrimaryServer.Port;
                    }
                }

                // An active backup server with an empty address or port is shown as off, while the
                // primary result is kept. The backup string is then left at its old value.
                WiFiBackupActive = wifiChannel.BackupServer.IsActive;
                if (WiFiBackupActive)
                {
                    if (string.IsNullOrEmpty(wifiChannel.BackupServer.Address) ||
                        string.IsNullOrEmpty(wifiChannel.BackupServer.Port))
                    {
                        WiFiBackupActive = false;
                    }
                    else
                    {
                        WiFiBackupServer = wifiChannel.BackupServer.Address + ": " +
                                           wifiChannel.BackupServer.Port;
                    }
                }
            }
            else
            {
                // No Wi-Fi channel on the device means both servers are shown as off.
                WiFiPrimaryActive = WiFiBackupActive = false;
            }
        }

        private void RefreshEthernetChannel()
        {
            ConnectionChannelTypes.EthernetChannel ethernetChannel =
                (ConnectionChannelTypes.EthernetChannel)_context.ObservableDevice
                    .MonitoringChannels.SingleOrDefault(e => e.Type == ChannelType.Ethernet);

            if (ethernetChannel != null)
            {
                // Uses the same checks as the Wi-Fi channel: active plus a non-empty address and
                // port, giving the text "address: port".
                EthernetPrimaryActive = ethernetChannel.PrimaryServer.IsActive;
                if (EthernetPrimaryActive)
                {
                    if (string.IsNullOrEmpty(ethernetChannel.PrimaryServer.Address) ||
                        string.IsNullOrEmpty(ethernetChannel.PrimaryServer.Port))
                    {
                        EthernetPrimaryActive = EthernetBackupActive = false;
                        // Same early return as Wi-Fi: the channel is shown as off when the
                        // primary server is incomplete.
                        return;
                    }
                    else
                    {
                        EthernetPrimaryServer = ethernetChannel.PrimaryServer.Address + ": " +
                                                ethernetChannel.PrimaryServer.Port;
                    }
                }

                EthernetBackupActive = ethernetChannel.BackupServer.IsActive;
                if (EthernetBackupActive)
                {
                    if (string.IsNullOrEmpty(ethernetChannel.BackupServer.Address) ||
                        string.IsNullOrEmpty(ethernetChannel.BackupServer.Port))
                    {
                        EthernetBackupActive = false;
                    }
                    else
                    {
                        EthernetBackupServer = ethernetChannel.BackupServer.Address + ": " +
                                               ethernetChannel.BackupServer.Port;
                    }
                }
            }
            else
            {
                // No Ethernet channel on the device means both servers are shown as off.
                EthernetPrimaryActive = EthernetBackupActive = false;
            }
        }

        private void RefreshCellularNetworkChannel()
        {
            ConnectionChannelTypes.CellularNetworkChannel cellularNetworkChannel =
                (ConnectionChannelTypes.CellularNetworkChannel)_context.ObservableDevice.MonitoringChannels
                    .SingleOrDefault(e => e.Type == ChannelType.CellularNetwork);

            if (cellularNetworkChannel != null)
            {
                // Cellular uses the same rule for its primary server: it needs to be active with
                // both an address and a port.
                CellularPrimaryActive = cellularNetworkChannel.PrimaryServer.IsActive;
                if (CellularPrimaryActive)
                {
                    if (string.IsNullOrEmpty(cellularNetworkChannel.PrimaryServer.Address) ||
                        string.IsNullOrEmpty(cellularNetworkChannel.PrimaryServer.Port))
                    {
                        CellularPrimaryActive = CellularBackupActive = false;
                        // Returns before the backup server is read and shows the channel as off,
                        // as for the other channels.
                        return;
                    }
                    else
                    {
                        CellularPrimaryServer = cellularNetworkChannel.PrimaryServer.Address + ": " +
                                                cellularNetworkChannel.PrimaryServer.Port;
                    }
                }

                // The active flag is read again from the channel rather than from
                // CellularBackupActive, which has the same value at this point.
                CellularBackupActive = cellularNetworkChannel.BackupServer.IsActive;
                if (cellularNetworkChannel.BackupServer.IsActive)
                {
                    if (string.IsNullOrEmpty(cellularNetworkChannel.BackupServer.Address) ||
                        string.IsNullOrEmpty(cellularNetworkChannel.BackupServer.Port))
                    {
                        CellularBackupActive = false;
                    }
                    else
                    {
                        CellularBackupServer = cellularNetworkChannel.BackupServer.Address + ": " +
                                               cellularNetworkChannel.BackupServer.Port;
                    }
                }
            }
            else
            {
                // No cellular channel on the device means both servers are shown as off.
                CellularPrimaryActive = CellularBackupActive = false;
            }
        }

        private void RefreshSmsModeChannel()
        {
            ConnectionChannelTypes.SmsModeChannel smsModeChannel =
                (ConnectionChannelTypes.SmsModeChannel)_context.ObservableDevice.MonitoringChannels
                    .SingleOrDefault(e => e.Type == ChannelType.Sms);

            if (smsModeChannel != null)
            {
                // An SMS primary entry has no active flag; it counts as on exactly when a phone
                // number is set.
                SmsModePrimaryActive = !string.IsNullOrEmpty(smsModeChannel.PrimaryServer.PhoneNumber);
                SmsModePrimaryPhoneNumber = smsModeChannel.PrimaryServer.PhoneNumber;

                // A backup SMS number is only considered on a dual-SIM device, and then only when
                // the number is non-empty. The flag is read from the observable device, not from
                // IsDualSim.
                SmsModeBackupActive = _context.ObservableDevice.IsDualSim;
                if (SmsModeBackupActive)
                {
                    if (string.IsNullOrEmpty(smsModeChannel.BackupServer.PhoneNumber))
                    {
                        SmsModeBackupActive = false;
                    }
                    else
                    {
                        SmsModeBackupPhoneNumber = smsModeChannel.BackupServer.PhoneNumber;
                    }
                }
            }
            else
            {
                // No SMS channel on the device means both numbers are shown as off.
                SmsModePrimaryActive = SmsModeBackupActive = false;
            }
        }

        private void RefreshUsers()
        {
            // A null user collection counts as zero users. Remote and smart-tag counts come from
            // their services.
            UsersCurrent = _context.ObservableDevice.Users?.Count ?? 0;
            UsersMax = _context.ObservableDevice.Counts.Users;
            RemotesCurrent = _remoteControllerService.GetCurrentCountRemotes();
            RemotesMax = _remoteControllerService.GetMaxCountRemotes();
            SmartTagsCurrent = _smartTagService.GetCurrentCountSmartTags();
            SmartTagsMax = _smartTagService.GetMaxCountSmartTags();
        }

        private void RefreshDevices()
        {
            DetectorsCurrent = _inputService.GetCurrentCountDetectors();
            // The detector maximum is the zone count, the same figure used for ZonesMax below.
            DetectorsMax = _context.ObservableDevice.Counts.Zones;

            DetectorsPircamCurrent = _inputService.GetCurrentCountDetectorsPircam();
            DetectorsPircamMax = _context.ObservableDevice.Counts.WirelessInputsDetectorsPircam;

            KeypadsCurrent = _inputService.GetCurrentCountKeypads();
            KeypadsMax = _context.ObservableDevice.Counts.WirelessKeypads;

            SirensCurrent = _inputService.GetCurrentCountSirens();
            SirensMax = _context.ObservableDevice.Counts.WirelessOutputs;

            WiredInputsCurrent = _inputService.GetCurrentCountWired();
            WiredInputsMax = _context.ObservableDevice.Counts.WiredInputs;

            // Zones in use add up every input kind. For example, 3 detectors, 1 PIR camera, 2
            // keypads and 4 wired inputs give 10. With WirelessSirenWithZones, 2 sirens raise this
            // to 12.
            ZonesCurrent = DetectorsCurrent +
                           DetectorsPircamCurrent +
                           KeypadsCurrent +
                           WiredInputsCurrent;

            // Reads DeviceProperties, which RefreshSummary sets before it calls this method.
            if (DeviceProperties.Support.WirelessSirenWithZones) ZonesCurrent += SirensCurrent;

            ZonesMax = _context.ObservableDevice.Counts.Zones;

            // The total properties are computed from the counts above, so they are notified here
            // next to the counts.
            RaisePropertyChanged(() => TotalCurrentTwoGroups);
            RaisePropertyChanged(() => TotalCurrentThreeGroups);
            RaisePropertyChanged(() => TotalCurrentFourGroups);
        }

        private void RefreshMain()
        {
            Model = _context.ObservableDevice.Type.EnumDescriptionToString();
            SerialNumber = _context.CurrentContext.SerialNumber.ToString();

            // The hardware and firmware versions are only replaced when the context has a value,
            // so a missing value keeps the previous text.
            if (_context.CurrentContext.Hardware.HasValue)
                Hardware =
                    _firmwareService.ParseVersionNumber(
                        _firmwareService.GetFirmware(_context.CurrentContext.Hardware.Value));

            if (_context.CurrentContext.Firmware.HasValue)
                Firmware =
                    _firmwareService.ParseVersionNumber(
                        _firmwareService.GetFirmware(_context.CurrentContext.Firmware.Value));

            // Pairs each lock caption with its lock flag from SummaryHelper; only the entries
            // whose flag is true end up in Locks.
            var lockGroup = new Dictionary<string, bool>
            {
                {Resource.PremisesArming, SummaryHelper.IsPremisesLocked},
                {Resource.CommunicationParameters, SummaryHelper.IsCommunicationParametersLocked},
                {Resource.DefaultsRestoral, SummaryHelper.IsDefaultsRestoralLocked},
                {Resource.WWWServer, SummaryHelper.IsEmbeddedWWWServerLocked},
                {Resource.FirmwareVersionChange, SummaryHelper.FirmwareVersionChangeLocked},
                {Resource.DeviceStateDisplayment, SummaryHelper.DeviceStateDisplaymentLocked}
            };

            // The lock list is shown one caption per line, and only when the device supports locks
            // and the session is not in installer mode; otherwise it is empty.
            Locks = DeviceProperties.Support.Locks.Any() && !IsInstallerMode
                ? string.Join(Environment.NewLine,
                    lockGroup.Where(e => e.Value)
                        .Select(e => e.Key))
                : string.Empty;

            // Extension modules are the current modules that are not in the hardware's built-in
            // module list, each turned into its enum description text.
            IEnumerable<string> GetCurrentExtensionModules()
            {
                return _context.CurrentContext.Modules.Where(module =>
                        !Array.Exists(DeviceProperties.Hardware.BuiltInModules,
                            e => e == module))
                    .Select(m => m.EnumDescriptionToString());
            }

            // Modules is a comma-separated list, left empty when extension modules are not
            // supported or no modules are present.
            Modules = DeviceProperties.Support.ExtensionModules &&
                      _context.CurrentContext.Modules.Any()
                ? string.Join(", ", GetCurrentExtensionModules())
                : string.Empty;

            WiredOutputsCurrent = _wiredOutputService.GetCurrentCountWired();
            WiredOutputsMax = _context.ObservableDevice.Counts.WiredOutputs;

            // A null partition or smart-device collection counts as zero.
            PartitionsCurrent = _context.ObservableDevice.Partitions?.Count ?? 0;
            PartitionsMax = _context.ObservableDevice.Counts.Partitions;

            SmartDevicesCurrent = _context.ObservableDevice.SmartDevices?.Count ?? 0;
            SmartDevicesMax = _context.ObservableDevice.Counts.SmartDevices;
        }
    }
}
