/*
 * Builds the left-hand menu for a CPX230NWB device as one flat, ordered list of section headers,
 * separators and clickable entries. Each entry carries a newly built view model, an icon name and
 * a menu type. All the work happens in a single collection initializer, and no state is kept
 * between calls. The list falls into three sections: hardware, monitoring center and connection
 * channels. The last section, along with the separator before it, is flagged HiddenForInstaller.
 */
using System.Collections.Generic;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Device;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.ViewModels;
using MvvmCross;

namespace VALNOTEC.Config.Two.Core.Factories
{
    /// <summary>
    /// Implements ILeftMenuFactory for a single device type and holds no fields, so the same
    /// instance can be asked for a menu any number of times and every call starts from nothing.
    /// </summary>
    public class Cpx230NWBLeftMenuFactory : ILeftMenuFactory
    {
        /// <summary>
        /// Fixed, expression-bodied value that depends neither on GetLeftMenuItems nor on any
        /// device state, so it can be read before any menu is built.
        /// </summary>
        public DeviceType Type => DeviceType.CPX230NWB;

        /// <summary>
        /// Returns 16 entries in this order: the hardware header with six items, a separator, the
        /// monitoring header with three items, a hidden separator, and the connection channels
        /// header with two items. The two monitoring-protocol items leave IsEnabled unset, so they
        /// get the model's default, unlike the items around them.
        /// </summary>
        public ICollection<MenuItemBaseModel> GetLeftMenuItems()
        {
            // IoCConstruct creates a new instance of each view model and fills its constructor
            // parameters from the MvvmCross container. Every call therefore hands back fresh view
            // models the caller owns. If any one dependency is not registered, the whole call
            // throws before a list is returned.
            return new List<MenuItemBaseModel>
            {
                new MenuNodeModel
                {
                    // Header text comes from resources and is upper-cased with the current
                    // culture, so casing follows the running language; only the connection
                    // channels header also gets a view model, an icon and a menu type.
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
