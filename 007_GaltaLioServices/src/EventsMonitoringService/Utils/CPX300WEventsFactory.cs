/*
 * Builds the catalogue of monitoring events a CPX300W panel can report, arranged into named groups
 * for display. GetEvents casts the device to ICpxDevice and chains the group methods through
 * EventsGroupsBuilder, ending with Build. The protected overrides supply this model's own group
 * texts and event lists. Those lists are either fixed notification entries or per-zone entries
 * whose count follows device.Counts.Zones. Each entry pairs a display name and a device event type
 * with a code, and most entries also carry a smart-home name and detail.
 */
using System;
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;
using GaltaLio.Tcl.Domain.Events.Types;

namespace GaltaLio.Services.EventsMonitoringService.Utils
{
	/// <summary>
	/// Reports DeviceType.CPX300W through Type, and its group descriptions come from the 300W
	/// resource strings.
	/// </summary>
	public class CPX300WEventsFactory : CPXEventsFactoryBase
	{
		/// <summary>
		/// Gives the emergency group its 300W description. GetEventsOfEmergencyEventsGroup below
		/// passes it to AddGroup.
		/// </summary>
		protected override string EventsOfEmergencyEventsGroupDescription
		{
			get { return Resource.EventsOfEmergencyEventsGroupDescription300W; }
		}

		/// <summary>
		/// Gives the information group a description that uses the 300W resource text.
		/// </summary>
		protected override string InformationEventsGroupDescription
		{
			get { return Resource.InformationEventsGroupDescription300W; }
		}

		public override DeviceType Type
		{
			get { return DeviceType.CPX300W; }
		}

		/// <summary>
		/// Reads device.Counts before the cast, so a null device fails here instead of returning
		/// null. Groups are added in the order of the chain, alarms first and information last.
		/// </summary>
		public override MonitoringEventGroupsModel GetEvents(IDevice device)
		{
			var counts = device.Counts;
			var knownPartitions = new List<ICollection<CpxMonitoringEventModel>>();
			for (var i = 0; i < counts.Partitions; i++)
			{
				knownPartitions.Add(new List<CpxMonitoringEventModel>());
			}

			var knownOutputs = new List<ICollection<CpxMonitoringEventModel>>();
			for (var i = 0; i < counts.WiredOutputs; i++)
			{
				knownOutputs.Add(new List<CpxMonitoringEventModel>());
			}

			var knownZones = new List<ICollection<CpxMonitoringEventModel>>();
			for (var i = 0; i < counts.Zones; i++)
			{
				knownZones.Add(new List<CpxMonitoringEventModel>());
			}

			// A device that is not an ICpxDevice yields null, so callers must handle a null result
			// as well as a group model.
			var cpxDevice = device as ICpxDevice;

			if (cpxDevice == null) return null;

			return new EventsGroupsBuilder()
				.AddGroups(GetAlarmFromDetectorsEventsGroup(cpxDevice))
				.AddGroups(GetDetectorsTamperEventsGroup(cpxDevice))
				.AddGroups(GetOutputsEventsGroup(cpxDevice))
				.AddGroups(GetControlPanelPowerEventsGroup(cpxDevice))
				.AddGroups(GetDetectorsStateEventsGroup(cpxDevice))
				.AddGroups(GetPartitionEventsGroup(cpxDevice))
				.AddGroups(GetEventsOfEmergencyEventsGroup(cpxDevice))
				.AddGroups(GetControlPanelStatesEventsGroup(cpxDevice))
				.AddGroups(GetCommunicationWithMonitoringCenterEventsGroup(cpxDevice))
				.AddGroups(GetInformationEventsGroup(cpxDevice))
				.Build();
		}

		/// <summary>
		/// Puts the wired outputs first, then the wireless outputs. The list returned by
		/// EventsWiredOutputsOn is extended in place and returned as the result.
		/// </summary>
		protected override List<MonitoringEventModelBase> EventsOutputsOn(ICpxDevice device)
		{
			var result = EventsWiredOutputsOn(device);
			result.AddRange(EventsWirelessOutputsOn(device));

			return result;
		}

		/// <summary>
		/// Same ordering as EventsOutputsOn: wired off events, then wireless off events appended to
		/// the same list.
		/// </summary>
		protected override List<MonitoringEventModelBase> EventsOutputsOff(ICpxDevice device)
		{
			var result = EventsWiredOutputsOff(device);
			result.AddRange(EventsWirelessOutputsOff(device));

			return result;
		}

		/// <summary>
		/// Builds without adding any group, so this model contributes no peripherals group to
		/// GetEvents.
		/// </summary>
		protected override List<MonitoringEventGroupModel> GetPeripheralsEventsGroup(ICpxDevice device)
		{
			return new EventsGroupsBuilder()
				.Build();
		}

		/// <summary>
		/// Creates a single group headed by the emergency title and the 300W description. The
		/// keypad, auxiliary-output and keyswitch events are added to it in that order.
		/// </summary>
		protected override List<MonitoringEventGroupModel> GetEventsOfEmergencyEventsGroup(ICpxDevice device)
		{
			return new EventsGroupsBuilder()
				.AddGroup(Resource.EventsOfEmergencyEventsGroup, EventsOfEmergencyEventsGroupDescription)
				.AddEvents(EventsKeypadAlarms(device))
				.AddEvents(EventsAuxOutputs(device))
				.AddEvents(EventsKeyswitchAlarms(device))
				.Build();
		}

		/// <summary>
		/// Returns two fixed Notification entries that do not depend on the device: code 0 for
		/// startup and code 5 for CLIP. Each carries a matching smart-home NOTIFICATION name and
		/// detail.
		/// </summary>
		protected override List<MonitoringEventModelBase> EventsInformation(ICpxDevice device)
		{
			var events = new List<MonitoringEventModelBase>
			{
				new CpxMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__STARTUP,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 00),
					SmartHomeCpxEvent = new CpxEvent
					{
						Name = "NOTIFICATION",
						Detail = "STARTUP"
					}
				},
				new CpxMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CLIP,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 05),
					SmartHomeCpxEvent = new CpxEvent
					{
						Name = "NOTIFICATION",
						Detail = "CLIP"
					}
				}
			};

			return events;
		}

		/// <summary>
		/// Starts with one generic InputPowerFailure entry with code 1 and no smart-home mapping,
		/// then adds one entry per zone with code zone number. With Zones = 2 the list holds three
		/// entries: generic code 1, zone 1 code 1, and zone 2 code 2. Code 1 therefore appears
		/// twice.
		/// </summary>
		protected override List<MonitoringEventModelBase> EventsDetectorsBatteryFailureSms(ICpxDevice device)
		{
			var events = new List<MonitoringEventModelBase>();

			var zone = new CpxMonitoringEventModel
			{
				Name = Resource.MonitorEventEvent_INPUT_POWER_FAILURE,
				DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputPowerFailure, 1),
				MonitoringGroupType = MonitoringGroupType.ZoneEvent,
				IsMonitoringEvent = false
			};

			events.Add(zone);

			// Zone numbers are 1-based, so i + 1 feeds both the device code and the Detail text.
			// In an unchecked context the byte cast wraps above 255 (zone 256 gives code 0) while
			// Detail keeps "256". With Zones = 0, only the generic entry is returned.
			for (var i = 0; i < device.Counts.Zones; i++)
			{
				// Per-zone entries are excluded from both monitoring and SMS notification. They
				// map to a zone-level BATTERY_FAILURE and a panel-level INPUT_POWER_FAILURE, both
				// carrying the zone number.
				var partitionModel = new CpxMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_INPUT_POWER_FAILURE,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputPowerFailure, (byte)(i + 1)),
					MonitoringGroupType = MonitoringGroupType.ZoneEvent,
					IsMonitoringEvent = false,
					IsSmsNotificationEvent = false,
					SmartHomeZoneEvent = new ZoneEvent
					{
						Name = "BATTERY_FAILURE",
						Detail = (i + 1).ToString()
					},
					SmartHomeCpxEvent = new CpxEvent
					{
						Name = "INPUT_POWER_FAILURE",
						Detail = (i + 1).ToString()
					}
				};

				events.Add(partitionModel);
			}

			return events;
		}

		/// <summary>
		/// Returns a fixed list of eight entries. Six are Notification codes: 1, 4, 6, 7, 26 and
		/// 27. The GSM watchdog entry has no smart-home mapping. The last two entries share code 8
		/// and differ only in event type, StateBegin versus StateEnd, so type and code together
		/// identify an entry.
		/// </summary>
		protected override List<MonitoringEventModelBase> EventsCommunicationWithMonitoringCenter(ICpxDevice device)
		{
			var events = new List<MonitoringEventModelBase>
			{
				new CpxMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__TIME_UPDATE,
					DeviceEvent =  new MonitoringEventBase(MonitoringEventType.Notification, 1),
					SmartHomeCpxEvent = new CpxEvent
					{
						Name = "NOTIFICATION",
						Detail = "TIME_UPDATE_OLD"
					}
				},
				new CpxMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGED,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 04),
					SmartHomeCpxEvent = new CpxEvent
					{
						Name = "NOTIFICATION",
						Detail = "CONFIG_CHANGED"
					}
				},
				new CpxMonitoringEventModel
				{
					Name = Resource.MonitorEventState__StateGeneral__GSM_WATCHDOG,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 06),
				},
				new CpxMonitoringEventModel
				{
					Name = Resource.MonitorEventState__StateGeneral__GPRS_WATCHDOG,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 07),
					SmartHomeCpxEvent = new CpxEvent
					{
						Name = "NOTIFICATION",
						Detail = "CELLULAR_WATCHDOG"
					}
				},
				new CpxMonitoringEventModel
				{
					Name = Resource.MonitorEventState__StateGeneral__ETH_WATCHDOG,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 26),
					SmartHomeCpxEvent = new CpxEvent
					{
						Name = "NOTIFICATION",
						Detail = "ETH_WATCHDOG"
					}
				},
				new CpxMonitoringEventModel
				{
					Name = Resource.MonitorEventState__StateGeneral__WIFI_WATCHDOG,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 27),
					SmartHomeCpxEvent = new CpxEvent
					{
						Name = "NOTIFICATION",
						Detail = "WIFI_WATCHDOG"
					}
				},
				new CpxMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_STATE_BEGIN__States__JAMMING,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateBegin, 08),
					SmartHomeCpxEvent = new CpxEvent
					{
						Name = "STATE_BEGIN",
						Detail = "JAMMING "
					}
				},
				new CpxMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_STATE_END__States__JAMMING,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateEnd, 08),
					SmartHomeCpxEvent = new CpxEvent
					{
						Name = "STATE_END",
						Detail = "JAMMING "
					}
				}
			};

			return events;
		}

		/// <summary>
		/// Mirrors EventsDetectorsBatteryFailureSms with InputPowerRestore. It returns a generic
		/// code 1 entry followed by one entry per zone with code i + 1.
		/// </summary>
		protected override List<MonitoringEventModelBase> EventsDetectorsBatteryRestoreSms(ICpxDevice device)
		{
			var events = new List<MonitoringEventModelBase>();

			var zone = new CpxMonitoringEventModel
			{
				Name = Resource.MonitorEventEvent_INPUT_POWER_RESTORE,
				DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputPowerRestore, 1),
				MonitoringGroupType = MonitoringGroupType.ZoneEvent,
				IsMonitoringEvent = false
			};

			events.Add(zone);

			// Each zone entry maps to BATTERY_RESTORE and INPUT_POWER_RESTORE with the 1-based
			// zone number. Monitoring and SMS flags are both false.
			for (var i = 0; i < device.Counts.Zones; i++)
			{
				var partitionModel = new CpxMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_INPUT_POWER_RESTORE,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputPowerRestore, (byte)(i + 1)),
					MonitoringGroupType = MonitoringGroupType.ZoneEvent,
					IsMonitoringEvent = false,
					IsSmsNotificationEvent = false,
					SmartHomeZoneEvent = new ZoneEvent
					{
						Name = "BATTERY_RESTORE",
						Detail = (i + 1).ToString()
					},
					SmartHomeCpxEvent = new CpxEvent
					{
						Name = "INPUT_POWER_RESTORE",
						Detail = (i + 1).ToString()
					}
				};

				events.Add(partitionModel);
			}

			return events;
		}

		/// <summary>
		/// Same layout with InputLost: a generic code 1 entry, then one entry per zone. Zones = 3
		/// yields four entries with codes 1, 1, 2 and 3.
		/// </summary>
		protected override List<MonitoringEventModelBase> EventsDetectorsCommunicationLostSms(ICpxDevice device)
		{
			var events = new List<MonitoringEventModelBase>();

			var zone = new CpxMonitoringEventModel
			{
				Name = Resource.MonitorEventEvent_INPUT_LOST,
				DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputLost, 1),
				MonitoringGroupType = MonitoringGroupType.ZoneEvent,
				IsMonitoringEvent = false
			};

			events.Add(zone);

			// Each zone entry maps to COMMUNICATION_LOST for the zone and INPUT_LOST for the
			// panel. Its code is cast to byte like the other per-zone lists.
			for (var i = 0; i < device.Counts.Zones; i++)
			{
				var partitionModel = new CpxMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_INPUT_LOST,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputLost, (byte)(i + 1)),
					MonitoringGroupType = MonitoringGroupType.ZoneEvent,
					IsMonitoringEvent = false,
					IsSmsNotificationEvent = false,
					SmartHomeZoneEvent = new ZoneEvent
					{
						Name = "COMMUNICATION_LOST",
						Detail = (i + 1).ToString()
					},
					SmartHomeCpxEvent = new CpxEvent
					{
						Name = "INPUT_LOST",
						Detail = (i + 1).ToString()
					}
				};

				events.Add(partitionModel);
			}

			return events;
		}

		/// <summary>
		/// Same layout with InputRestore: a generic code 1 entry without smart-home data, then one
		/// entry per zone.
		/// </summary>
		protected override List<MonitoringEventModelBase> EventsDetectorsCommunicationRestoreSms(ICpxDevice device)
		{
			var events = new List<MonitoringEventModelBase>();

			var zone = new CpxMonitoringEventModel
			{
				Name = Resource.MonitorEventEvent_INPUT_RESTORE,
				DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputRestore, 1),
				MonitoringGroupType = MonitoringGroupType.ZoneEvent,
				IsMonitoringEvent = false
			};

			events.Add(zone);

			// Each zone entry maps to COMMUNICATION_RESTORE and INPUT_RESTORE with the 1-based
			// zone number. Both notification flags are false.
			for (var i = 0; i < device.Counts.Zones; i++)
			{
				var partitionModel = new CpxMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_INPUT_RESTORE,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputRestore, (byte)(i + 1)),
					MonitoringGroupType = MonitoringGroupType.ZoneEvent,
					IsMonitoringEvent = false,
					IsSmsNotificationEvent = false,
					SmartHomeZoneEvent = new ZoneEvent
					{
						Name = "COMMUNICATION_RESTORE",
						Detail = (i + 1).ToString()
					},
					SmartHomeCpxEvent = new CpxEvent
					{
						Name = "INPUT_RESTORE",
						Detail = (i + 1).ToString()
					}
				};

				events.Add(partitionModel);
			}

			return events;
		}
	}
}
