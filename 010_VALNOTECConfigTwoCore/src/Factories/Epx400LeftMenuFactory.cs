/*
 * Builds the side menu for an EPX400 device as a fixed, ordered list of section headers,
 * separators and pages. LeftMenuFactory picks this class by comparing its Type with the device's
 * type, then calls GetLeftMenuItems. Each page entry holds a view model created through the
 * MvvmCross IoC container, an icon name, a MenuItemType tag and optional IsEnabled and
 * HiddenForInstaller flags. The list has three sections: hardware pages, then monitoring-center
 * pages, then connection-channel pages.
 */
using System.Collections.Generic;
using BrabeTia.MvvmApp.Models.MenuModels;
using GaltaLio.Domain.Device;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.ViewModels;
using MvvmCross;

namespace VALNOTEC.Config.Two.Core.Factories
{
    /// <summary>
    /// Keeps no fields, so the single instance registered in LeftMenuFactory can serve every call
    /// without carrying anything over between devices.
    /// </summary>
    public class Epx400LeftMenuFactory : ILeftMenuFactory
    {
        #region Properties

        /// <summary>
        /// LeftMenuFactory uses this as the lookup key. If another registered factory reports the
        /// same type, whichever comes first in that registry wins and this one is never reached.
        /// </summary>
        public DeviceType Type => DeviceType.EPX400;

        #endregion

        #region Public methods

        /// <summary>
        /// Returns 18 entries in display order. Every call builds new view model objects with
        /// IoCConstruct, so repeated calls do not return the same page instances as an earlier
        /// menu.
        /// </summary>
        public ICollection<MenuItemBaseModel> GetLeftMenuItems()
        {
            // The order of this initializer is the order on screen. The TcpIpMonitoring and
            // SmsMonitoring pages and every connection-channel page leave IsEnabled unset, so they
            // keep the model's default. The other pages set it to true. The SmsSettings, Rs232 and
            // PhoneLine pages are flagged HiddenForInstaller. So is the whole connection-channel
            // section: its leading separator, its header node (which carries a page of its own)
            // and the Ethernet, CellularNetwork and SmsMode pages.
            return new List<MenuItemBaseModel>
            {
                new MenuNodeModel
                {
                    // Header text comes from the localized Resource strings. Parameterless ToUpper
                    // applies the current culture's casing rules, so the upper-cased header
                    // follows the active UI culture.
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
                    Content = Mvx.IoCProvider.IoCConstruct<CellularNetworkTransmitterViewModel>(),
                    IconName = "RadioTower",
                    Type = MenuItemType.CellularNetwork,
                    HiddenForInstaller = true
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<SmsModeTransmitterViewModel>(),
                    IconName = "MessageTextOutline",
                    Type = MenuItemType.SmsMode,
                    HiddenForInstaller = true
                }
            };
        }

        #endregion
    }
}
