/*
 * Builds the left menu for LX3NB devices as one flat, ordered list of menu models. Header nodes
 * carry upper-cased resource titles. Each item pairs an icon name and a MenuItemType with a view
 * model made by the MvvmCross IoC container. Separators split the list into hardware,
 * monitoring-centre and connection-channel groups. No entry is nested inside a node, so the group
 * an entry belongs to depends only on where it sits between a node and the next separator.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using BrabeTia.MvvmApp.Models.MenuModels;
using VALNOTEC.Config.Two.Core.ViewModels;
using GaltaLio.Resources;
using MvvmCross;

namespace VALNOTEC.Config.Two.Core.Factories
{
    /// <summary>
    /// Internal, so only code in this assembly can refer to it by name, unlike the public LX400XC
    /// and PX200NB factories. Compared with those two, it uses InputsOutputsDynamicViewModel, adds
    /// an event-description item and has no RS-232 or Ethernet entry.
    /// </summary>
    internal class Lx3NBLeftMenuFactory : ILeftMenuFactory
    {
        /// <summary>
        /// The device type this factory's menu belongs to, a fixed value that does not depend on
        /// any call to GetLeftMenuItems.
        /// </summary>
        public DeviceType Type => DeviceType.LX3NB;

        /// <summary>
        /// Returns a new list on every call, and IoCConstruct builds a new view model for each
        /// entry whose constructor dependencies come from the container. Calling this twice
        /// therefore gives two separate sets of view model objects. Resource titles are upper-cased
        /// with the current culture's casing rules each time.
        /// </summary>
        public ICollection<MenuItemBaseModel> GetLeftMenuItems()
        {
            // There are 18 entries: a node, six hardware items, a separator, a node, five
            // monitoring items, a separator, and a node followed by two items. The TCP/IP, SMS and
            // event-description items leave IsEnabled unset and so keep MenuItemModel's default.
            // The connection-channels node also sets Content, an icon and a Type, and every entry
            // from the second separator on is flagged HiddenForInstaller.
            return new List<MenuItemBaseModel>
            {
                new MenuNodeModel
                    {Text = Resource.Hardware.ToUpper()},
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
                    Content = Mvx.IoCProvider.IoCConstruct<InputsOutputsDynamicViewModel>(),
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
                    Content = Mvx.IoCProvider.IoCConstruct<PhoneLineViewModel>(),
                    IconName = "PhoneClassic",
                    IsEnabled = true,
                    Type = MenuItemType.PhoneLine,
                    HiddenForInstaller = true
                },
                new MenuSeparatorModel(),

                /* monitoring center */
                new MenuNodeModel
                    {Text = Resource.MonitoringCenter.ToUpper()},
                new MenuItemModel
                    {Content = Mvx.IoCProvider.IoCConstruct<TransmitterTcpIpMonitoringViewModel>(), IconName = "CalendarText", Type = MenuItemType.TcpIpMonitoring},
                new MenuItemModel
                    {Content = Mvx.IoCProvider.IoCConstruct<TransmitterSmsMonitoringViewModel>(), IconName = "CalendarText", Type = MenuItemType.SmsMonitoring},
                new MenuItemModel
                    {Content = Mvx.IoCProvider.IoCConstruct<DescriptionOfEventsViewModel>(), IconName = "CalendarText", Type = MenuItemType.DescriptionOfEvents},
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
                new MenuSeparatorModel {HiddenForInstaller = true },

                /* connection channels */
                new MenuNodeModel
                    {Text = Resource.ConnectionChannels.ToUpper(), Content = Mvx.IoCProvider.IoCConstruct<ConnectionChannelsTransmitterViewModel>(), IconName = "PencilCircleOutline", Type = MenuItemType.ConnectionChannels, HiddenForInstaller = true},
                new MenuItemModel
                    {Content = Mvx.IoCProvider.IoCConstruct<CellularNetworkProfilesTransmitterViewModel>(), IconName = "RadioTower", Type = MenuItemType.CellularNetwork, HiddenForInstaller = true},
                new MenuItemModel
                    {Content = Mvx.IoCProvider.IoCConstruct<SmsModeProfilesTransmitterViewModel>(), IconName = "MessageTextOutline", Type = MenuItemType.SmsMode, HiddenForInstaller = true}
            };
        }
    }
}
