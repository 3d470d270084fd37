/*
 * Produces the left-hand menu for the LX2NB device type as one ordered list mixing section
 * headers, page entries and separators, with new view models resolved from the MvvmCross container
 * on each call. Its layout differs from the LX2M menu in two places. Inputs/outputs is backed by
 * InputsOutputsTransmitterViewModel instead of the dynamic variant. The monitoring section also
 * has no events-modifiers page. Every other entry, flag and icon matches, so changes shared by
 * both menus must be made in both.
 */
using System;
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.ViewModels;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.ViewModels;
using MvvmCross;

namespace VALNOTEC.Config.Two.Core.Factories
{
    /// <summary>
    /// Public, unlike the LX2M factory, so code outside this assembly can reference the concrete
    /// type directly.
    /// </summary>
    public class Lx2NBLeftMenuFactory : ILeftMenuFactory
    {
        /// <summary>
        /// Always yields LX2NB, since the property is a fixed expression with no backing state.
        /// </summary>
        public DeviceType Type => DeviceType.LX2NB;

        /// <summary>
        /// Returns 16 entries: 3 section nodes, 2 separators and 11 page items. Twelve view models
        /// are constructed per call, counting the one attached to the connection-channels node. No
        /// instance is reused across calls. A construction failure in the container aborts the
        /// whole call.
        /// </summary>
        public ICollection<MenuItemBaseModel> GetLeftMenuItems()
        {
            // The monitoring-center section holds three pages. TCP/IP and SMS monitoring share the
            // CalendarText icon and leave IsEnabled unset, while the advanced page sets it to
            // true. The separator after that section, the connection-channels node and its two
            // items carry HiddenForInstaller, as do SMS settings and phone line in the hardware
            // section: six flagged entries in total.
            return new List<MenuItemBaseModel>
            {
                new MenuNodeModel{Text = Resource.Hardware.ToUpper()},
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
                    Content = Mvx.IoCProvider.IoCConstruct<PhoneLineViewModel>(),
                    IconName = "PhoneClassic",
                    IsEnabled = true,
                    Type = MenuItemType.PhoneLine,
                    HiddenForInstaller = true
                },
                new MenuSeparatorModel(),

                new MenuNodeModel{Text = Resource.MonitoringCenter.ToUpper()},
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
                new MenuSeparatorModel{HiddenForInstaller = true},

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
