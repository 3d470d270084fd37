/*
 * Builds the left menu for LX400XC devices as one flat, ordered list of headers, separators and
 * items. Each item's Content is a view model built by the MvvmCross IoC container, tagged with a
 * MenuItemType and an icon name. The layout repeats the other factories here: a hardware group, a
 * monitoring-centre group and a connection-channel group. This list adds an RS-232 item to the
 * hardware group and an Ethernet item to the connection group. Group membership comes only from
 * position in the list, so moving an entry past a separator or node moves it to another group.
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
    /// Public, unlike the LX3NB factory, so it is visible outside this assembly. It has the most
    /// entries of the three factories here, because it includes both the RS-232 item and the
    /// Ethernet item.
    /// </summary>
    public class Lx400XCLeftMenuFactory : ILeftMenuFactory
    {
        /// <summary>
        /// The fixed device type this factory answers for, LX400XC; nothing in GetLeftMenuItems
        /// reads it.
        /// </summary>
        public DeviceType Type => DeviceType.LX400XC;

        /// <summary>
        /// Each call returns a fresh list and builds a new view model for every entry through
        /// IoCConstruct, which fills the view model's constructor parameters from the container.
        /// Two calls never hand back the same view model objects. Header text is upper-cased with
        /// the current culture each time, so titles follow whatever culture is active when the menu
        /// is built.
        /// </summary>
        public ICollection<MenuItemBaseModel> GetLeftMenuItems()
        {
            // There are 19 entries: a node, seven hardware items, a separator, a node, four
            // monitoring items, a separator, and a node with three items (Ethernet, cellular
            // network, SMS mode). Only the TCP/IP and SMS monitoring items omit IsEnabled and keep
            // MenuItemModel's default. Every entry after the first separator that sets
            // HiddenForInstaller lies in the connection-channel group or is the second separator
            // itself. In the hardware group, the SMS settings, RS-232 and phone line items are
            // also flagged.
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
                    {Content = Mvx.IoCProvider.IoCConstruct<EthernetTransmitterViewModel>(), IconName = "EthernetCable", Type = MenuItemType.Ethernet, HiddenForInstaller = true},
                new MenuItemModel
                    {Content = Mvx.IoCProvider.IoCConstruct<CellularNetworkProfilesTransmitterViewModel>(), IconName = "RadioTower", Type = MenuItemType.CellularNetwork, HiddenForInstaller = true},
                new MenuItemModel
                    {Content = Mvx.IoCProvider.IoCConstruct<SmsModeProfilesTransmitterViewModel>(), IconName = "MessageTextOutline", Type = MenuItemType.SmsMode, HiddenForInstaller = true}
            };
        }
    }
}
