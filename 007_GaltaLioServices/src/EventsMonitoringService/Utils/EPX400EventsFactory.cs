/*
 * Builds the catalogue of monitoring events that an EPX400-type transmitter can report, organised
 * into named groups for the monitoring service. GetEvents accepts only devices that implement
 * ITransmitterDevice and chains one EventsGroupsBuilder call per category: inputs, outputs, power,
 * partitions, phone line, states, communication with the monitoring center, and information. Each
 * category method builds its own group and fills it either from a fixed list of events or from a
 * loop over the device's zone, wired-output or partition counts. Group descriptions, the reported
 * device type and several event lists are virtual, so a derived factory can reuse this structure
 * for a related device and replace only the parts that differ.
 */
using System;
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;

namespace GaltaLio.Services.EventsMonitoringService.Utils
{
    /// <summary>
    /// Each event entry pairs a display name from Resource with a MonitoringEventBase made of an
    /// event type and a small number. The flags on each entry control how the monitoring side
    /// handles it. No state is kept between calls, so GetEvents builds a fresh set of groups every
    /// time it is called.
    /// </summary>
    public class EPX400EventsFactory : IEventsFactory
    {
        /// <summary>
        /// These virtual description properties are the only group texts a subclass can change.
        /// Group names such as Resource.Inputs or Resource.PhoneLine are passed directly in the
        /// builder calls, so they stay the same in every derived factory.
        /// </summary>
        protected virtual string InputsOnOffGroupDescription => Resource.EventsGroupDescription_OnOff_Lock_Tamper;

        protected virtual string OutputsEventsGroupName => Resource.OutputsEventsGroup;

        protected virtual string OutputsEventsGroupDescription => Resource.OutputsTransmitterEventsGroupDescription;

        protected virtual string TransmitterPowerEventsGroup => Resource.TransmitterPowerEventsGroup;

        protected virtual string TransmitterPowerEventsGroupDescription => Resource.TransmitterPowerAndBatteryEventsGroupDescription;

        protected virtual string PartitionEventsGroupDescription => Resource.PartitionEventsGroupDescription;

        protected virtual string PhoneLineEventsGroupDescription => Resource.PhoneLineEventsGroupDescription;

        /// <summary>
        /// The default text is a states description for one SIM card. A factory for a variant with
        /// more cards would override this property rather than the group method, because
        /// GetControlPanelStatesEventsGroup is private.
        /// </summary>
        protected virtual string TransmitterStatesEventsGroupDescription => Resource.TransmitterStatesWithOneSimCardGroupDescription;

        protected virtual string CommunicationWithMonitoringCenterEventsGroupDescription =>
            Resource.CommunicationWithMonitoringCenterEventsGroupDescription;

        protected virtual string InformationEventsGroupDescription => Resource.TransmitterInformationEventsGroupDescription;

        /// <summary>
        /// The factory reports this device type. Because the property is virtual, a derived factory
        /// can report another DeviceType while inheriting every event list below.
        /// </summary>
        public virtual DeviceType Type => DeviceType.EPX400;

        /// <summary>
        /// The groups come out in the order of the AddGroups calls. A caller that shows them in
        /// sequence sees inputs first and information last, so reordering these calls changes that
        /// sequence.
        /// </summary>
        public MonitoringEventGroupsModel GetEvents(IDevice device)
        {
            // The "as" cast gives null both for a null device and for a device that is not a
            // transmitter. Either case returns null instead of throwing, so callers must check the
            // result before using it.
            var transmitterDevice = device as ITransmitterDevice;
            if (transmitterDevice == null)
                return null;
            // Every category method takes the same transmitterDevice. Only the inputs, outputs and
            // partition groups read its Counts, while the other groups are fixed lists that ignore
            // the device.
            return
                new EventsGroupsBuilder()
                    .AddGroups(GetInputsEventsGroup(transmitterDevice))
                    .AddGroups(GetOutputsEventsGroup(transmitterDevice))
                    .AddGroups(GetControlPanelPowerEventsGroup(transmitterDevice))
                    .AddGroups(GetPartitionEventsGroup(transmitterDevice))
                    .AddGroups(GetPhoneLineEventsGroup(transmitterDevice))
                    .AddGroups(GetControlPanelStatesEventsGroup(transmitterDevice))
                    .AddGroups(GetCommunicationWithMonitoringCenterEventsGroup(transmitterDevice))
                    .AddGroups(GetInformationEventsGroup(transmitterDevice))
                    .Build();
        }

        /// <summary>
        /// This method is private and its event list is not virtual, so derived factories always
        /// get exactly these phone-line events.
        /// </summary>
        private ICollection<MonitoringEventGroupModel> GetPhoneLineEventsGroup(ITransmitterDevice transmitterDevice)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.PhoneLine, PhoneLineEventsGroupDescription)
                .AddEvents(EventsPhoneLine(transmitterDevice))
                .Build();
        }

        /// <summary>
        /// The entries come in pairs that share a number and use opposite types. FailureEnd and
        /// Failure both use 2, TimerTimeout and TimerUpdate both use 1 for the off-hook timer, and
        /// both timer types use 2 for the off-hook-idle timer. A new pair should keep its begin and
        /// end numbers equal.
        /// </summary>
        private List<MonitoringEventModelBase> EventsPhoneLine(ITransmitterDevice transmitterDevice)
        {
            var list = new List<MonitoringEventModelBase>();
            // The end event is added before the begin event here, while the power list adds begin
            // before end. Order inside a list only affects how the entries are listed, not how
            // they are matched.
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__PHONE_LINE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, 2)
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__PHONE_LINE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, 2)
            });
            // A timer event is identified by its type together with its number. The same number 1
            // under TimerTimeout and under TimerUpdate are two separate entries, and number 2 is
            // reused for a different timer.
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerTimeout, 1)
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerUpdate, 1)
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK_IDLE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerTimeout, 2)
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK_IDLE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerUpdate, 2)
            });
            return list;
        }


        /// <summary>
        /// The group is given two descriptions: the overridable
        /// CommunicationWithMonitoringCenterEventsGroupDescription and a fixed watchdog description
        /// from Resource. The events come from the virtual EventsCommunicationWithMonitoringCenter.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetCommunicationWithMonitoringCenterEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.CommunicationWithMonitoringCenterEventsGroup, CommunicationWithMonitoringCenterEventsGroupDescription, Resource.WatchdogCommunicationWithMonitoringCenterEventsGroupDescription)
                .AddEvents(EventsCommunicationWithMonitoringCenter(device))
                .Build();
        }

        /// <summary>
        /// This is the longest list in the factory. It covers notifications, the GSM, GPRS and
        /// Ethernet watchdog entries, jamming, the SMS-limit lock, the RS232 test timer, data calls
        /// and bearer lost/restore pairs. Overriding it replaces the whole list, so a subclass that
        /// only adds events must call the base method and append its entries.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsCommunicationWithMonitoringCenter(
            ITransmitterDevice device)
        {
            var list = new List<MonitoringEventModelBase>();
            // Notification entries use the numbers 1, 15, 4, 16, 17, 6, 7 and 26 in this list, and
            // 0 and 5 in EventsInformation. Because the type is Notification in every case, adding
            // a notification in either list needs a number that neither list already uses.
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__TIME_UPDATE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 1),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGE_START,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 15),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGED,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 4),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_UPGRADE_START,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 16),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_CHANGED,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 17),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            // The three watchdog entries take their names from MonitorEventState resources, but
            // they are still registered as Notification events with the numbers 6, 7 and 26, not
            // as StateBegin or StateEnd.
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventState__StateGeneral__GSM_WATCHDOG,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 6),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventState__StateGeneral__GPRS_WATCHDOG,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 7),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventState__StateGeneral__ETH_WATCHDOG,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 26),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            // The jamming pair sets only IsStatusEvent. IsSkipInitialStateEvent and
            // IsSmsNotificationEvent are left at the defaults of TransmitterMonitoringEventModel.
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_STATE_BEGIN__States__JAMMING,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateBegin, 8),
                IsStatusEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_STATE_END__States__JAMMING,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateEnd, 8),
                IsStatusEvent = false
            });
            // The lock and unlock entries share the number 0 and differ only by type, FacilityLock
            // or FacilityUnlock.
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_FACILITY_LOCK__Locks__SMSLIMIT,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FacilityLock, 0),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_FACILITY_UNLOCK__Locks__SMSLIMIT,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FacilityUnlock, 0),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            // The RS232 test timer uses number 0, which the phone-line list does not use for
            // timers, so all three timer numbers 0, 1 and 2 stay distinct across the two groups.
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__RS232_TEST,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerTimeout, 0)
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_TIMER_UPDATE__TimerItems__RS232_TEST,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerUpdate, 0)
            });
            // In-data-call uses StateBegin and StateEnd with the number 2. Jamming in this list
            // uses 8 and the service pair in EventsControlPanelState uses 9, so state numbers must
            // not repeat across these groups.
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_STATE_BEGIN__States__IN_DATA_CALL,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateBegin, 2),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_STATE_END__States__IN_DATA_CALL,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateEnd, 2),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            // Bearer entries come in lost/restore pairs that share a number. The numbers used are
            // 0, 1, 2, 3, 6, 7, 8 and 9.
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__CELLULAR_NETWORK,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 0),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__CELLULAR_NETWORK,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 0),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__GPRS,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 1),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__GPRS,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 1),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__SERVER,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 2),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__SERVER,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 2),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__SMS,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 3),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__SMS,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 3),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            // Ethernet, 2G, 3G and 4G continue the bearer pairs with the numbers 6 to 9, following
            // the SMS pair at 3.
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__ETHERNET,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 6),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__ETHERNET,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 6),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__2G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 7),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__2G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 7),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__3G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 8),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__3G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 8),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__4G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 9),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__4G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 9),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            // The caller receives the list through the builder's AddEvents, so every entry here
            // becomes a direct event of the communication group with no sub-groups.
            return list;
        }

        /// <summary>
        /// The information group uses the overridable description, a fixed name and the virtual
        /// EventsInformation list.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetInformationEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.InformationEventsGroup, InformationEventsGroupDescription)
                .AddEvents(EventsInformation(device)).Build();
        }

        /// <summary>
        /// By default this returns two notification entries, numbered 0 and 5, with all three flags
        /// explicitly false.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsInformation(ITransmitterDevice device)
        {
            var list = new List<MonitoringEventModelBase>();
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__STARTUP,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 0),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CLIP,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 5),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            return list;
        }

        /// <summary>
        /// Inputs is the only group built from six sub-groups: on, off, lock, unlock, tamper and
        /// tamper end. Each sub-group holds one entry per zone. The AddGroup call passes the
        /// overridable description and then EventsGroupDescription_OnOff twice, and every
        /// AddSubGroup passes null as its second argument.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetInputsEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.Inputs, InputsOnOffGroupDescription, Resource.EventsGroupDescription_OnOff, Resource.EventsGroupDescription_OnOff)
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_ON_GroupDescription, null, EventsInputsArm(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_OFF_GroupDescription, null, EventsInputsDisarm(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_LOCK, null, EventsInputsLock(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_UNLOCK, null, EventsInputsUnlock(device))
                .AddSubGroup(Resource.MonitorEventEvent_WIRED_INPUT_TAMPER, null, EventsInputsTamperBegin(device))
                .AddSubGroup(Resource.MonitorEventEvent_WIRED_INPUT_TAMPER_END, null, EventsInputsTamperRestore(device)).Build();
        }

        /// <summary>
        /// Zones are counted from 0 in the loop, but the event number is zone + 1, so the events
        /// run from 1 to Counts.Zones. For example, with 4 zones this yields InputArm 1 to 4. When
        /// Counts.Zones is 0 or less, the loop does not run and the sub-group gets an empty list.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsArm(ITransmitterDevice device)
        {
            var eventsInputsArm = new List<MonitoringEventModelBase>();
            for (int zone = 0; zone < device.Counts.Zones; zone++)
            {
                // Every zone entry has the same display name. Entries differ only by number, and
                // ZoneSensor marks that number as a zone. The byte cast keeps the low 8 bits, so
                // zone index 255 would give (byte)256, which is 0.
                var monitoringEventModelBase = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_ON,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputArm, (byte) (zone + 1)),
                    MonitoringGroupType = MonitoringGroupType.ZoneSensor,
                    IsSkipInitialStateEvent = true
                };
                eventsInputsArm.Add(monitoringEventModelBase);
            }
            return eventsInputsArm;
        }

        /// <summary>
        /// This mirrors EventsInputsArm with the InputDisarm type and the same 1-based zone numbers
        /// and flags. The two lists therefore line up by zone: entry i in each describes zone i +
        /// 1.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsDisarm(ITransmitterDevice device)
        {
            var eventsInputsDisarm = new List<MonitoringEventModelBase>();
            for (int zone = 0; zone < device.Counts.Zones; zone++)
            {
                var monitoringEventModelBase = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_OFF,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputDisarm, (byte) (zone + 1)),
                    MonitoringGroupType = MonitoringGroupType.ZoneSensor,
                    IsSkipInitialStateEvent = true
                };
                eventsInputsDisarm.Add(monitoringEventModelBase);
            }
            return eventsInputsDisarm;
        }

        /// <summary>
        /// Unlike arm and disarm, the lock, unlock and tamper lists set IsSkipInitialStateEvent to
        /// false, and also set IsStatusEvent and IsSmsNotificationEvent explicitly to false.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsLock(ITransmitterDevice device)
        {
            var eventsInputsLock = new List<MonitoringEventModelBase>();
            for (int zone = 0; zone < device.Counts.Zones; zone++)
            {
                var monitoringEventModelBase = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_LOCK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputLock, (byte) (zone + 1)),
                    MonitoringGroupType = MonitoringGroupType.ZoneSensor,
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                };
                eventsInputsLock.Add(monitoringEventModelBase);
            }
            return eventsInputsLock;
        }

        /// <summary>
        /// The unlock sub-group uses EndOfInputLock, not a separate unlock type, with the same
        /// 1-based zone numbers as EventsInputsLock so that each lock has a matching end.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsUnlock(ITransmitterDevice device)
        {
            var eventsInputsUnlock = new List<MonitoringEventModelBase>();
            for (int zone = 0; zone < device.Counts.Zones; zone++)
            {
                var monitoringEventModelBase = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_UNLOCK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.EndOfInputLock, (byte) (zone + 1)),
                    MonitoringGroupType = MonitoringGroupType.ZoneSensor,
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                };
                eventsInputsUnlock.Add(monitoringEventModelBase);
            }
            return eventsInputsUnlock;
        }

        /// <summary>
        /// Tamper events use ZoneTamper with 1-based zone numbers. The sub-group is titled with
        /// MonitorEventEvent_WIRED_INPUT_TAMPER, while each entry is named
        /// MonitorEventEvent_INPUT_TAMPER.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsTamperBegin(ITransmitterDevice device)
        {
            var eventsInputsTamperBegin = new List<MonitoringEventModelBase>();
            for (int zone = 0; zone < device.Counts.Zones; zone++)
            {
                var monitoringEventModelBase = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_TAMPER,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.ZoneTamper, (byte)(zone + 1)),
                    MonitoringGroupType = MonitoringGroupType.ZoneSensor,
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                };
                eventsInputsTamperBegin.Add(monitoringEventModelBase);
            }
            return eventsInputsTamperBegin;
        }

        /// <summary>
        /// ZoneTamperRestore entries are numbered exactly like the tamper list, so entry i restores
        /// the tamper on zone i + 1.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsTamperRestore(ITransmitterDevice device)
        {
            var eventsInputsTamperRestore = new List<MonitoringEventModelBase>();
            for (int zone = 0; zone < device.Counts.Zones; zone++)
            {
                var monitoringEventModelBase = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_TAMPER_RESTORE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.ZoneTamperRestore, (byte)(zone + 1)),
                    MonitoringGroupType = MonitoringGroupType.ZoneSensor,
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                };
                eventsInputsTamperRestore.Add(monitoringEventModelBase);
            }
            return eventsInputsTamperRestore;
        }

        /// <summary>
        /// The group name and description both come from virtual properties. A derived factory can
        /// therefore rename this group, even though its on and off event lists cannot be
        /// overridden.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetOutputsEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(OutputsEventsGroupName, OutputsEventsGroupDescription)
                .AddSubGroup(Resource.MonitorEventEvent_OUTPUT_ON, null, EventsOutputsOn(device))
                .AddSubGroup(Resource.MonitorEventEvent_OUTPUT_OFF, null, EventsOutputsOff(device)).Build();
        }

        /// <summary>
        /// This loops over Counts.WiredOutputs rather than zones and numbers the outputs 1 to
        /// WiredOutputs. For example, 2 outputs yield OutputOn 1 and 2. IsOutputControlEvent is set
        /// to false on every entry.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsOutputsOn(ITransmitterDevice device)
        {
            var eventsOutputsOn = new List<MonitoringEventModelBase>();
            for (int wireOutput = 0; wireOutput < device.Counts.WiredOutputs; wireOutput++)
            {
                var monitoringEventModelBase = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_OUTPUT_ON,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.OutputOn, (byte) (wireOutput + 1)),
                    MonitoringGroupType = MonitoringGroupType.WireOutput,
                    IsOutputControlEvent = false
                };
                eventsOutputsOn.Add(monitoringEventModelBase);
            }
            return eventsOutputsOn;
        }

        /// <summary>
        /// This matches EventsOutputsOn exactly except for the OutputOff type, so the on and off
        /// sub-groups always have the same length.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsOutputsOff(ITransmitterDevice device)
        {
            var eventsOutputsOff = new List<MonitoringEventModelBase>();
            for (int wireOutput = 0; wireOutput < device.Counts.WiredOutputs; wireOutput++)
            {
                var monitoringEventModelBase = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_OUTPUT_OFF,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.OutputOff, (byte) (wireOutput + 1)),
                    MonitoringGroupType = MonitoringGroupType.WireOutput,
                    IsOutputControlEvent = false
                };
                eventsOutputsOff.Add(monitoringEventModelBase);
            }
            return eventsOutputsOff;
        }

        /// <summary>
        /// The partition group has two sub-groups, arm and disarm. Each is sized by
        /// Counts.Partitions.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetPartitionEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.PartitionEventsGroup, PartitionEventsGroupDescription)
                .AddSubGroup(Resource.MonitorEventEvent_PARTITION_ARM, null, EventsPartitionsFullArm(device))
                .AddSubGroup(Resource.MonitorEventEvent_PARTITION_DISARM, null, EventsPartitionsDisarming(device)).Build();
        }

        /// <summary>
        /// Partition numbers are not shifted like zone and output numbers: the number is the loop
        /// index itself. With 3 partitions this gives 0, 1 and 2, not 1, 2 and 3. The arm type used
        /// is PartitionArmOld.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsPartitionsFullArm(ITransmitterDevice device)
        {
            var eventsPartitionsFullArm = new List<MonitoringEventModelBase>();
            for (int partition = 0; partition < device.Counts.Partitions; partition++)
            {
                var monitoringEventModelBase = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_PARTITION_ARM,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionArmOld, (byte) partition),
                    MonitoringGroupType = MonitoringGroupType.Partition,
                    IsSkipInitialStateEvent = true
                };
                eventsPartitionsFullArm.Add(monitoringEventModelBase);
            }
            return eventsPartitionsFullArm;
        }

        /// <summary>
        /// Disarm entries use the same 0-based partition numbers as the arm list and also skip the
        /// initial state event.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsPartitionsDisarming(ITransmitterDevice device)
        {
            var eventsPartitionsDisarming = new List<MonitoringEventModelBase>();
            for (int partition = 0; partition < device.Counts.Partitions; partition++)
            {
                var monitoringEventModelBase = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_PARTITION_DISARM,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionDisarm, (byte) partition),
                    MonitoringGroupType = MonitoringGroupType.Partition,
                    IsSkipInitialStateEvent = true
                };
                eventsPartitionsDisarming.Add(monitoringEventModelBase);
            }
            return eventsPartitionsDisarming;
        }

        /// <summary>
        /// The group name and description both come from virtual properties, and the events come
        /// from the virtual EventsControlPanelPower.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetControlPanelPowerEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(TransmitterPowerEventsGroup, TransmitterPowerEventsGroupDescription)
                .AddEvents(EventsControlPanelPower(device)).Build();
        }

        /// <summary>
        /// Power and battery failures are registered as Failure/FailureEnd pairs with the numbers 0
        /// and 1. Phone-line failure uses 2 in EventsPhoneLine, so a new failure item needs a
        /// number outside 0 to 2. Every entry here sets IsSkipInitialStateEvent to true.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsControlPanelPower(ITransmitterDevice device)
        {
            var list = new List<MonitoringEventModelBase>();
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__POWER,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, 0),
                IsSkipInitialStateEvent = true
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__POWER,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, 0),
                IsSkipInitialStateEvent = true
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__BATTERY,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, 1),
                IsSkipInitialStateEvent = true
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__BATTERY,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, 1),
                IsSkipInitialStateEvent = true
            });
            return list;
        }

        /// <summary>
        /// This method is private, but both its description property and its event list are
        /// virtual, so subclasses change this group through those members instead.
        /// </summary>
        private List<MonitoringEventGroupModel> GetControlPanelStatesEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.TransmitterStatesEventsGroup, TransmitterStatesEventsGroupDescription)
                .AddEvents(EventsControlPanelState(device)).Build();
        }

        /// <summary>
        /// The default list is one service begin/end pair, StateBegin and StateEnd with the number
        /// 9, and all three flags are set explicitly to false.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsControlPanelState(ITransmitterDevice device)
        {
            var list = new List<MonitoringEventModelBase>();
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_SERVICE_BEGIN,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateBegin, 9),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            list.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_SERVICE_END,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateEnd, 9),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            return list;
        }
    }
}
