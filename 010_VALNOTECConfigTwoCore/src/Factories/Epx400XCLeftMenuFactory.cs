/*
 * Builds the side menu for an EPX400XC device as an ordered list of headers, separators and pages,
 * in the same three sections as the EPX400 menu: hardware, monitoring center and connection
 * channels. LeftMenuFactory selects it by matching Type against the device and then calls
 * GetLeftMenuItems. The monitoring section adds an EventsModifiers page. The cellular network and
 * SMS mode entries keep their MenuItemType values but open the profile-based view models instead
 * of the plain ones.
 */
using BrabeTia.MvvmApp.Models.MenuModels;
using GaltaLio.Domain.Device;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.ViewModels;
using MvvmCross;
using System.Collections.Generic;

namespace VALNOTEC.Config.Two.Core.Factories
{
    /// <summary>
    /// Stateless, so the one instance held in LeftMenuFactory's registry can be reused for every
    /// EPX400XC device.
    /// </summary>
    public class Epx400XCLeftMenuFactory : ILeftMenuFactory
    {
        #region Properties

        /// <summary>
        /// Matched by LeftMenuFactory against the device's type. Only the first registered factory
        /// reporting a given type is ever used.
        /// </summary>
        public DeviceType Type => DeviceType.EPX400XC;

        #endregion

        #region Public methods

        /// <summary>
        /// Returns 19 entries in display order, one more than the EPX400 menu because of the
        /// EventsModifiers page. Every call constructs new view model objects through the IoC
        /// container, so each menu built here has its own page instances.
        /// </summary>
        public ICollection<MenuItemBaseModel> GetLeftMenuItems()
        {
            // This initializer sets the on-screen order. The EventsModifiers page follows
            // MonitoringAdvanced and reuses its TooltipEdit icon. The TcpIpMonitoring and
            // SmsMonitoring pages and the whole connection-channel section leave IsEnabled unset
            // and keep the model's default. The CellularNetwork and SmsMode items still carry
            // those types but hold CellularNetworkProfilesTransmitterViewModel and
            // SmsModeProfilesTransmitterViewModel, so code keyed on MenuItemType reaches the
            // profile pages for this device. The connection-channel separator, its header node and
            // its three pages, plus SmsSettings, Rs232 and PhoneLine, are flagged
            // HiddenForInstaller.
            return new List<MenuItemBaseModel>
            {
                new MenuNodeModel
                {
                    // Parameterless ToUpper uses the current culture, so the localized header text
                    // is upper-cased under the active UI culture's rules.
                    Text = Resource.Hardware.ToUpper()
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<SummaryTransmitterViewModel>(),
                    IconName = "ClipboardTextOutline",
                    IsEnabled = true,
                    Type = MenuItemType.Summary
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<TransmitterSettingsViewModel>(),
                    IconName = "Settings",
                    IsEnabled = true,
                    Type = MenuItemType.TransmitterSettings
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<PartitionsTransmitterViewModel>(),
                    IconName = "HomeGroup",
                    IsEnabled = true,
                    Type = MenuItemType.Partitions
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<InputsOutputsTransmitterViewModel>(),
                    IconName = "RouterWireless",
                    IsEnabled = true,
                    Type = MenuItemType.InputsOutputs
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<SmsSettingsTransmitterViewModel>(),
                    IconName = "MessageSettingsVariant",
                    IsEnabled = true,
                    Type = MenuItemType.SmsSettings,
                    HiddenForInstaller = true
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<Rs232ViewModel>(),
                    IconName = "Rs232",
                    IsEnabled = true,
                    Type = MenuItemType.Rs232,
                    HiddenForInstaller = true
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<PhoneLineViewModel>(),
                    IconName = "PhoneClassic",
                    IsEnabled = true,
                    Type = MenuItemType.PhoneLine,
                    HiddenForInstaller = true
                },
                new MenuSeparatorModel(),
                new MenuNodeModel
                {
                    Text = Resource.MonitoringCenter.ToUpper()
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<TransmitterTcpIpMonitoringViewModel>(),
                    IconName = "CalendarText",
                    Type = MenuItemType.TcpIpMonitoring
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<TransmitterSmsMonitoringViewModel>(),
                    IconName = "CalendarText",
                    Type = MenuItemType.SmsMonitoring
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<MonitoringAdvancedViewModel>(),
                    IconName = "TooltipEdit",
                    IsEnabled = true,
                    Type = MenuItemType.MonitoringAdvanced
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<TransmitterEventsModifiersViewModel>(),
                    IconName = "TooltipEdit",
                    IsEnabled = true,
                    Type = MenuItemType.EventsModifiers
                },
                new MenuSeparatorModel
                {
                    HiddenForInstaller = true
                },
                new MenuNodeModel
                {
                    Text = Resource.ConnectionChannels.ToUpper(),
                    Content = Mvx.IoCProvider.IoCConstruct<ConnectionChannelsTransmitterViewModel>(),
                    IconName = "PencilCircleOutline",
                    Type = MenuItemType.ConnectionChannels,
                    HiddenForInstaller = true
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<EthernetTransmitterViewModel>(),
                    IconName = "EthernetCable",
                    Type = MenuItemType.Ethernet,
                    HiddenForInstaller = true
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<CellularNetworkProfilesTransmitterViewModel>(),
                    IconName = "RadioTower",
                    Type = MenuItemType.CellularNetwork,
                    HiddenForInstaller = true
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<SmsModeProfilesTransmitterViewModel>(),
                    IconName = "MessageTextOutline",
                    Type = MenuItemType.SmsMode,
                    HiddenForInstaller = true
                }
            };
        }

        #endregion
    }
}
