/*
 * Builds the left-hand menu for an EPX400A20CU device as a flat, ordered list of headers,
 * separators and entries. Its sections mirror the CPX factories, but nearly every entry uses a
 * transmitter-specific view model, and the set of items differs: transmitter settings, inputs and
 * outputs, RS-232, phone line and an advanced monitoring item. Besides the connection channels
 * section, three hardware items are also flagged HiddenForInstaller, while the separator after the
 * hardware section stays visible. The method keeps no state, and each call builds a new list.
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
    /// ILeftMenuFactory with no fields; all menu content lives in GetLeftMenuItems.
    /// </summary>
    public class Epx400A20CULeftMenuFactory : ILeftMenuFactory
    {
        /// <summary>
        /// Only this factory should return DeviceType.EPX400A20CU, because the factory for a device
        /// is chosen by this value.
        /// </summary>
        public DeviceType Type => DeviceType.EPX400A20CU;

        /// <summary>
        /// Returns 18 entries. The hardware header has seven items, the last three of which (SMS
        /// settings, RS-232, phone line) are hidden for installers, followed by a separator. The
        /// monitoring header has three items, followed by a hidden separator. The connection
        /// channels header has three items: Ethernet, cellular network and SMS mode. The TCP/IP and
        /// SMS monitoring items leave IsEnabled at the model's default, unlike the other items in
        /// their group.
        /// </summary>
        public ICollection<MenuItemBaseModel> GetLeftMenuItems()
        {
            // Each IoCConstruct call creates a new transmitter view model and injects its
            // constructor dependencies from the MvvmCross container. The caller gets its own view
            // models on every call, and an unresolved dependency in any entry makes the call throw
            // instead of returning a partial list.
            return new List<MenuItemBaseModel>
            {
                new MenuNodeModel
                {
                    // Header text is upper-cased with the current culture. Only the connection
                    // channels header also carries a view model, an icon and a menu type, so it
                    // can be selected like an item.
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
                    Type = MenuItemType.TcpIpMonitoring,
                },
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<TransmitterSmsMonitoringViewModel>(),
                    IconName = "CalendarText",
                    Type = MenuItemType.SmsMonitoring,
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
    }
}
