/*
 * Describes the bindable model of a connected device. It holds the device type, counts, support
 * flags and protocol settings, plus one ObservableCollection for each kind of element: users,
 * wired and wireless inputs and outputs, remote controllers, smart tags and devices, partitions
 * and connection channel profiles. These collections report added and removed items to bound
 * views, and each collection property also has a setter, so a whole collection can be swapped out.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Partitions;
using GaltaLio.Domain.Profile;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Models;

namespace GaltaLio.DataContext
{
	public interface IObservableDevice
	{
		DeviceType Type
		{
			get; set;
		}

		DeviceCounts Counts
		{
			get; set;
		}

		ObservableCollection<IChannel> MonitoringChannels
		{
			get; set;
		}

		ObservableCollection<IUser> Users
		{
			get; set;
		}

		ObservableCollection<IInput> WiredInputs
		{
			get; set;
		}

		ObservableCollection<IWirelessInput> WirelessInputs
		{
			get; set;
		}

		ObservableCollection<IOutput> WiredOutputs
		{
			get; set;
		}

		ObservableCollection<ICpxWirelessOutput> WirelessOutputs
		{
			get; set;
		}

		ObservableCollection<IRemoteController> RemoteControllers
		{
			get; set;
		}

		ObservableCollection<ISmartTag> SmartTags
		{
			get; set;
		}

		ObservableCollection<ISmartDevice> SmartDevices
		{
			get; set;
		}

		ObservableCollection<IPartition> Partitions
		{
			get; set;
		}

		ObservableCollection<IConnectionChannelProfile> ConnectionChannelProfiles
		{
			get; set;
		}

		MonitoringEventGroupsModel MonitoringEventGroups
		{
			get; set;
		}

		/// <summary>
		/// Read-only, and unlike the collections it is a plain sequence, so views get no change
		/// notices from it.
		/// </summary>
		IEnumerable<WirelessDevice> AllWirelessDevices
		{
			get;
		}

		bool IsDualSim
		{
			get; set;
		}
		
		int AccessCodeLength
		{
			get; set;
		}

		MonitoringStationProtocolType ProtocolType
		{
			get; set;
		}

		DeviceSupportedProperties Support
		{
			get; set;
		}
	}
}
