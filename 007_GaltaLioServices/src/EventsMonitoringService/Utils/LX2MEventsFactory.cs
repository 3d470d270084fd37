/*
 * Builds the catalogue of monitoring events that an LX2M transmitter can report, using the LX30B
 * factory as its base and overriding only the parts that differ. It replaces the device type, the
 * phone-line group caption and two event lists, and inherits every other member from the base
 * class unchanged. Each list entry pairs a localized display name from Resource with a
 * MonitoringEventBase key. That key is built from an event category and a byte sub-code cast from
 * a subtype enum. Both lists are newly allocated on every call, so callers get independent
 * collections.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;

namespace GaltaLio.Services.EventsMonitoringService.Utils
{
	public class LX2MEventsFactory : LX30BEventsFactory
	{

		public LX2MEventsFactory()
		{
			
		}

		/// <summary>
		/// Overrides the base Type so this instance identifies itself as the LX2M factory rather
		/// than the LX30B one.
		/// </summary>
		public override DeviceType Type => DeviceType.LX2M;

		/// <summary>
		/// Replaces the base caption for the phone-line group with the resource string named for a
		/// group without PSTN events. This matches the phone-line list below, which holds only
		/// off-hook timer entries.
		/// </summary>
		protected override string PhoneLineEventsGroupDescription => Resource.PhoneLineWithoutPstnEventsGroupDescription;

		/// <summary>
		/// Returns 21 entries. Seven are notifications: time update, configuration change start and
		/// done, firmware upgrade start and done, and the GSM and GPRS watchdogs. Two are the
		/// jamming state begin and end, and two are the SMS-limit lock and unlock. The last ten are
		/// lost/restore pairs for five bearers: cellular network, GPRS, server, SMS and GSM.
		/// </summary>
		protected override List<MonitoringEventModelBase> EventsCommunicationWithMonitoringCenter(ITransmitterDevice device)
		{
			// List order is kept exactly as written here. Each key pairs a category with a byte
			// sub-code, so the first entry is built as (Notification,
			// (byte)NotificationType.TimeUpdate).
			var result = new List<MonitoringEventModelBase>
			{
				new TransmitterMonitoringEventModel
				{
					// The notification and bearer entries set IsStatusEvent and
					// IsSmsNotificationEvent to false explicitly. The jamming entries set only
					// IsStatusEvent, and the SMS-limit lock entries set neither flag, so those
					// keep whatever defaults TransmitterMonitoringEventModel assigns.
					Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__TIME_UPDATE,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte) NotificationType.TimeUpdate),
					IsStatusEvent = false,
					IsSmsNotificationEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name =
						Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGE_START,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte) NotificationType.ConfigChangeStart),
					IsStatusEvent = false,
					IsSmsNotificationEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGED,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte) NotificationType.ConfigChange),
					IsStatusEvent = false,
					IsSmsNotificationEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name =
						Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_UPGRADE_START,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte) NotificationType.FirmwareUpgradeStart),
					IsStatusEvent = false,
					IsSmsNotificationEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_CHANGED,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte) NotificationType.FirmwareUpgrade),
					IsStatusEvent = false,
					IsSmsNotificationEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name = Resource.MonitorEventState__StateGeneral__GSM_WATCHDOG,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte) NotificationType.GsmWatchDog),
					IsStatusEvent = false,
					IsSmsNotificationEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name = Resource.MonitorEventState__StateGeneral__GPRS_WATCHDOG,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte) NotificationType.GprsWatchDog),
					IsStatusEvent = false,
					IsSmsNotificationEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_STATE_BEGIN__States__JAMMING,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateBegin, (byte) StateType.Jamming),
					IsStatusEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_STATE_END__States__JAMMING,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateEnd, (byte) StateType.Jamming),
					IsStatusEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_FACILITY_LOCK__Locks__SMSLIMIT,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.FacilityLock, (byte) LockFacilityType.SMSLimit),
				},
				new TransmitterMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_FACILITY_UNLOCK__Locks__SMSLIMIT,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.FacilityUnlock, (byte) LockFacilityType.SMSLimit),
				},
				new TransmitterMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__CELLULAR_NETWORK,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost,
						(byte) BearerType.CellularNetwork),
					IsStatusEvent = false,
					IsSmsNotificationEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__CELLULAR_NETWORK,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore,
						(byte) BearerType.CellularNetwork),
					IsStatusEvent = false,
					IsSmsNotificationEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__GPRS,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost,
						(byte) BearerType.GPRS),
					IsStatusEvent = false,
					IsSmsNotificationEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name =
						Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__GPRS,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore,
						(byte) BearerType.GPRS),
					IsStatusEvent = false,
					IsSmsNotificationEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name =
						Resource.MonitorEventEvent_BEARER_LOST__Bearers__SERVER,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost,
						(byte) BearerType.Server),
					IsStatusEvent = false,
					IsSmsNotificationEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__SERVER,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore,
						(byte) BearerType.Server),
					IsStatusEvent = false,
					IsSmsNotificationEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__SMS,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost,
						(byte) BearerType.SMS),
					IsStatusEvent = false,
					IsSmsNotificationEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__SMS,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore,
						(byte) BearerType.SMS),
					IsStatusEvent = false,
					IsSmsNotificationEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__2G,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost,
						(byte) BearerType.GSM),
					IsStatusEvent = false,
					IsSmsNotificationEvent = false
				},
				new TransmitterMonitoringEventModel
				{
					Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__2G,
					DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore,
						(byte) BearerType.GSM),
					IsStatusEvent = false,
					IsSmsNotificationEvent = false
				}
			};

			// A new list is returned each time, so a caller that adds or removes entries does not
			// change what later calls return.
			return result;
		}

		/// <summary>
		/// Overrides the base phone-line group with four off-hook timer events, taking their
		/// sub-codes from LX30bTimerType. None of these entries sets IsStatusEvent or
		/// IsSmsNotificationEvent, so both keep the model's defaults.
		/// </summary>
		protected override List<MonitoringEventModelBase> EventsPhoneLine(ITransmitterDevice transmitterDevice)
		{
			var result = new List<MonitoringEventModelBase>
			{
				new TransmitterMonitoringEventModel
				{
					// Timer events come in timeout/update pairs for each timer. Offhook yields
					// (TimerTimeout, Offhook) and (TimerUpdate, Offhook), and OffhookIdle yields
					// the same two categories with its own sub-code.
					Name =
						Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK,
					DeviceEvent =
						new MonitoringEventBase(MonitoringEventType.TimerTimeout, (byte) LX30bTimerType.Offhook),
				},
				new TransmitterMonitoringEventModel
				{
					Name =
						Resource.MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK,
					DeviceEvent =
						new MonitoringEventBase(MonitoringEventType.TimerUpdate, (byte) LX30bTimerType.Offhook),
				},
				new TransmitterMonitoringEventModel
				{
					Name =
						Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK_IDLE,
					DeviceEvent =
						new MonitoringEventBase(MonitoringEventType.TimerTimeout, (byte) LX30bTimerType.OffhookIdle),
				},
				new TransmitterMonitoringEventModel
				{
					Name =
						Resource.MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK_IDLE,
					DeviceEvent =
						new MonitoringEventBase(MonitoringEventType.TimerUpdate, (byte) LX30bTimerType.OffhookIdle),
				}
			};
			// As with the communication list, each call returns a new instance, so changes made by
			// one caller do not reach another.
			return result;
		}
	}
}
