/*
 * Builds the data behind a device summary page: model, serial number, firmware and hardware
 * versions, active locks, extension modules, input, output and partition counts, the server or
 * phone number of each monitoring channel, and a list of connection-channel profiles. All values
 * are read from the shared IDataContext and the input, firmware and wired-output services.
 * ViewAppearing records the installer mode and device properties, then requests a summary refresh.
 * Messenger messages can also trigger a refresh. RefreshSummary refreshes only the sections its
 * message asks for, while RefreshProfiles rebuilds the profile list that RefreshSummary later
 * reads. Both end by raising change notifications for every property and then OnSummaryRefreshed.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.ConnectionChannel;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Utils;
using SelriRix.Core.ObservableDevice.Transmitter.ConnectionChannel;
using VALNOTEC.Config.Two.Core.Messages;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Every public property has a private setter that raises no notification of its own, so the
    /// view only sees new values after RaiseAllPropertiesChanged runs at the end of a refresh.
    /// </summary>
    public class SummaryTransmitterViewModel : BaseViewModel
    {
        public bool EthernetPrimaryActive
        {
            get;
            private set;
        }

        public bool EthernetBackupActive
        {
            get;
            private set;
        }

        public string EthernetPrimaryServer
        {
            get;
            private set;
        }

        public string EthernetBackupServer
        {
            get;
            private set;
        }

        /// <summary>
        /// True when at least one Ethernet server survived the checks in RefreshEthernetChannel.
        /// The Wi-Fi, SMS and cellular aggregates below follow the same rule.
        /// </summary>
        public bool EthernetActive
        {
            get
            {
                return EthernetPrimaryActive || EthernetBackupActive;
            }
        }

        public bool WiFiPrimaryActive
        {
            get;
            private set;
        }

        public bool WiFiBackupActive
        {
            get;
            private set;
        }

        public string WiFiPrimaryServer
        {
            get;
            private set;
        }

        public string WiFiBackupServer
        {
            get;
            private set;
        }

        public bool WiFiActive
        {
            get
            {
                return WiFiPrimaryActive || WiFiBackupActive;
            }
        }

        public bool SmsModePrimaryActive
        {
            get;
            private set;
        }

        public bool SmsModeBackupActive
        {
            get;
            private set;
        }

        public string SmsModePrimaryPhoneNumber
        {
            get;
            private set;
        }

        public string SmsModeBackupPhoneNumber
        {
            get;
            private set;
        }

        /// <summary>
        /// On a dual-SIM device the two SMS slots are labelled as SIM slots; otherwise they are
        /// labelled as primary and backup server.
        /// </summary>
        public string SmsModePrimaryDescription
        {
            get
            {
                return _context.ObservableDevice.IsDualSim ? Resource.SIM1 : Resource.PrimaryServer;
            }
        }

        public string SmsModeBackupDescription
        {
            get
            {
                return _context.ObservableDevice.IsDualSim ? Resource.SIM2 : Resource.BackupServer;
            }
        }

        public bool SmsModeActive
        {
            get
            {
                return SmsModePrimaryActive || SmsModeBackupActive;
            }
        }

        public bool CellularPrimaryActive
        {
            get;
            private set;
        }

        public bool CellularBackupActive
        {
            get;
            private set;
        }

        public string CellularPrimaryServer
        {
            get;
            private set;
        }

        public string CellularBackupServer
        {
            get;
            private set;
        }

        /// <summary>
        /// On a dual-SIM device the label is the server template with its "{0}" placeholder
        /// replaced by the SIM label. Otherwise it is the plain primary-server label.
        /// </summary>
        public string CellularPrimaryDescription
        {
            get
            {
                return _context.ObservableDevice.IsDualSim ? Resource.ServerTemplate.Replace("{0}", Resource.SIM1) : Resource.PrimaryServer;
            }
        }

        public string CellularBackupDescription
        {
            get
            {
                return _context.ObservableDevice.IsDualSim ? Resource.ServerTemplate.Replace("{0}", Resource.SIM2) : Resource.BackupServer;
            }
        }

        public bool CellularActive
        {
            get
            {
                return CellularPrimaryActive || CellularBackupActive;
            }
        }

        public string Model
        {
            get;
            private set;
        }

        public string SerialNumber
        {
            get;
            private set;
        }

        public string Firmware
        {
            get;
            private set;
        }

        public string Hardware
        {
            get;
            private set;
        }

        /// <summary>
        /// A comma-separated list of extension-module descriptions, or an empty string when the
        /// device has no extension-module support or no modules; set in RefreshMain.
        /// </summary>
        public string Modules
        {
            get;
            private set;
        }

        /// <summary>
        /// A newline-separated list of lock names, or an empty string; set in RefreshMain.
        /// </summary>
        public string Locks
        {
            get;
            private set;
        }

        public int WiredInputsCurrent
        {
            get;
            private set;
        }

        public int WiredInputsMax
        {
            get;
            private set;
        }

        public int WiredOutputsCurrent
        {
            get;
            private set;
        }

        public int WiredOutputsMax
        {
            get;
            private set;
        }

        public int PartitionsCurrent
        {
            get;
            private set;
        }

        public int PartitionsMax
        {
            get;
            private set;
        }

        /// <summary>
        /// Set only in ViewAppearing. Until then it keeps its default of false, and both
        /// ShowProfiles and Locks read it.
        /// </summary>
        public bool IsInstallerMode
        {
            get;
            private set;
        }

        /// <summary>
        /// Set in ViewAppearing and again in each RefreshSummary. RefreshChannels and RefreshMain
        /// both read it.
        /// </summary>
        public DeviceProperties DeviceProperties
        {
            get;
            private set;
        }

        /// <summary>
        /// Raised after each summary or profile refresh, once all property notifications have been
        /// sent.
        /// </summary>
        public event EventHandler OnSummaryRefreshed;

        /// <summary>
        /// True only outside installer mode and only when at least one displayed profile exists.
        /// </summary>
        public bool ShowProfiles { get; private set; }

        /// <summary>
        /// Replaced with a new list on each profile change. RefreshSummary only re-reads its flags
        /// and never rebuilds it.
        /// </summary>
        public IList<ProfileSummary> AllProfiles { get; private set; }

        public bool HasCustomProfiles { get; private set; }

        public bool HasDefaultProfiles { get; private set; }

        private readonly IInputService _inputService;
        private readonly IFirmwareService _firmwareService;
        private readonly IWiredOutputService _wiredOutputService;
        private readonly IDataContext _context;

        /// <summary>
        /// Receives the services used by the section refreshes and the data context that supplies
        /// device state.
        /// </summary>
        public SummaryTransmitterViewModel(IInputService inputService, IFirmwareService firmwareService, IWiredOutputService wiredOutputService, IDataContext context)
        {
            _inputService = inputService;
            _firmwareService = firmwareService;
            _wiredOutputService = wiredOutputService;
            _context = context;

            Title = Resource.Summary;

            // Starts with an empty list so RefreshSummary can query the profile flags before any
            // profile message has arrived.
            AllProfiles = new List<ProfileSummary>();

            // The subscription tokens go into _subscriptionTokens and use strong references, so
            // the handlers stay registered as long as those tokens are kept.
            _subscriptionTokens.Add(_messenger.Subscribe<RefreshSummaryMessage>(RefreshSummary, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<ConnectionProfilesChangedMessage>(RefreshProfiles, MvxReference.Strong));
        }

        /// <summary>
        /// Installer mode and device properties are captured before the refresh, because
        /// ShowProfiles, RefreshChannels and RefreshMain depend on them.
        /// </summary>
        public override void ViewAppearing()
        {
            IsInstallerMode = _context.CurrentContext.AuthorizationType == AuthorizationType.Installer;
            DeviceProperties = _context.CurrentContext.Properties;
            RefreshSummary(new RefreshSummaryMessage(this));
        }

        /// <summary>
        /// Recomputes the profile flags from the current AllProfiles list, then runs only the
        /// sections the message asks for: main info, device counts and channels. Sections not
        /// requested keep their previous values.
        /// </summary>
        private void RefreshSummary(RefreshSummaryMessage message)
        {
            // A page may ask for a refresh (e.g. while a configuration is loaded) before this page has appeared.
            DeviceProperties = _context.CurrentContext.Properties;
            //for transmitters only
            HasCustomProfiles = AllProfiles.Where(p => p.IsDisplayed).Any(p => !p.IsDefault);
            HasDefaultProfiles = AllProfiles.Where(p => p.IsDisplayed).Any(p => p.IsDefault);

            // Example: with one displayed default profile and no displayed custom profile, outside
            // installer mode, HasDefaultProfiles is true and ShowProfiles is true.
            ShowProfiles = !IsInstallerMode && (HasCustomProfiles || HasDefaultProfiles);

            if (message.RefreshMain)
                RefreshMain();

            if (message.RefreshDevices)
                RefreshDevices();

            if (message.RefreshChannels)
                RefreshChannels();

            // Notification and event come last, so listeners see every section in its finished
            // state.
            RaiseAllPropertiesChanged();
            OnSummaryRefreshed?.Invoke(this, new EventArgs());
        }

        /// <summary>
        /// Rebuilds AllProfiles from every observable connection-channel profile on the device,
        /// hiding the profile parts that have no matching monitoring channel.
        /// </summary>
        private void RefreshProfiles(ConnectionProfilesChangedMessage message)
        {
            AllProfiles = new List<ProfileSummary>();

            // OfType skips any profile entry that is not a ConnectionChannelProfileObservable.
            foreach (var observableProfile in _context.ObservableDevice.ConnectionChannelProfiles.OfType<ConnectionChannelProfileObservable>())
            {
                var profile = new ProfileSummary(observableProfile);

                var channels = _context.ObservableDevice.MonitoringChannels;

                // Each flag the profile reports is kept only if the device has a channel of that
                // type. Example: a profile with cellular primary on, on a device with no
                // CellularNetwork channel, ends with that flag false.
                profile.IsCellularPrimaryActive &= channels.Any(e => e.Type == ChannelType.CellularNetwork);
                profile.IsCellularBackupActive &= channels.Any(e => e.Type == ChannelType.CellularNetwork);
                profile.IsSmsActive &= channels.Any(e => e.Type == ChannelType.Sms);
                // A profile is displayed only while at least one of its cellular or SMS flags is
                // still true after the checks above.
                profile.IsDisplayed = profile.IsCellularPrimaryActive ||
                                      profile.IsCellularBackupActive ||
                                      profile.IsSmsActive;

                AllProfiles.Add(profile);
                profile.RaiseAllPropertiesChanged();
            }

            //for transmitters only
            HasCustomProfiles = AllProfiles.Where(p => p.IsDisplayed).Any(p => !p.IsDefault);
            HasDefaultProfiles = AllProfiles.Where(p => p.IsDisplayed).Any(p => p.IsDefault);

            ShowProfiles = !IsInstallerMode && (HasCustomProfiles || HasDefaultProfiles);

            // First cannot fail here, because HasDefaultProfiles guarantees a displayed default
            // profile exists. Only that first one is marked, and it is marked as the only default
            // exactly when no custom profile is displayed.
            if (HasDefaultProfiles)
                AllProfiles.Where(p => p.IsDisplayed).First(p => p.IsDefault).IsOnlyDefaultProfile = !HasCustomProfiles;

            RaiseAllPropertiesChanged();
            OnSummaryRefreshed?.Invoke(this, new EventArgs());
        }

        /// <summary>
        /// Wi-Fi and Ethernet are always refreshed. Cellular and SMS are refreshed only when the
        /// device properties do not report connection-profile support.
        /// </summary>
        private void RefreshChannels()
        {
            RefreshWifiChannel();
            RefreshEthernetChannel();

            // With null DeviceProperties or null Support, the comparison with true is false, so
            // the cellular and SMS channels are refreshed.
            if (DeviceProperties?.Support?.ConnectionChannelProfiles == true)
            {
                // With profile support, all four cellular and SMS flags are cleared so the
                // profiles section is shown in their place.
                CellularBackupActive = CellularPrimaryActive = SmsModeBackupActive = SmsModePrimaryActive = false; //show profiles section instead cell/sms
                return;
            }

            RefreshCellularNetworkChannel();
            RefreshSmsModeChannel();
        }

        /// <summary>
        /// Sets the Wi-Fi flags and server text from the single Wi-Fi monitoring channel. Both
        /// flags are cleared when the device has no such channel.
        /// </summary>
        private void RefreshWifiChannel()
        {
            // SingleOrDefault throws if more than one Wi-Fi channel exists, and the cast throws if
            // the matching channel is not a WifiChannel.
            var wifiChannel = (WifiChannel)_context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type == ChannelType.Wifi);
            if (wifiChannel != null)
            {
                WiFiPrimaryActive = wifiChannel.PrimaryServer.IsActive;
                if (WiFiPrimaryActive)
                {
                    // An active server with an empty address or port is shown as inactive.
                    if (string.IsNullOrEmpty(wifiChannel.PrimaryServer.Address) || string.IsNullOrEmpty(wifiChannel.PrimaryServer.Port))
                    {
                        WiFiPrimaryActive = false;
                    }
                    else
                        WiFiPrimaryServer = $"{wifiChannel.PrimaryServer.Address}: {wifiChannel.PrimaryServer.Port}";
                }

                WiFiBackupActive = wifiChannel.BackupServer.IsActive;
                if (WiFiBackupActive)
                {
                    if (string.IsNullOrEmpty(wifiChannel.BackupServer.Address) || string.IsNullOrEmpty(wifiChannel.BackupServer.Port))
                    {
                        WiFiBackupActive = false;
                        return;
                    }

                    WiFiBackupServer = $"{wifiChannel.BackupServer.Address}: {wifiChannel.BackupServer.Port}";
                }
            }
            else
                WiFiPrimaryActive = WiFiBackupActive = false;
        }

        /// <summary>
        /// Sets the Ethernet flags and server text the same way as RefreshWifiChannel, from the
        /// single Ethernet channel.
        /// </summary>
        private void RefreshEthernetChannel()
        {
            // As with Wi-Fi, SingleOrDefault throws on a duplicate Ethernet channel, and the cast
            // throws on a channel of another class.
            var ethernetChannel = (EthernetChannel)_context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type == ChannelType.Ethernet);
            if (ethernetChannel != null)
            {
                EthernetPrimaryActive = ethernetChannel.PrimaryServer.IsActive;
                if (EthernetPrimaryActive)
                {
                    // Same rule as Wi-Fi: an incomplete primary server turns the flag off.
                    if (string.IsNullOrEmpty(ethernetChannel.PrimaryServer.Address) || string.IsNullOrEmpty(ethernetChannel.PrimaryServer.Port))
                    {
                        EthernetPrimaryActive = false;
                    }
                    else
                        EthernetPrimaryServer = $"{ethernetChannel.PrimaryServer.Address}: {ethernetChannel.PrimaryServer.Port}";
                }

                EthernetBackupActive = ethernetChannel.BackupServer.IsActive;
                if (EthernetBackupActive)
                {
                    if (string.IsNullOrEmpty(ethernetChannel.BackupServer.Address) || string.IsNullOrEmpty(ethernetChannel.BackupServer.Port))
                    {
                        EthernetBackupActive = false;
                        return;
                    }

                    EthernetBackupServer = $"{ethernetChannel.BackupServer.Address}: {ethernetChannel.BackupServer.Port}";
                }
            }
            else
                EthernetPrimaryActive = EthernetBackupActive = false;
        }

        /// <summary>
        /// Sets the cellular flags and server text from the single CellularNetwork channel,
        /// applying the same address-and-port rule as Wi-Fi and Ethernet.
        /// </summary>
        private void RefreshCellularNetworkChannel()
        {
            var cellularChannel = (CellularNetworkChannel)_context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type == ChannelType.CellularNetwork);
            if (cellularChannel != null)
            {
                CellularPrimaryActive = cellularChannel.PrimaryServer.IsActive;
                if (CellularPrimaryActive)
                {
                    // An incomplete primary cellular server is shown as inactive.
                    if (string.IsNullOrEmpty(cellularChannel.PrimaryServer.Address) || string.IsNullOrEmpty(cellularChannel.PrimaryServer.Port))
                    {
                        CellularPrimaryActive = false;
                    }
                    else
                        CellularPrimaryServer = $"{cellularChannel.PrimaryServer.Address}: {cellularChannel.PrimaryServer.Port}";

                }

                CellularBackupActive = cellularChannel.BackupServer.IsActive;
                // Tests the backup server's own IsActive value, which equals CellularBackupActive
                // at this point.
                if (cellularChannel.BackupServer.IsActive)
                {
                    if (string.IsNullOrEmpty(cellularChannel.BackupServer.Address) || string.IsNullOrEmpty(cellularChannel.BackupServer.Port))
                    {
                        CellularBackupActive = false;
                        return;
                    }

                    CellularBackupServer = $"{cellularChannel.BackupServer.Address}: {cellularChannel.BackupServer.Port}";
                }
            }
            else //not supported on device, old firmware or old hardware
                CellularPrimaryActive = CellularBackupActive = false;
        }

        /// <summary>
        /// Sets the SMS flags and phone numbers from the single SMS channel. Activity depends on
        /// whether a phone number is present rather than on an IsActive value.
        /// </summary>
        private void RefreshSmsModeChannel()
        {
            var smsModeChannel = (SmsModeChannel)_context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type == ChannelType.Sms);
            if (smsModeChannel != null)
            {
                // Primary is active exactly when its phone number is non-empty. The number is
                // copied even when it is empty.
                SmsModePrimaryActive = !string.IsNullOrEmpty(smsModeChannel.PrimaryServer.PhoneNumber);
                SmsModePrimaryPhoneNumber = smsModeChannel.PrimaryServer.PhoneNumber;

                // A backup SMS slot can only be active on a dual-SIM device, and only when its
                // phone number is non-empty.
                SmsModeBackupActive = _context.ObservableDevice.IsDualSim;
                if (SmsModeBackupActive)
                {
                    if (string.IsNullOrEmpty(smsModeChannel.BackupServer.PhoneNumber))
                    {
                        SmsModeBackupActive = false;
                        return;
                    }

                    SmsModeBackupPhoneNumber = smsModeChannel.BackupServer.PhoneNumber;
                }
            }
            else
                SmsModePrimaryActive = SmsModeBackupActive = false;
        }

        /// <summary>
        /// Wired input count from the input service, with the device's wired-input limit as the
        /// maximum.
        /// </summary>
        private void RefreshDevices()
        {
            WiredInputsCurrent = _inputService.GetCurrentCountWired();
            WiredInputsMax = _context.ObservableDevice.Counts.WiredInputs;
        }

        /// <summary>
        /// Fills identity, versions, locks, modules, wired-output count and partition count. It
        /// reads DeviceProperties.Support and DeviceProperties.Hardware without null checks, so
        /// DeviceProperties must be set first.
        /// </summary>
        private void RefreshMain()
        {
            Model = _context.ObservableDevice.Type.EnumDescriptionToString();
            SerialNumber = _context.CurrentContext.SerialNumber.ToString();
            // Hardware and firmware are converted to version text through the firmware service
            // only when present. When absent, the previous text is kept.
            if (_context.CurrentContext.Hardware != null)
                Hardware = _firmwareService.ParseVersionNumber(_firmwareService.GetFirmware(_context.CurrentContext.Hardware.Value));
            if (_context.CurrentContext.Firmware != null)
                Firmware = _firmwareService.ParseVersionNumber(_firmwareService.GetFirmware(_context.CurrentContext.Firmware.Value));

            // Maps each lock's display name to its current state. Two resource strings with the
            // same text would make this initializer throw, because dictionary keys must be unique.
            var locksDictionary = new Dictionary<string, bool>
            {
                { Resource.PremisesArming, SummaryHelper.IsPremisesLocked },
                { Resource.CommunicationParameters, SummaryHelper.IsCommunicationParametersLocked },
                { Resource.DefaultsRestoral, SummaryHelper.IsDefaultsRestoralLocked },
                { Resource.WWWServer, SummaryHelper.IsEmbeddedWWWServerLocked },
                { Resource.FirmwareVersionChange, SummaryHelper.FirmwareVersionChangeLocked },
                { Resource.DeviceStateDisplayment, SummaryHelper.DeviceStateDisplaymentLocked },
            };

            // Example: if only the premises and WWW-server locks are on, Locks holds those two
            // names on separate lines. It is empty in installer mode or when the device supports
            // no locks.
            Locks = DeviceProperties.Support.Locks.Any() && !IsInstallerMode ? string.Join(Environment.NewLine, locksDictionary.Where(e => e.Value).Select(e => e.Key)) : string.Empty;

            // Returns the descriptions of the current modules that are not among the hardware's
            // built-in modules. Example: modules A and B with built-in A yields only B's
            // description.
            IEnumerable<string> GetCurrentExtensionModules()
            {
                return _context.CurrentContext.Modules
                    .Where(module => !Array.Exists(DeviceProperties.Hardware.BuiltInModules, e => e == module))
                    .Select(m => m.EnumDescriptionToString());
            }

            // When every module is built in, joining the empty sequence also gives an empty
            // string.
            Modules = DeviceProperties.Support.ExtensionModules && _context.CurrentContext.Modules.Any() ?
                string.Join(", ", GetCurrentExtensionModules()) : string.Empty;

            WiredOutputsCurrent = _wiredOutputService.GetCurrentCountWired();
            WiredOutputsMax = _context.ObservableDevice.Counts.WiredOutputs;

            // A null partition collection counts as zero partitions.
            PartitionsCurrent = _context.ObservableDevice.Partitions?.Count ?? 0;
            PartitionsMax = _context.ObservableDevice.Counts.Partitions;
        }
    }
}
