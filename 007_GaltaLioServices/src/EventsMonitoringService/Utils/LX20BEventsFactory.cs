/*
 * Builds the list of monitoring events that an LX20B transmitter can report, sorted into named
 * groups. GetEvents first checks that the device is an ITransmitterDevice, then calls eight group
 * builders in a fixed sequence and merges their results through one EventsGroupsBuilder. Each
 * group builder starts a new EventsGroupsBuilder and adds one group with its name and description
 * texts. It then adds either a flat list of fixed events or several subgroups with one event per
 * zone, wired output or partition, sized from device.Counts. Group descriptions and most
 * event-list methods are virtual, so a derived factory can change texts or event sets and still
 * reuse this grouping. The class has no fields, so every call builds fresh lists and nothing
 * carries over between devices.
 */
using System;
using System.Collections.Generic;
using GaltaLio.Core.Utils;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;

namespace GaltaLio.Services.EventsMonitoringService.Utils
{
    /// <summary>
    /// IEventsFactory implementation for DeviceType.LX20B. Only GetEvents and Type are public;
    /// everything else is a step that GetEvents calls.
    /// </summary>
    public class LX20BEventsFactory : IEventsFactory
    {
        /// <summary>
        /// Overridable description texts for the groups. Each returns a Resource string, so a
        /// subclass can swap the wording without touching the event lists. Group names are mostly
        /// taken straight from Resource, except the outputs and transmitter-power names, which are
        /// overridable as well.
        /// </summary>
        protected virtual string InputsOnOffGroupDescription => Resource.EventsGroupDescription_OnOff_Lock_Tamper;

        /// <summary>
        /// Name and description of the outputs group, both virtual, unlike most group names, which
        /// GetOutputsEventsGroup reads straight from Resource.
        /// </summary>
        protected virtual string OutputsEventsGroupName => Resource.OutputsEventsGroup;
        protected virtual string OutputsEventsGroupDescription => Resource.OutputsTransmitterEventsGroupDescription;

        /// <summary>
        /// Name and description of the power group. GetControlPanelPowerEventsGroup reads both, so
        /// a subclass can rename the group as well as redescribe it.
        /// </summary>
        protected virtual string TransmitterPowerEventsGroupName => Resource.TransmitterPowerEventsGroup;
        protected virtual string TransmitterPowerEventsGroupDescription => Resource.TransmitterPowerAndBatteryEventsGroupDescription;

        /// <summary>
        /// The partition, phone-line, transmitter-state, monitoring-center and information
        /// descriptions follow. Each is used only by the matching Get...EventsGroup method below.
        /// </summary>
        protected virtual string PartitionEventsGroupDescription => Resource.PartitionEventsGroupDescription;

        protected virtual string PhoneLineEventsGroupDescription => Resource.PhoneLineEventsGroupDescription;

        protected virtual string TransmitterStatesEventsGroupDescription => Resource.TransmitterStatesGroupDescription;

        protected virtual string CommunicationWithMonitoringCenterEventsGroupDescription => Resource.CommunicationWithMonitoringCenterEventsGroupDescription;

        protected virtual string InformationEventsGroupDescription => Resource.TransmitterInformationEventsGroupDescription;

        /// <summary>
        /// Device type this factory reports. It is virtual so that a derived factory can state a
        /// different type while inheriting every event list.
        /// </summary>
        public virtual DeviceType Type => DeviceType.LX20B;

        /// <summary>
        /// Returns null for any device that is not an ITransmitterDevice. Otherwise it returns the
        /// merged groups: inputs, outputs, power, partitions, phone line, states, monitoring-center
        /// communication and information, added in that order.
        /// </summary>
        public MonitoringEventGroupsModel GetEvents(IDevice device)
        {
            // The as-cast yields null both for a null device and for a device of another type, so
            // neither case throws; both end in the null return below.
            var transmitterDevice = device as ITransmitterDevice;
            if (transmitterDevice == null)
            {
                return null;
            }

            // Each Get...EventsGroup call returns its own built list of groups, and AddGroups
            // feeds them into this outer builder. Build therefore runs once per group builder plus
            // once here.
            return new EventsGroupsBuilder()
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
        /// Private and non-virtual, so a subclass cannot change the phone-line group's name
        /// (Resource.PhoneLine). It can only change its description, through
        /// PhoneLineEventsGroupDescription, or its events, through EventsPhoneLine.
        /// </summary>
        private ICollection<MonitoringEventGroupModel> GetPhoneLineEventsGroup(ITransmitterDevice transmitterDevice) =>
            new EventsGroupsBuilder()
                    .AddGroup(Resource.PhoneLine, PhoneLineEventsGroupDescription)
                    .AddEvents(EventsPhoneLine(transmitterDevice))
                    .Build();

        /// <summary>
        /// Fixed list of six phone-line events, independent of the device. The failure pair uses
        /// number 2 and lists FailureEnd before Failure. The two timer pairs use numbers 1 and 2,
        /// each with a TimeOut and an Update entry. No flags are set, so all of them keep the
        /// model's defaults.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsPhoneLine(ITransmitterDevice transmitterDevice)
        {
            var result = new List<MonitoringEventModelBase>();

            // An event is identified by the pair of MonitoringEventType and number given to
            // MonitoringEventBase. In the lists shown, each pair occurs once across all groups:
            // for example, Failure uses 0 and 1 for power, 2 here, and 4 and 5 for the SIMs.
            // Keeping new entries distinct preserves that.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__PHONE_LINE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, 2)
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__PHONE_LINE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, 2)
            });

            // Timer number 1 belongs to the OFFHOOK resources and timer 2 to OFFHOOK_IDLE.
            // TimerTimeout and TimerUpdate 0 are used elsewhere, by the RS232 test in the
            // monitoring-center group.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerTimeout, 1)
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerUpdate, 1)
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK_IDLE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerTimeout, 2)
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK_IDLE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerUpdate, 2)
            });

            return result;
        }

        /// <summary>
        /// Passes two description texts to AddGroup: the overridable one and a fixed watchdog
        /// description from Resource. The events come from the virtual
        /// EventsCommunicationWithMonitoringCenter.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetCommunicationWithMonitoringCenterEventsGroup(ITransmitterDevice device) =>
            new EventsGroupsBuilder()
                    .AddGroup(Resource.CommunicationWithMonitoringCenterEventsGroup, CommunicationWithMonitoringCenterEventsGroupDescription, Resource.WatchdogCommunicationWithMonitoringCenterEventsGroupDescription)
                    .AddEvents(EventsCommunicationWithMonitoringCenter(device))
                    .Build();

        /// <summary>
        /// Fixed list of 24 events about communication with the monitoring center. They cover
        /// configuration and firmware notifications, the watchdog entries, jamming, an SMS-limit
        /// lock, an RS232 test timer, and lost/restored pairs for each bearer. The device argument
        /// is not read, so the list is the same for every LX20B.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsCommunicationWithMonitoringCenter(ITransmitterDevice device)
        {
            var result = new List<MonitoringEventModelBase>();

            // Notification numbers in this group are 1, 15, 4, 16, 17, 6 and 7, in that order.
            // Numbers 0 and 5 belong to the information group, and 3, 22 and 23 to the states
            // group.
            result.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__TIME_UPDATE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 1),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGE_START,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 15),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGED,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 4),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_UPGRADE_START,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 16),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_CHANGED,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 17),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            // Both watchdog entries take their names from the StateGeneral resources, but they are
            // registered as Notification type, with numbers 6 and 7.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventState__StateGeneral__GSM_WATCHDOG,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 6),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventState__StateGeneral__GPRS_WATCHDOG,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 7),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            // The jamming pair sets only IsStatusEvent to false. IsSmsNotificationEvent therefore
            // keeps whatever default the model defines, unlike the notification entries above,
            // which set both flags explicitly.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_STATE_BEGIN__States__JAMMING,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateBegin, 8),
                IsStatusEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_STATE_END__States__JAMMING,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateEnd, 8),
                IsStatusEvent = false
            });

            // The SMS-limit lock/unlock pair and the RS232 test timers, both with number 0, set
            // none of the flags. All of their flags come from the model's defaults.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FACILITY_LOCK__Locks__SMSLIMIT,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FacilityLock, 0),
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FACILITY_UNLOCK__Locks__SMSLIMIT,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FacilityUnlock, 0),
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__RS232_TEST,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerTimeout, 0),
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_TIMER_UPDATE__TimerItems__RS232_TEST,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerUpdate, 0),
            });

            // Bearer numbers run 0 to 3 for cellular network, GPRS, server and SMS, then 7 to 9
            // for 2G, 3G and 4G. Numbers 4 to 6 are not used in this list. Each bearer has a
            // BearerLost entry and a BearerRestore entry with the same number.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__CELLULAR_NETWORK,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 0),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__CELLULAR_NETWORK,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 0),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__GPRS,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 1),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__GPRS,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 1),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__SERVER,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 2),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__SERVER,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 2),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__SMS,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 3),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__SMS,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 3),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            // The 2G, 3G and 4G pairs follow the same pattern, both flags false, with numbers 7, 8
            // and 9.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__2G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 7),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__2G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 7),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__3G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 8),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__3G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 8),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__4G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 9),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__4G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 9),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            return result;
        }

        /// <summary>
        /// Information group: fixed name from Resource, overridable description, and events from
        /// the virtual EventsInformation.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetInformationEventsGroup(ITransmitterDevice device) =>
            new EventsGroupsBuilder()
                    .AddGroup(Resource.InformationEventsGroup, InformationEventsGroupDescription)
                    .AddEvents(EventsInformation(device))
                    .Build();

        /// <summary>
        /// Two notifications: STARTUP as Notification 0 and CLIP as Notification 5. Both flags are
        /// false, and the device is not read.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsInformation(ITransmitterDevice device)
        {
            var result = new List<MonitoringEventModelBase>();

            result.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__STARTUP,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 0),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CLIP,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 5),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false
            });

            return result;
        }

        /// <summary>
        /// Inputs group with one name and three description texts, followed by six subgroups in the
        /// order on, off, lock, unlock, tamper and tamper end. Each subgroup holds one event per
        /// zone, so Zones = 4 gives 24 events, numbered 1 to 4 in every subgroup. Zones = 0 leaves
        /// all six subgroups empty.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetInputsEventsGroup(ITransmitterDevice device) =>
            new EventsGroupsBuilder()
                    .AddGroup(Resource.Inputs,
                        InputsOnOffGroupDescription,
                        Resource.EventsGroupDescription_OnOff, Resource.EventsGroupDescription_OnOff_Tamper)
                    .AddSubGroup(Resource.MonitorEventEvent_INPUT_ON_GroupDescription, events: EventsInputsArm(device))
                    .AddSubGroup(Resource.MonitorEventEvent_INPUT_OFF_GroupDescription, events: EventsInputsDisarm(device))
                    .AddSubGroup(Resource.MonitorEventEvent_INPUT_LOCK, events: EventsInputsLock(device))
                    .AddSubGroup(Resource.MonitorEventEvent_INPUT_UNLOCK, events: EventsInputsUnlock(device))
                    .AddSubGroup(Resource.MonitorEventEvent_WIRED_INPUT_TAMPER, events: EventsInputsTamperBegin(device))
                    .AddSubGroup(Resource.MonitorEventEvent_WIRED_INPUT_TAMPER_END, events: EventsInputsTamperRestore(device))
                    .Build();

        /// <summary>
        /// One InputArm event per zone, from device.Counts.Zones. The events are marked
        /// IsSkipInitialStateEvent = true and tagged MonitoringGroupType.Input.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsArm(ITransmitterDevice device)
        {
            var result = new List<MonitoringEventModelBase>();
            // Zone numbers are 1-based: i = 0 gives zone 1. The byte cast runs in the default
            // unchecked context, so with more than 255 zones the 256th would wrap to number 0.
            for (var i = 0; i < device.Counts.Zones; i++)
            {
                var eventZoneArm = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_ON,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputArm, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Input,
                    IsSkipInitialStateEvent = true
                };
                result.Add(eventZoneArm);
            }

            return result;
        }

        /// <summary>
        /// Same shape as EventsInputsArm, but with InputDisarm. It also sets
        /// IsSkipInitialStateEvent to true and numbers zones from 1.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsDisarm(ITransmitterDevice device)
        {
            var result = new List<MonitoringEventModelBase>();
            for (var i = 0; i < device.Counts.Zones; i++)
            {
                var eventZoneArm = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_OFF,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputDisarm, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Input,
                    IsSkipInitialStateEvent = true
                };
                result.Add(eventZoneArm);
            }

            return result;
        }

        /// <summary>
        /// InputLock per zone, with IsStatusEvent and IsSmsNotificationEvent false.
        /// IsSkipInitialStateEvent is left at the model's default, whereas arm and disarm set it to
        /// true.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsLock(ITransmitterDevice device)
        {
            var result = new List<MonitoringEventModelBase>();
            for (var i = 0; i < device.Counts.Zones; i++)
            {
                var eventZoneArm = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_LOCK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputLock, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Input,
                    IsStatusEvent = false,
                    IsSmsNotificationEvent = false
                };
                result.Add(eventZoneArm);
            }

            return result;
        }

        /// <summary>
        /// The unlock subgroup is built from EndOfInputLock events, numbered from 1 like the lock
        /// events, so lock and unlock for the same zone share a number.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsUnlock(ITransmitterDevice device)
        {
            var result = new List<MonitoringEventModelBase>();
            for (var i = 0; i < device.Counts.Zones; i++)
            {
                // Unlike the lock entries, unlock sets IsSkipInitialStateEvent to false
                // explicitly, alongside the two other false flags.
                var eventZoneArm = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_UNLOCK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.EndOfInputLock, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Input,
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                };
                result.Add(eventZoneArm);
            }

            return result;
        }

        /// <summary>
        /// ZoneTamper per zone, numbered from 1, with only IsStatusEvent set to false. The subgroup
        /// title uses the WIRED_INPUT_TAMPER resource, while each event's Name uses INPUT_TAMPER.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsTamperBegin(ITransmitterDevice device)
        {
            var result = new List<MonitoringEventModelBase>();
            for (var i = 0; i < device.Counts.Zones; i++)
            {
                var eventZoneArm = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_TAMPER,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.ZoneTamper, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Input,
                    IsStatusEvent = false
                };
                result.Add(eventZoneArm);
            }

            return result;
        }

        /// <summary>
        /// ZoneTamperRestore per zone, mirroring EventsInputsTamperBegin with the same zone
        /// numbers. Its subgroup title is WIRED_INPUT_TAMPER_END.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsTamperRestore(ITransmitterDevice device)
        {
            var result = new List<MonitoringEventModelBase>();
            for (var i = 0; i < device.Counts.Zones; i++)
            {
                var eventZoneArm = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_TAMPER_RESTORE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.ZoneTamperRestore, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Input,
                    IsStatusEvent = false
                };
                result.Add(eventZoneArm);
            }

            return result;
        }

        /// <summary>
        /// Outputs group with an overridable name and description. Two subgroups, on and off, each
        /// hold one event per wired output.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetOutputsEventsGroup(ITransmitterDevice device) =>
            new EventsGroupsBuilder()
                    .AddGroup(OutputsEventsGroupName, OutputsEventsGroupDescription)
                    .AddSubGroup(Resource.MonitorEventEvent_OUTPUT_ON, events: EventsOutputsOn(device))
                    .AddSubGroup(Resource.MonitorEventEvent_OUTPUT_OFF, events: EventsOutputsOff(device))
                    .Build();

        /// <summary>
        /// One OutputOn event per wired output, from device.Counts.WiredOutputs, numbered from 1.
        /// IsOutputControlEvent is set to false for all of them. WiredOutputs = 0 yields an empty
        /// list.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsOutputsOn(ITransmitterDevice device)
        {
            var result = new List<MonitoringEventModelBase>();
            // The same (byte)(i + 1) numbering as the zones applies: output 1 has i = 0, and a
            // count above 255 would wrap.
            for (var i = 0; i < device.Counts.WiredOutputs; i++)
            {
                var eventOutputOn = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_OUTPUT_ON,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.OutputOn, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Output,
                    IsOutputControlEvent = false
                };
                result.Add(eventOutputOn);
            }

            return result;
        }

        /// <summary>
        /// OutputOff counterpart of EventsOutputsOn. It uses the same numbering, so on and off for
        /// one output share a number.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsOutputsOff(ITransmitterDevice device)
        {
            var result = new List<MonitoringEventModelBase>();
            for (var i = 0; i < device.Counts.WiredOutputs; i++)
            {
                var eventOutputOn = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_OUTPUT_OFF,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.OutputOff, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Output,
                    IsOutputControlEvent = false
                };
                result.Add(eventOutputOn);
            }

            return result;
        }

        /// <summary>
        /// Partition group with arm and disarm subgroups, each sized by device.Counts.Partitions.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetPartitionEventsGroup(ITransmitterDevice device) =>
            new EventsGroupsBuilder()
                    .AddGroup(Resource.PartitionEventsGroup, PartitionEventsGroupDescription)
                    .AddSubGroup(Resource.MonitorEventEvent_PARTITION_ARM, events: EventsPartitionsFullArm(device))
                    .AddSubGroup(Resource.MonitorEventEvent_PARTITION_DISARM, events: EventsPartitionsDisarming(device))
                    .Build();

        /// <summary>
        /// Unlike zones and outputs, partitions are numbered from 0: the cast is (byte)i, not i +
        /// 1. Partitions = 2 therefore yields events 0 and 1. The event type is PartitionArmOld,
        /// and every entry skips the initial state event.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsPartitionsFullArm(ITransmitterDevice device)
        {
            var result = new List<MonitoringEventModelBase>();
            for (var i = 0; i < device.Counts.Partitions; i++)
            {
                var eventZoneArm = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_PARTITION_ARM,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionArmOld, (byte)i),
                    MonitoringGroupType = MonitoringGroupType.Partition,
                    IsSkipInitialStateEvent = true
                };
                result.Add(eventZoneArm);
            }

            return result;
        }

        /// <summary>
        /// PartitionDisarm per partition. It uses the same 0-based numbering as
        /// EventsPartitionsFullArm, so arm and disarm for one partition share a number.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsPartitionsDisarming(ITransmitterDevice device)
        {
            var result = new List<MonitoringEventModelBase>();
            for (var i = 0; i < device.Counts.Partitions; i++)
            {
                var eventZoneArm = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_PARTITION_DISARM,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionDisarm, (byte)i),
                    MonitoringGroupType = MonitoringGroupType.Partition,
                    IsSkipInitialStateEvent = true
                };
                result.Add(eventZoneArm);
            }

            return result;
        }


        /// <summary>
        /// Power group, with both name and description taken from the virtual properties and events
        /// from the virtual EventsControlPanelPower.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetControlPanelPowerEventsGroup(ITransmitterDevice device) =>
            new EventsGroupsBuilder()
                .AddGroup(TransmitterPowerEventsGroupName, TransmitterPowerEventsGroupDescription)
                .AddEvents(EventsControlPanelPower(device))
                .Build();

        /// <summary>
        /// Two failure pairs: number 0 for power and number 1 for battery. Here Failure is listed
        /// before FailureEnd, the reverse of the phone-line list. All four entries set
        /// IsSkipInitialStateEvent to true and leave the other flags at their defaults.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsControlPanelPower(ITransmitterDevice device)
        {
            var result = new List<MonitoringEventModelBase>();            
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__POWER,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, 0),
                IsSkipInitialStateEvent = true
            });
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__POWER,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, 0),
                IsSkipInitialStateEvent = true
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__BATTERY,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, 1),
                IsSkipInitialStateEvent = true
            });

            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__BATTERY,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, 1),
                IsSkipInitialStateEvent = true
            });

            return result;
        }
        
        /// <summary>
        /// Private and non-virtual like the phone-line group builder. Only the description property
        /// and EventsControlPanelState can be overridden.
        /// </summary>
        private List<MonitoringEventGroupModel> GetControlPanelStatesEventsGroup(ITransmitterDevice device) =>
            new EventsGroupsBuilder()
                .AddGroup(Resource.TransmitterStatesEventsGroup, TransmitterStatesEventsGroupDescription)
                .AddEvents(EventsControlPanelState(device))
                .Build();

        /// <summary>
        /// Transmitter state events: a service pair, the two SIM failure pairs, a modem reset and
        /// the two dual-SIM switches. All of them set the status, initial-state and SMS flags to
        /// false. The device is not read.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsControlPanelState(ITransmitterDevice device)
        {
            var result = new List<MonitoringEventModelBase>();            

            #region Service state

            // The service state uses StateBegin and StateEnd 9. Number 8 of the same types is the
            // jamming pair in the monitoring-center group.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_SERVICE_BEGIN,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateBegin, 9),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            result.Add(new TransmitterMonitoringEventModel 
            { 
                Name = Resource.MonitorEventEvent_SERVICE_END, 
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateEnd, 9), 
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });

            #endregion

            #region Sim

            // The SIM 1 failure pair (Failure and FailureEnd 4) is tagged MonitoringGroupType.Sim1
            // and carries a NameGrouped text alongside Name.
            result.Add(new TransmitterMonitoringEventModel 
            { 
                Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__SIM_1, 
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, 4),
                MonitoringGroupType = MonitoringGroupType.Sim1,
                NameGrouped = Resource.MonitorEventEvent_SIM_FAILURE,
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            result.Add(new TransmitterMonitoringEventModel 
            { 
                Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__SIM_1, 
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, 4),
                MonitoringGroupType = MonitoringGroupType.Sim1,
                NameGrouped = Resource.MonitorEventEvent_SIM_FAILURE_END,
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            // The SIM 2 failure pair (number 5) is tagged ControlPanel instead and sets no
            // NameGrouped, so it does not share the Sim1 tag used by the SIM 1 entries.
            result.Add(new TransmitterMonitoringEventModel 
            { 
                Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__SIM_2, 
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, 5),
                MonitoringGroupType = MonitoringGroupType.ControlPanel,
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__SIM_2,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, 5),
                MonitoringGroupType = MonitoringGroupType.ControlPanel,
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            
            #endregion

            // The modem reset is Notification 3, tagged ControlPanel.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__MODEM_RESET,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 3),
                MonitoringGroupType = MonitoringGroupType.ControlPanel,
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });

            // Switch-to-SIM2 is Notification 23 under ControlPanel, with no NameGrouped.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__DUALSIM_SWITCH_TO_SIM2,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 23),
                MonitoringGroupType = MonitoringGroupType.ControlPanel,
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });

            // Switch-to-SIM1 is Notification 22. It carries the Sim1 tag and a NameGrouped text,
            // like the SIM 1 failure entries, so all three Sim1 entries have both a tag and a
            // grouped name.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__DUALSIM_SWITCH_TO_SIM1,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 22),
                MonitoringGroupType = MonitoringGroupType.Sim1,
                NameGrouped = Resource.MonitorEventEvent_DUALSIM_SWITCH,
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });

            return result;
        }
    }
}
