/*
 * Builds the left menu for PX200NB devices as one flat, ordered list of menu models. Each item's
 * Content is a view model created through the MvvmCross IoC container, with an icon name and a
 * MenuItemType. Upper-cased header nodes and separators divide the list into hardware,
 * monitoring-centre and connection-channel groups. This list matches the LX400XC one except that
 * its connection group has no Ethernet item. Group membership follows only from position in the
 * list, not from any nesting.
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
    /// Public, like the LX400XC factory. Its entries are the same as that factory's apart from the
    /// missing Ethernet item, so a change to a shared entry has to be made in both.
    /// </summary>
    public class PX200NBLeftMenuFactory : ILeftMenuFactory
    {
        /// <summary>
        /// The device type this factory's menu is for, PX200NB; it is a constant and is not used
        /// while building the list.
        /// </summary>
        public DeviceType Type => DeviceType.PX200NB;

        /// <summary>
        /// Creates a new list and a new set of view models on every call, because each entry calls
        /// IoCConstruct. The container supplies the constructor dependencies of each view model.
        /// Headers use the resource strings upper-cased with the current culture, so the casing
        /// follows the culture active when the list is built.
        /// </summary>
        public ICollection<MenuItemBaseModel> GetLeftMenuItems()
        {
            // There are 18 entries: a node, seven hardware items (including RS-232), a separator,
            // a node, four monitoring items, a separator, and a node with two items (cellular
            // network and SMS mode). The TCP/IP and SMS monitoring items leave IsEnabled at
            // MenuItemModel's default. The connection-channels node is the only node that sets
            // Content, an icon and a Type, and it is flagged HiddenForInstaller along with the
            // second separator and the items after it.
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

                /* monitoring center */
                new MenuNodeModel
                    {Text = Resource.MonitoringCenter.ToUpper()},
                new MenuItemModel
                    {Content = Mvx.IoCProvider.IoCConstruct<TransmitterTcpIpMonitoringViewModel>(), IconName = "CalendarText", Type = MenuItemType.TcpIpMonitoring},
                new MenuItemModel
                    {Content = Mvx.IoCProvider.IoCConstruct<TransmitterSmsMonitoringViewModel>(), IconName = "CalendarText", Type = MenuItemType.SmsMonitoring},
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
