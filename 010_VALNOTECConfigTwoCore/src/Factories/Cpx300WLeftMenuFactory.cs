/*
 * Builds the left-hand menu for a CPX300W device as a flat, ordered list of headers, separators
 * and entries, each entry pairing a view model with an icon name and a menu type. The layout
 * matches the other CPX factory with two kinds of additions. First, a smart devices entry, whose
 * view model is resolved through the ISmartHomeViewModel interface instead of being constructed
 * directly. Second, Ethernet and WiFi entries in the connection channels section. As before, that
 * last section and the separator in front of it are marked HiddenForInstaller, and nothing is
 * stored between calls.
 */
using System.Collections.Generic;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Device;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.ViewModels;
using MvvmCross;
using VALNOTEC.Config.Two.Core.ViewModels.LeftMenuViewModels.CpxViewModels.HardwareViewModels.SmartHomeViewModels;

namespace VALNOTEC.Config.Two.Core.Factories
{
    /// <summary>
    /// Stateless ILeftMenuFactory; every menu it returns is built anew, so one instance can serve
    /// repeated requests without entries or view models being shared between the lists it returns.
    /// </summary>
    public class Cpx300WLeftMenuFactory : ILeftMenuFactory
    {
        /// <summary>
        /// GetLeftMenuItems is tied to this device type. Only this factory should return
        /// DeviceType.CPX300W.
        /// </summary>
        public DeviceType Type => DeviceType.CPX300W;

        /// <summary>
        /// Returns 19 entries. The hardware header has seven items, ending with smart devices, then
        /// a separator. The monitoring header has three items, followed by a hidden separator. The
        /// connection channels header has four items: Ethernet, WiFi, cellular network and SMS
        /// mode. The TCP/IP and SMS monitoring items omit IsEnabled and take the model's default,
        /// while every hardware item and the events modifiers item set it to true.
        /// </summary>
        public ICollection<MenuItemBaseModel> GetLeftMenuItems()
        {
            // Most entries use IoCConstruct, which always makes a new view model with injected
            // dependencies. The smart devices entry instead uses Resolve, so what it gets depends
            // on how ISmartHomeViewModel is registered. That result is then cast to BaseViewModel,
            // which throws InvalidCastException if the registered type does not derive from it. A
            // missing registration for any entry makes the whole call throw before a list is
            // returned.
            return new List<MenuItemBaseModel>
            {
                new MenuNodeModel
                {
                    // Resource strings are upper-cased with the current culture. The hardware and
                    // monitoring headers carry only text, while the connection channels header is
                    // a node that also opens its own view model.
                    Text = Resource.Hardware.ToUpper()
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<SummaryViewModel>(),
                    IconName = "ClipboardTextOutline",
                    IsEnabled = true,
                    Type = MenuItemType.Summary
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<ControlPanelSettingsViewModel>(),
                    IconName = "Settings",
                    IsEnabled = true,
                    Type = MenuItemType.ControlPanelSettings
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<PartitionsViewModel>(),
                    IconName = "HomeGroup",
                    IsEnabled = true,
                    Type = MenuItemType.Partitions
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<ZonesAndDevicesViewModel>(),
                    IconName = "RouterWireless",
                    IsEnabled = true,
                    Type = MenuItemType.ZonesAndDevices
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<UsersViewModel>(),
                    IconName = "AccountMultiple",
                    IsEnabled = true,
                    Type = MenuItemType.Users
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<SmsSettingsViewModel>(),
                    IconName = "MessageSettingsVariant",
                    IsEnabled = true,
                    Type = MenuItemType.SmsSettings
                },
                new MenuItemModel
                {
                    Content = (BaseViewModel)Mvx.IoCProvider.Resolve<ISmartHomeViewModel>(),
                    IconName = "HomeAutomation",
                    IsEnabled = true,
                    Type = MenuItemType.SmartDevices
                },
                new MenuSeparatorModel(),
                new MenuNodeModel
                {
                    Text = Resource.MonitoringCenter.ToUpper()
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<TcpIpMonitoringViewModel>(),
                    IconName = "CalendarText",
                    Type = MenuItemType.TcpIpMonitoring,
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<SmsMonitoringViewModel>(),
                    IconName = "CalendarText",
                    Type = MenuItemType.SmsMonitoring,
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<EventsModifiersViewModel>(),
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
                    Content = Mvx.IoCProvider.IoCConstruct<ConnectionChannelsViewModel>(),
                    IconName = "PencilCircleOutline",
                    Type = MenuItemType.ConnectionChannels,
                    HiddenForInstaller = true
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<EthernetViewModel>(),
                    IconName = "EthernetCable",
                    Type = MenuItemType.Ethernet,
                    HiddenForInstaller = true
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<WifiViewModel>(),
                    IconName = "Wifi",
                    Type = MenuItemType.WiFi,
                    HiddenForInstaller = true
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<CellularNetworkViewModel>(),
                    IconName = "RadioTower",
                    Type = MenuItemType.CellularNetwork,
                    HiddenForInstaller = true
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<SmsModeViewModel>(),
                    IconName = "MessageTextOutline",
                    Type = MenuItemType.SmsMode,
                    HiddenForInstaller = true
                }
            };
        }
    }
}
