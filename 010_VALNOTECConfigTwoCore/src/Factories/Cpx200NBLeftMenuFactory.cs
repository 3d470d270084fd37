/*
 * Builds the left navigation menu for the CPX200NB device type as one flat list in display order,
 * where a node header starts each group and a separator ends it. Each MenuItemModel pairs a view
 * model with an icon name and a MenuItemType. The list forms three groups: hardware, monitoring
 * center and connection channels.
 */
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Device;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.ViewModels;
using MvvmCross;
using System.Collections.Generic;

namespace VALNOTEC.Config.Two.Core.Factories
{
	public class Cpx200NBLeftMenuFactory : ILeftMenuFactory
	{
		/// <summary>
		/// Device type this factory's menu is built for, exposed through ILeftMenuFactory.
		/// </summary>
		public DeviceType Type => DeviceType.CPX200NB;

		/// <summary>
		/// Every call builds a new view model for each entry through IoCConstruct, so lists from
		/// separate calls share no view model instances. Header texts are read from Resource and
		/// upper-cased each time the method runs.
		/// </summary>
		public ICollection<MenuItemBaseModel> GetLeftMenuItems()
		{
			return new List<MenuItemBaseModel>
			{
				new MenuNodeModel { Text = Resource.Hardware.ToUpper() },
				new MenuItemModel { Content = Mvx.IoCProvider.IoCConstruct<SummaryViewModel>(),                IconName = "ClipboardTextOutline", IsEnabled = true,  Type = MenuItemType.Summary },
				new MenuItemModel { Content = Mvx.IoCProvider.IoCConstruct<ControlPanelSettingsViewModel>(),   IconName = "Settings",            IsEnabled = true,  Type = MenuItemType.ControlPanelSettings },
				new MenuItemModel { Content = Mvx.IoCProvider.IoCConstruct<PartitionsViewModel>(),             IconName = "HomeGroup",            IsEnabled = true,  Type = MenuItemType.Partitions },
				new MenuItemModel { Content = Mvx.IoCProvider.IoCConstruct<ZonesAndDevicesViewModel>(), IconName = "RouterWireless",    IsEnabled = true,  Type = MenuItemType.ZonesAndDevices },
				new MenuItemModel { Content = Mvx.IoCProvider.IoCConstruct<UsersViewModel>(),                  IconName = "AccountMultiple",      IsEnabled = true,  Type = MenuItemType.Users },
				new MenuItemModel { Content = Mvx.IoCProvider.IoCConstruct<SmsSettingsViewModel>(),            IconName = "MessageSettingsVariant",   IsEnabled = true,  Type = MenuItemType.SmsSettings },
				new MenuSeparatorModel(),
				new MenuNodeModel { Text = Resource.MonitoringCenter.ToUpper() },
				new MenuItemModel { Content = Mvx.IoCProvider.IoCConstruct<TcpIpMonitoringViewModel>(),        IconName = "CalendarText",         Type = MenuItemType.TcpIpMonitoring },
				new MenuItemModel { Content = Mvx.IoCProvider.IoCConstruct<SmsMonitoringViewModel>(),          IconName = "CalendarText",         Type = MenuItemType.SmsMonitoring },
				new MenuItemModel { Content = Mvx.IoCProvider.IoCConstruct<EventsModifiersViewModel>(),       IconName = "TooltipEdit",          IsEnabled = true,  Type = MenuItemType.EventsModifiers },
				new MenuSeparatorModel { HiddenForInstaller = true },
				new MenuNodeModel { Text = Resource.ConnectionChannels.ToUpper(), Content = Mvx.IoCProvider.IoCConstruct<ConnectionChannelsViewModel>(),     IconName = "PencilCircleOutline",        Type = MenuItemType.ConnectionChannels, HiddenForInstaller = true },
                new MenuItemModel { Content = Mvx.IoCProvider.IoCConstruct<CellularNetworkViewModel>(),        IconName = "RadioTower",           Type = MenuItemType.CellularNetwork, HiddenForInstaller = true },
                new MenuItemModel { Content = Mvx.IoCProvider.IoCConstruct<SmsModeViewModel>(),                IconName = "MessageTextOutline",   Type = MenuItemType.SmsMode, HiddenForInstaller = true }
			};
		}
	}
}
