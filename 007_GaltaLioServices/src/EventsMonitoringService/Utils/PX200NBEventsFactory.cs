/*
 * Builds the catalogue of monitoring events a PX200NB transmitter can report, grouped for display
 * and selection. GetEvents checks that the device is a transmitter. It then calls one group method
 * per area (inputs, outputs, power, partitions, phone line, states, communication, information)
 * and hands each result, in that order, to an outer EventsGroupsBuilder. Each group method opens
 * its own builder, adds a named group with either a flat event list or labelled subgroups, and
 * builds it. The input, output and partition lists are sized from device.Counts, the other lists
 * are fixed, and every call creates new models with no state kept between calls.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;
using System;
using System.Collections.Generic;

namespace GaltaLio.Services.EventsMonitoringService.Utils
{
    /// <summary>
    /// Event catalogue for DeviceType.PX200NB. Group descriptions are virtual properties and
    /// several event lists are virtual methods, so a derived factory can replace texts or lists.
    /// The phone-line and power lists are private and cannot be replaced.
    /// </summary>
    public class PX200NBEventsFactory : IEventsFactory
    {
        /// <summary>
        /// This is only the first of the four texts passed for the inputs group; the other three
        /// are fixed resource strings in GetInputsEventsGroup.
        /// </summary>
        protected virtual string InputsOnOffGroupDescription => Resource.EventsGroupDescription_OnOff_Lock_Tamper;
        /// <summary>
        /// The outputs group is the only group whose name, and not just its description, can be
        /// overridden; every other group name is a fixed resource string.
        /// </summary>
        protected virtual string OutputsEventsGroupName => Resource.OutputsEventsGroup;
        protected virtual string OutputsEventsGroupDescription => Resource.OutputsTransmitterEventsGroupDescription;
        /// <summary>
        /// Used as the description of the power group, whose name stays
        /// Resource.TransmitterPowerEventsGroup.
        /// </summary>
        protected virtual string TransmitterPowerEventsGroupDescription => Resource.TransmitterPowerAndBatteryEventsGroupDescription;
        protected virtual string PartitionEventsGroupDescription => Resource.PartitionEventsGroupDescription;
        /// <summary>
        /// A derived class can replace this text even though the phone-line event list behind it is
        /// private and fixed.
        /// </summary>
        protected virtual string PhoneLineEventsGroupDescription => Resource.PhoneLineEventsGroupDescription;
        protected virtual string TransmitterStatesEventsGroupDescription => Resource.TransmitterStatesGroupDescription;
        /// <summary>
        /// Only this text of the communication group can be overridden; the watchdog description
        /// passed after it in the group call is a fixed resource string.
        /// </summary>
        protected virtual string CommunicationWithMonitoringCenterEventsGroupDescription => Resource.CommunicationWithMonitoringCenterEventsGroupDescription;
        protected virtual string InformationEventsGroupDescription => Resource.TransmitterInformationEventsGroupDescription;

        /// <summary>
        /// Not virtual, so a derived factory cannot override it and still reports PX200NB here
        /// unless it re-implements the interface member.
        /// </summary>
        public DeviceType Type => DeviceType.PX200NB;

        /// <summary>
        /// The device is read only through ITransmitterDevice, for its Counts. Each group method
        /// runs before its AddGroups call, so the lists are built in the order shown.
        /// </summary>
        public MonitoringEventGroupsModel GetEvents(IDevice device)
        {
            // Any device that does not implement ITransmitterDevice, null included, yields null
            // rather than an empty catalogue, so callers must check the result for null.
            if (!(device is ITransmitterDevice transmitterDevice))
            {
                return null;
            }

            // Each group method returns a collection already built by its own builder; this outer
            // builder only receives those collections and builds the final model.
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
        /// Both this method and the list it uses are private and non-virtual, so a derived factory
        /// can change the phone-line group only through PhoneLineEventsGroupDescription.
        /// </summary>
        private ICollection<MonitoringEventGroupModel> GetPhoneLineEventsGroup(ITransmitterDevice transmitterDevice)
        {
            // Flat group: events are attached directly under the group with AddEvents, with no
            // subgroups.
            return new EventsGroupsBuilder()
                .AddGroup(Resource.PhoneLine, PhoneLineEventsGroupDescription)
                .AddEvents(EventsPhoneLine(transmitterDevice))
                .Build();
        }

        /// <summary>
        /// Six fixed entries: phone-line failure end and begin, then timeout and update for the
        /// OffHook and OffHookIdle timers. Each item code is the enum value cast to byte.
        /// </summary>
        private List<MonitoringEventModelBase> EventsPhoneLine(ITransmitterDevice transmitterDevice)
        {
            return new List<MonitoringEventModelBase>
            {
                new TransmitterMonitoringEventModel
                {
                    // Failure end is listed before failure begin here, the reverse of the order
                    // used in EventsControlPanelPower.
                    Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__PHONE_LINE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, (byte)TransmitterFailureItem.PhoneLine)
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__PHONE_LINE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, (byte)TransmitterFailureItem.PhoneLine)
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerTimeout, (byte)TransmitterTimerItem.OffHook)
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerUpdate, (byte)TransmitterTimerItem.OffHook)
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK_IDLE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerTimeout, (byte)TransmitterTimerItem.OffHookIdle)
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK_IDLE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerUpdate, (byte)TransmitterTimerItem.OffHookIdle)
                },
            };
        }

        /// <summary>
        /// Protected but not virtual. To change these events, a derived class overrides
        /// EventsCommunicationWithMonitoringCenter rather than this method. Three texts go to
        /// AddGroup: the group name, the overridable description and a fixed watchdog description.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetCommunicationWithMonitoringCenterEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.CommunicationWithMonitoringCenterEventsGroup,
                    CommunicationWithMonitoringCenterEventsGroupDescription,
                    Resource.WatchdogCommunicationWithMonitoringCenterEventsGroupDescription)
                .AddEvents(EventsCommunicationWithMonitoringCenter(device))
                .Build();
        }

        /// <summary>
        /// Fixed list of 21 entries. It holds seven notifications, jamming begin and end, SMS-limit
        /// lock and unlock, and RS232 timer timeout and update. It ends with lost and restore pairs
        /// for four bearers: cellular network, GPRS, server and SMS. An override replaces the whole
        /// list, so it must repeat any entries it wants to keep.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsCommunicationWithMonitoringCenter(ITransmitterDevice device)
        {
            // Entries that set no flag, such as the SMS-limit and RS232 timer ones, keep whatever
            // defaults TransmitterMonitoringEventModel gives them. The jamming entries set only
            // IsStatusEvent. The rest pin all three flags to false.
            return new List<MonitoringEventModelBase>
            {
                // Notifications
                new TransmitterMonitoringEventModel
                {
                    // Values from TransmitterNotification and TransmitterSpecialNotification are
                    // both cast into the same byte under the Notification type. An entry is
                    // therefore identified by that type and byte pair, not by which enum produced
                    // the byte.
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__TIME_UPDATE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)TransmitterNotification.TimeUpdate),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGE_START,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)TransmitterSpecialNotification.ConfigurationChangeStart),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGED,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)TransmitterSpecialNotification.ConfigurationChange),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_UPGRADE_START,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)TransmitterSpecialNotification.FirmwareUpgradeStart),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_CHANGED,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)TransmitterSpecialNotification.FirmwareChanged),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },

                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventState__StateGeneral__GSM_WATCHDOG,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)TransmitterNotification.Rs232Test),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventState__StateGeneral__GPRS_WATCHDOG,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)TransmitterNotification.GprsWatchdog),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
                // States
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_STATE_BEGIN__States__JAMMING,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateBegin, (byte)TransmitterState.Jammed),
                    IsStatusEvent = false,
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_STATE_END__States__JAMMING,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateEnd, (byte)TransmitterState.Jammed),
                    IsStatusEvent = false,
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_FACILITY_LOCK__Locks__SMSLIMIT,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.FacilityLock, (byte)TransmitterLocked.SmsLimit)
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_FACILITY_UNLOCK__Locks__SMSLIMIT,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.FacilityUnlock, (byte)TransmitterLocked.SmsLimit)
                },

                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__RS232_TEST,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerTimeout, (byte)TransmitterTimerItem.Rs232)
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_TIMER_UPDATE__TimerItems__RS232_TEST,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerUpdate, (byte)TransmitterTimerItem.Rs232)
                },

                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__CELLULAR_NETWORK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, (byte)TransmitterBearer.CellularNetwork),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__CELLULAR_NETWORK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, (byte)TransmitterBearer.CellularNetwork),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__GPRS,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, (byte)TransmitterBearer.Gprs),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__GPRS,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, (byte)TransmitterBearer.Gprs),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__SERVER,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, (byte)TransmitterBearer.Server),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__SERVER,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, (byte)TransmitterBearer.Server),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__SMS,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, (byte)TransmitterBearer.Sms),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__SMS,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, (byte)TransmitterBearer.Sms),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
            };
        }

        /// <summary>
        /// Same shape as the communication group: the builder code is fixed, while the list comes
        /// from the overridable EventsInformation.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetInformationEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.InformationEventsGroup, InformationEventsGroupDescription)
                .AddEvents(EventsInformation(device))
                .Build();
        }

        /// <summary>
        /// Two notification entries, Startup and ClipNumber, both with all three flags set to false
        /// explicitly; an override replaces both.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsInformation(ITransmitterDevice device)
        {
            return new List<MonitoringEventModelBase>()
            {
                // Notifications
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__STARTUP,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)TransmitterNotification.Startup),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CLIP,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)TransmitterNotification.ClipNumber),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
            };
        }

        /// <summary>
        /// Four texts go to AddGroup, and only the first comes from an overridable property. Six
        /// subgroups follow in begin and end pairs: arm/disarm, lock/unlock and tamper/tamper end.
        /// Each subgroup passes null as its second argument and a list computed from the device's
        /// counts.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetInputsEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.Inputs, InputsOnOffGroupDescription, Resource.EventsGroupDescription_OnOff_Tamper, Resource.EventsGroupDescription_OnOff)
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_ON_GroupDescription, null, EventsInputsArm(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_OFF_GroupDescription, null, EventsInputsDisarm(device))

                .AddSubGroup(Resource.MonitorEventEvent_INPUT_LOCK, null, EventsInputsLock(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_UNLOCK, null, EventsInputsUnlock(device))

                .AddSubGroup(Resource.MonitorEventEvent_WIRED_INPUT_TAMPER, null, EventsInputsTamperBegin(device))
                .AddSubGroup(Resource.MonitorEventEvent_WIRED_INPUT_TAMPER_END, null, EventsInputsTamperRestore(device))
                .Build();
        }

        /// <summary>
        /// Numbers zones and external inputs in one running sequence. Zones 1 to Zones-1 keep their
        /// device numbers and SetVirtualNumber is not called for them. The zone reported as device
        /// number 0 is placed last with virtual number Zones, and external inputs follow. Example
        /// with Zones = 4 and ExternalInputs = 2: device numbers 1, 2, 3, then 0 shown as 4, then 4
        /// shown as 5 and 5 shown as 6.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsArm(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>();

            // Runs Zones-1 times, covering device numbers 1 to Zones-1; with the number-0 entry
            // added after the loop, this gives Zones entries. With Zones = 1, the loop adds
            // nothing and only the number-0 entry remains.
            for (int i = 0; i < device.Counts.Zones - 1; i++)
            {
                // Zone arm entries skip the initial state and leave the status and SMS flags at
                // the model's defaults.
                MonitoringEventModelBase eventModel = new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_ON,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputArm, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.InputsGroup,
                    IsSkipInitialStateEvent = true,
                };
                events.Add(eventModel);
            }

            // Carries the same text and flags as the looped zones and differs only in its device
            // number 0 and in being given a virtual number.
            MonitoringEventModelBase eventModelVirtualZoneArm = new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_INPUT_ON,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputArm, 0),
                MonitoringGroupType = MonitoringGroupType.InputsGroup,
                IsSkipInitialStateEvent = true,
            };

            // сквозная нумерация для входов
            eventModelVirtualZoneArm.SetVirtualNumber((byte)device.Counts.Zones);

            // Added after zones 1 to Zones-1, so device number 0 comes last among the zones in the
            // list.
            events.Add(eventModelVirtualZoneArm);

            // Only the arm list covers external inputs; the disarm, lock, unlock and tamper lists
            // stop at the zones.
            for (int i = 0; i < device.Counts.ExternalInputs; i++)
            {
                // External inputs use their own text and, unlike zones, do not skip the initial
                // state. The first external input's device number equals Zones, the virtual number
                // already given to zone 0, and its own virtual number is one higher. The byte
                // casts keep only the low eight bits of the sums.
                MonitoringEventModelBase eventModel = new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_ON_EXTERNAL,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputArm, (byte)(device.Counts.Zones + i)),
                    MonitoringGroupType = MonitoringGroupType.InputsGroup,
                    IsSkipInitialStateEvent = false,
                    IsStatusEvent = false,
                    IsSmsNotificationEvent = false
                };

                // сквозная нумерация для внешних входов
                eventModel.SetVirtualNumber((byte)(device.Counts.Zones + i + 1));

                events.Add(eventModel);
            }

            return events;
        }

        /// <summary>
        /// Same numbering as the zone part of EventsInputsArm, using the disarm type and text. For
        /// example, Zones = 3 gives device numbers 1 and 2, then 0 shown as 3. External inputs are
        /// not listed.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsDisarm(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>();

            // Same Zones-1 bound as in EventsInputsArm; the number-0 entry below completes the
            // set.
            for (int i = 0; i < device.Counts.Zones - 1; i++)
            {
                MonitoringEventModelBase eventModel = new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_OFF,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputDisarm, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.InputsGroup,
                    IsSkipInitialStateEvent = true,
                };
                events.Add(eventModel);
            }

            MonitoringEventModelBase eventModelVirtualZoneDisarm = new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_INPUT_OFF,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputDisarm, 0),
                MonitoringGroupType = MonitoringGroupType.InputsGroup,
                IsSkipInitialStateEvent = true,
            };

            // сквозная нумерация для входов
            eventModelVirtualZoneDisarm.SetVirtualNumber((byte)device.Counts.Zones);

            events.Add(eventModelVirtualZoneDisarm);

            return events;
        }

        /// <summary>
        /// Lock entries use the same zone numbering but set all three flags to false explicitly, so
        /// they neither skip the initial state nor count as status or SMS events.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsLock(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>();

            for (int i = 0; i < device.Counts.Zones - 1; i++)
            {
                MonitoringEventModelBase eventModel = new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_LOCK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputLock, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.InputsGroup,
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                };
                events.Add(eventModel);
            }

            MonitoringEventModelBase eventModelVirtualZoneLock = new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_INPUT_LOCK,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputLock, 0),
                MonitoringGroupType = MonitoringGroupType.InputsGroup,
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false,
            };

            // сквозная нумерация для входов
            eventModelVirtualZoneLock.SetVirtualNumber((byte)device.Counts.Zones);

            events.Add(eventModelVirtualZoneLock);

            return events;
        }

        /// <summary>
        /// Pairs with EventsInputsLock through EndOfInputLock over the same zone numbers, with the
        /// same flags.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsUnlock(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>();

            for (int i = 0; i < device.Counts.Zones - 1; i++)
            {
                MonitoringEventModelBase eventModel = new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_UNLOCK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.EndOfInputLock, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.InputsGroup,
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                };
                events.Add(eventModel);
            }

            MonitoringEventModelBase eventModelVirtualZoneUnlock = new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_INPUT_UNLOCK,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.EndOfInputLock, 0),
                MonitoringGroupType = MonitoringGroupType.InputsGroup,
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false,
            };

            // сквозная нумерация для входов
            eventModelVirtualZoneUnlock.SetVirtualNumber((byte)device.Counts.Zones);

            events.Add(eventModelVirtualZoneUnlock);

            return events;
        }

        /// <summary>
        /// Tamper begin entries are the only input events here marked as both status and SMS
        /// notification events. Their numbering matches the other zone lists, with device number 0
        /// shown as Zones.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsTamperBegin(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>();

            for (int i = 0; i < device.Counts.Zones - 1; i++)
            {
                MonitoringEventModelBase eventModel = new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_TAMPER,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.ZoneTamper, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.InputsGroup,
                    IsStatusEvent = true,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = true,
                };
                events.Add(eventModel);
            }

            MonitoringEventModelBase eventModelVirtualZoneTemperBegin = new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_INPUT_TAMPER,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.ZoneTamper, 0),
                MonitoringGroupType = MonitoringGroupType.InputsGroup,
                IsStatusEvent = true,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = true,
            };

            // сквозная нумерация для входов
            eventModelVirtualZoneTemperBegin.SetVirtualNumber((byte)device.Counts.Zones);

            events.Add(eventModelVirtualZoneTemperBegin);

            return events;
        }

        /// <summary>
        /// Mirror of EventsInputsTamperBegin using ZoneTamperRestore, with the same numbering and
        /// flags, so each begin entry has a matching restore entry.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsTamperRestore(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>();

            for (int i = 0; i < device.Counts.Zones - 1; i++)
            {
                MonitoringEventModelBase eventModel = new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_TAMPER_RESTORE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.ZoneTamperRestore, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.InputsGroup,
                    IsStatusEvent = true,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = true,
                };
                events.Add(eventModel);
            }

            MonitoringEventModelBase eventModelVirtualZoneTemperRestore = new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_INPUT_TAMPER_RESTORE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.ZoneTamperRestore, 0),
                MonitoringGroupType = MonitoringGroupType.InputsGroup,
                IsStatusEvent = true,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = true,
            };

            // сквозная нумерация для входов
            eventModelVirtualZoneTemperRestore.SetVirtualNumber((byte)device.Counts.Zones);

            events.Add(eventModelVirtualZoneTemperRestore);

            return events;
        }

        /// <summary>
        /// Group name and description both come from overridable properties. The two subgroups, on
        /// and off, each hold one entry per wired output.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetOutputsEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(OutputsEventsGroupName, OutputsEventsGroupDescription)
                .AddSubGroup(Resource.MonitorEventEvent_OUTPUT_ON, null, EventsOutputsOn(device))
                .AddSubGroup(Resource.MonitorEventEvent_OUTPUT_OFF, null, EventsOutputsOff(device))
                .Build();
        }

        /// <summary>
        /// Outputs are numbered from 0 on the device but shown from 1: event number i, virtual
        /// number i + 1. Example with WiredOutputs = 3: device numbers 0, 1, 2 shown as 1, 2, 3.
        /// Zero outputs give an empty list.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsOutputsOn(ITransmitterDevice device)
        {
            var events = new List<MonitoringEventModelBase>();

            // The loop variable is a byte, so it goes into MonitoringEventBase directly, while i +
            // 1 below is computed as int and cast back.
            for (byte i = 0; i < device.Counts.WiredOutputs; i++)
            {
                // IsOutputControlEvent is set to false explicitly; the other flags take the
                // model's defaults.
                MonitoringEventModelBase eventModel = new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_OUTPUT_ON,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.OutputOn, i),
                    MonitoringGroupType = MonitoringGroupType.OutputsGroup,
                    IsOutputControlEvent = false
                };

                // Set after construction because it is a method call, not an initializer property;
                // it makes the shown number one higher than the device number.
                eventModel.SetVirtualNumber((byte)(i + 1));

                events.Add(eventModel);
            }

            return events;
        }

        /// <summary>
        /// Same numbering as EventsOutputsOn, using the OutputOff type and text.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsOutputsOff(ITransmitterDevice device)
        {
            var events = new List<MonitoringEventModelBase>();

            for (byte i = 0; i < device.Counts.WiredOutputs; i++)
            {
                MonitoringEventModelBase eventModel = new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_OUTPUT_OFF,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.OutputOff, i),
                    MonitoringGroupType = MonitoringGroupType.OutputsGroup,
                    IsOutputControlEvent = false
                };

                eventModel.SetVirtualNumber((byte)(i + 1));

                events.Add(eventModel);
            }

            return events;
        }

        /// <summary>
        /// Partition group with arm and disarm subgroups, each holding one entry per partition.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetPartitionEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.PartitionEventsGroup, PartitionEventsGroupDescription)
                .AddSubGroup(Resource.MonitorEventEvent_PARTITION_ARM, null, EventsPartitionsFullArm(device))
                .AddSubGroup(Resource.MonitorEventEvent_PARTITION_DISARM, null, EventsPartitionsDisarming(device))
                .Build();
        }

        /// <summary>
        /// Unlike inputs and outputs, partitions keep their 0-based device numbers and
        /// SetVirtualNumber is not called. Arming uses the PartitionArmOld type. Example with
        /// Partitions = 2: numbers 0 and 1. Zero partitions give an empty list.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsPartitionsFullArm(ITransmitterDevice device)
        {
            var events = new List<MonitoringEventModelBase>();

            for (int i = 0; i < device.Counts.Partitions; i++)
            {
                MonitoringEventModelBase eventModel = new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_PARTITION_ARM,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionArmOld, (byte)i),
                    MonitoringGroupType = MonitoringGroupType.PartitionsGroup,
                    IsSkipInitialStateEvent = true,
                };
                events.Add(eventModel);
            }
            return events;
        }

        /// <summary>
        /// Pairs with EventsPartitionsFullArm using PartitionDisarm over the same numbers, 0 to
        /// Partitions-1.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsPartitionsDisarming(ITransmitterDevice device)
        {
            var events = new List<MonitoringEventModelBase>();

            for (int i = 0; i < device.Counts.Partitions; i++)
            {
                MonitoringEventModelBase eventModel = new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_PARTITION_DISARM,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionDisarm, (byte)i),
                    MonitoringGroupType = MonitoringGroupType.PartitionsGroup,
                    IsSkipInitialStateEvent = true,
                };
                events.Add(eventModel);
            }
            return events;
        }

        /// <summary>
        /// A protected group method over a private list, so a derived factory can reuse this group
        /// but can change only its description.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetControlPanelPowerEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.TransmitterPowerEventsGroup, TransmitterPowerEventsGroupDescription)
                .AddEvents(EventsControlPanelPower(device))
                .Build();
        }

        /// <summary>
        /// Begin and end pairs for power, battery and very-low-battery failures, all set to skip
        /// the initial state. Only the very-low-battery pair also sets IsStatusEvent to false
        /// explicitly.
        /// </summary>
        private List<MonitoringEventModelBase> EventsControlPanelPower(ITransmitterDevice device)
        {
            return new List<MonitoringEventModelBase>
            {
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__POWER,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, (byte)TransmitterFailureItem.Power),
                    IsSkipInitialStateEvent = true
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__POWER,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, (byte)TransmitterFailureItem.Power),
                    IsSkipInitialStateEvent = true
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__BATTERY,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, (byte)TransmitterFailureItem.Battery),
                    IsSkipInitialStateEvent = true
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__BATTERY,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, (byte)TransmitterFailureItem.Battery),
                    IsSkipInitialStateEvent = true
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__VERY_LOW_BATTERY,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, (byte)TransmitterFailureItem.VeryLowBattery),
                    IsSkipInitialStateEvent = true,
                    IsStatusEvent = false
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__VERY_LOW_BATTERY,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, (byte)TransmitterFailureItem.VeryLowBattery),
                    IsSkipInitialStateEvent = true,
                    IsStatusEvent = false
                },
            };
        }

        /// <summary>
        /// Private wrapper, but its list comes from the virtual EventsControlPanelState, so a
        /// derived factory changes the states group by overriding that method.
        /// </summary>
        private List<MonitoringEventGroupModel> GetControlPanelStatesEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.TransmitterStatesEventsGroup, TransmitterStatesEventsGroupDescription)
                .AddEvents(EventsControlPanelState(device))
                .Build();
        }

        /// <summary>
        /// Service state begin and end, both with all three flags set to false; an override
        /// replaces the pair.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsControlPanelState(ITransmitterDevice device)
        {
            return new List<MonitoringEventModelBase>
            {
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_SERVICE_BEGIN,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateBegin, (byte)TransmitterState.Service),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_SERVICE_END,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateEnd, (byte)TransmitterState.Service),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false,
                },
            };
        }
    }
}
