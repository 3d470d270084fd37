/*
 * Builds the left-hand navigation menu for the LX2M device type as a flat, ordered list of section
 * headers, page entries and separators. The menu has three sections: hardware, monitoring center
 * and connection channels. The single method creates a new list on every call, and every page
 * entry gets a freshly constructed view model from the MvvmCross IoC container. Nothing is cached
 * or shared between calls. The order of the list initializer is the order in which entries appear,
 * and headers and separators sit in the same list as the pages they group.
 */
using System;
using System.Collections.Generic;
using GaltaLio.Domain;
using GaltaLio.Domain.Device;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.ViewModels;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.ViewModels;
using MvvmCross;

namespace VALNOTEC.Config.Two.Core.Factories
{
    /// <summary>
    /// Declared internal, so only this assembly can name it. The shared ILeftMenuFactory interface
    /// is what exposes it more widely.
    /// </summary>
    internal class Lx2MLeftMenuFactory : ILeftMenuFactory
    {
        /// <summary>
        /// A constant expression-bodied property, so every read returns LX2M and the value cannot
        /// change per instance.
        /// </summary>
        public DeviceType Type => DeviceType.LX2M;

        /// <summary>
        /// Returns 17 entries: 3 section nodes, 2 separators and 12 page items. The
        /// connection-channels node also carries its own content and type, so 13 view models are
        /// built per call. Because IoCConstruct creates a new instance and resolves its constructor
        /// dependencies each time, calling this twice yields two independent sets of view models.
        /// If any one construction throws, no list is returned at all.
        /// </summary>
        public ICollection<MenuItemBaseModel> GetLeftMenuItems()
        {
            // Six entries are flagged HiddenForInstaller: SMS settings, phone line, the second
            // separator, the connection-channels node and both of its items. Entries that do not
            // set IsEnabled keep whatever default the model defines. Here those are the two
            // monitoring pages and the whole connection-channels block. Inputs/outputs uses the
            // dynamic view model, and section titles are upper-cased with the current culture's
            // rules.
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
                new MenuItemModel
                {
                    Content = Mvx.IoCProvider.IoCConstruct<TransmitterEventsModifiersViewModel>(),
                    IconName = "TooltipEdit",
                    IsEnabled = true,
                    Type = MenuItemType.EventsModifiers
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
