/*
 * Builds the catalogue of monitoring events that can be chosen for an LX2NB transmitter, split
 * into groups for inputs, outputs, panel power, partitions, phone line, panel states,
 * communication with the monitoring center and information. GetEvents checks that the device is an
 * ITransmitterDevice, then calls one Get...Group method per group. Each of these makes its own
 * EventsGroupsBuilder, names the group and fills it from a matching Events... method, and
 * GetEvents merges the results in a fixed order. Lists for inputs, outputs and partitions are
 * sized from device.Counts, while the other lists are fixed. The virtual description properties
 * and virtual Events methods let a subclass change texts or event lists while keeping the same
 * group layout.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;
using System.Collections.Generic;

namespace GaltaLio.Services.EventsMonitoringService.Utils
{
    /// <summary>
    /// Stateless apart from the overridable text properties, so every GetEvents call builds new
    /// model objects and nothing is shared between calls or devices.
    /// </summary>
    public class LX2NBEventsFactory : IEventsFactory
    {
        /// <summary>
        /// Group descriptions, and the outputs group name, are read through virtual properties so a
        /// derived factory can point them at other resource strings. The other group names are
        /// taken from Resource directly and cannot be overridden.
        /// </summary>
        protected virtual string InputsOnOffGroupDescription => Resource.EventsGroupDescription_OnOff_Lock_Tamper;
        protected virtual string OutputsEventsGroupName => Resource.OutputsEventsGroup;
        protected virtual string OutputsEventsGroupDescription => Resource.OutputsTransmitterEventsGroupDescription;
        protected virtual string TransmitterPowerEventsGroupDescription => Resource.TransmitterPowerEventsGroupDescription;
        protected virtual string PartitionEventsGroupDescription => Resource.PartitionEventsGroupDescription;
        /// <summary>
        /// The phone line group reads this description, and the group's events are fixed in a
        /// private method, so a subclass can change only its text.
        /// </summary>
        protected virtual string PhoneLineEventsGroupDescription => Resource.PhoneLineWithoutPstnEventsGroupDescription;
        /// <summary>
        /// Description for the panel states group, whose events come from the overridable
        /// EventsControlPanelState.
        /// </summary>
        protected virtual string TransmitterStatesEventsGroupDescription => Resource.TransmitterStatesWithOneSimCardGroupDescription;
        protected virtual string CommunicationWithMonitoringCenterEventsGroupDescription => Resource.CommunicationWithMonitoringCenterEventsGroupDescription;
        protected virtual string InformationEventsGroupDescription => Resource.TransmitterInformationEventsGroupDescription;

        /// <summary>
        /// Reports which device type this factory's event lists describe.
        /// </summary>
        public DeviceType Type => DeviceType.LX2NB;

        /// <summary>
        /// Returns null instead of throwing when the device is not an ITransmitterDevice, so
        /// callers must handle a null result. For a transmitter it always returns all eight groups,
        /// even when some per-channel lists are empty because a count is zero.
        /// </summary>
        public MonitoringEventGroupsModel GetEvents(IDevice device)
        {
            // The as cast gives null for any other device kind, and the check below turns that
            // into the null return.
            ITransmitterDevice transmitterDevice = device as ITransmitterDevice;

            if (transmitterDevice == null)
            {
                return null;
            }

            // The order of the AddGroups calls sets the order of the groups in the result, with
            // inputs first and information last. Each helper returns an already built collection
            // that is merged here.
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
        /// Private and not virtual, so every LX2NB-derived factory gets the same four phone line
        /// events and only the description can vary.
        /// </summary>
        private ICollection<MonitoringEventGroupModel> GetPhoneLineEventsGroup(ITransmitterDevice transmitterDevice)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.PhoneLine, PhoneLineEventsGroupDescription)
                .AddEvents(EventsPhoneLine(transmitterDevice))
                .Build();
        }

        /// <summary>
        /// Two timer indexes, off hook and off hook while idle, each give a timeout event and an
        /// update event. The list does not depend on the device counts, so the argument is not
        /// read.
        /// </summary>
        private List<MonitoringEventModelBase> EventsPhoneLine(ITransmitterDevice transmitterDevice)
        {
            return new List<MonitoringEventModelBase>
            {
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerTimeout, (byte)DeviceTimerIndex.OffHook)
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerUpdate, (byte)DeviceTimerIndex.OffHook)
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK_IDLE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerTimeout, (byte)DeviceTimerIndex.OffHookWhileIdle)
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK_IDLE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerUpdate, (byte)DeviceTimerIndex.OffHookWhileIdle)
                }
            };
        }

        /// <summary>
        /// Unlike most groups, this one passes a third text to AddGroup, the watchdog description,
        /// next to the name and the overridable description. Events come from the virtual
        /// EventsCommunicationWithMonitoringCenter.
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
        /// Virtual so a derived factory can add or drop entries. The device parameter is not read
        /// here, but overrides may use it.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsCommunicationWithMonitoringCenter(ITransmitterDevice device)
        {
            return new List<MonitoringEventModelBase>
            {
                new TransmitterMonitoringEventModel
                {
                    // Seven Notification events come first, with IsStatusEvent,
                    // IsSkipInitialStateEvent and IsSmsNotificationEvent set to false. These are
                    // time update, configuration change start and end, firmware upgrade start and
                    // change, and the GSM and GPRS watchdog messages. Jamming begin and end set
                    // only IsStatusEvent. The SMS facility lock and unlock pair set no flags, so
                    // they keep the model's own defaults.
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__TIME_UPDATE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)DeviceNotification.TimeUpdate),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGE_START,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)DeviceNotification.ConfigurationChangeStart),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGED,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)DeviceNotification.ConfigurationChanged),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_UPGRADE_START,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)DeviceNotification.FirmwareUpgradeStart),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_CHANGED,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)DeviceNotification.FirmwareChanged),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventState__StateGeneral__GSM_WATCHDOG,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)DeviceNotification.GsmWatchdogMessage),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventState__StateGeneral__GPRS_WATCHDOG,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)DeviceNotification.GprsWatchdogMessage),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_STATE_BEGIN__States__JAMMING,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateBegin, (byte)DeviceState.Jamming),
                    IsStatusEvent = false
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_STATE_END__States__JAMMING,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateEnd, (byte)DeviceState.Jamming),
                    IsStatusEvent = false
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_FACILITY_LOCK__Locks__SMSLIMIT,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.FacilityLock, (byte)DeviceFacility.Sms)
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_FACILITY_UNLOCK__Locks__SMSLIMIT,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.FacilityUnlock, (byte)DeviceFacility.Sms)
                }
            };
        }

        /// <summary>
        /// Builds the information group from the overridable description and the virtual
        /// EventsInformation list.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetInformationEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.InformationEventsGroup,
                          InformationEventsGroupDescription)
                .AddEvents(EventsInformation(device))
                .Build();
        }

        /// <summary>
        /// A fixed list of two Notification events, startup and CLIP, with all three flags set to
        /// false. The device is not read.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsInformation(ITransmitterDevice device)
        {
            return new List<MonitoringEventModelBase>
            {
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__STARTUP,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)DeviceNotification.Startup),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CLIP,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)DeviceNotification.CLIP),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                }
            };
        }

        /// <summary>
        /// The group gets a name and three description texts, one overridable and two fixed. Six
        /// subgroups follow, in this order: input on, input off, lock, unlock, tamper and tamper
        /// end. Each subgroup is passed a null second argument, and its events come from a per-zone
        /// method, so a device with zero zones gives empty subgroups (input on can still hold
        /// external inputs).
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
                .AddSubGroup(Resource.MonitorEventEvent_WIRED_INPUT_TAMPER_END, null, EventsInputsTamperRestore(device))
                .Build();
        }

        /// <summary>
        /// Zone inputs get ids 1 to Zones, and external inputs continue the same numbering. For
        /// example, with Zones = 4 and ExternalInputs = 2, zones use ids 1 to 4 and external inputs
        /// use ids 5 and 6. The ids are cast to a byte, so together they must stay within 255.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsArm(ITransmitterDevice device)
        {
            var list = new List<MonitoringEventModelBase>();

            // Zone arm events set IsSkipInitialStateEvent to true, which differs from the external
            // inputs below, where it is false.
            for (int i = 0; i < device.Counts.Zones; i++)
            {
                list.Add(new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_ON,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputArm, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Inputs,
                    IsSkipInitialStateEvent = true
                });
            }

            // The offset Zones + i + 1 keeps external input ids from overlapping zone ids. The
            // external entries use their own resource name and set all three flags to false.
            for (int i = 0; i < device.Counts.ExternalInputs; i++)
            {
                list.Add(new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_ON_EXTERNAL,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputArm, (byte)(device.Counts.Zones + i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Inputs,
                    IsSkipInitialStateEvent = false,
                    IsStatusEvent = false,
                    IsSmsNotificationEvent = false
                });
            }

            return list;
        }

        /// <summary>
        /// Only zones get disarm events, so external inputs have an on event but no off event. The
        /// ids use the same 1-based numbering as EventsInputsArm, so the arm and disarm events of a
        /// zone share an index.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsDisarm(ITransmitterDevice device)
        {
            var list = new List<MonitoringEventModelBase>();

            for (int i = 0; i < device.Counts.Zones; i++)
            {
                list.Add(new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_OFF,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputDisarm, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Inputs,
                    IsSkipInitialStateEvent = true
                });
            }

            return list;
        }

        /// <summary>
        /// One InputLock event per zone, with ids 1 to Zones and all three flags set to false.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsLock(ITransmitterDevice device)
        {
            var list = new List<MonitoringEventModelBase>();

            for (int i = 0; i < device.Counts.Zones; i++)
            {
                list.Add(new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_LOCK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputLock, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Inputs,
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                });
            }

            return list;
        }

        /// <summary>
        /// The unlock events use the EndOfInputLock event type with the same 1-based zone ids as
        /// EventsInputsLock, so each lock event has an unlock event on the same index.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsUnlock(ITransmitterDevice device)
        {
            var list = new List<MonitoringEventModelBase>();

            for (int i = 0; i < device.Counts.Zones; i++)
            {
                list.Add(new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_UNLOCK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.EndOfInputLock, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Inputs,
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                });
            }

            return list;
        }

        /// <summary>
        /// One ZoneTamper event per zone, numbered from 1, with all three flags set to false.
        /// EventsInputsTamperRestore mirrors it with the restore event type.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsTamperBegin(ITransmitterDevice device)
        {
            var list = new List<MonitoringEventModelBase>();

            for (int i = 0; i < device.Counts.Zones; i++)
            {
                list.Add(new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_TAMPER,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.ZoneTamper, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Inputs,
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                });
            }

            return list;
        }
        
        /// <summary>
        /// Same zone numbering as EventsInputsTamperBegin, so begin and restore events of a zone
        /// match by index.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsTamperRestore(ITransmitterDevice device)
        {
            var list = new List<MonitoringEventModelBase>();

            for (int i = 0; i < device.Counts.Zones; i++)
            {
                list.Add(new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_TAMPER_RESTORE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.ZoneTamperRestore, (byte)(i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Inputs,
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                });
            }

            return list;
        }

        /// <summary>
        /// Both the group name and the description are overridable properties. The on and off
        /// subgroups are filled per wired output.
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
        /// Outputs are numbered from 0, unlike inputs, which start at 1. For example, WiredOutputs
        /// = 3 gives ids 0, 1 and 2. The byte loop variable is passed straight in as the event
        /// index, and IsOutputControlEvent is set to false for every entry.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsOutputsOn(ITransmitterDevice device)
        {
            var list = new List<MonitoringEventModelBase>();

            for (byte i = 0; i < device.Counts.WiredOutputs; i++)
            {
                list.Add(new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_OUTPUT_ON,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.OutputOn, i),
                    MonitoringGroupType = MonitoringGroupType.Outputs,
                    IsOutputControlEvent = false,
                });
            }

            return list;
        }

        /// <summary>
        /// Uses the same 0-based output numbering as EventsOutputsOn, so the on and off events of
        /// an output share an index.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsOutputsOff(ITransmitterDevice device)
        {
            var list = new List<MonitoringEventModelBase>();

            for (byte i = 0; i < device.Counts.WiredOutputs; i++)
            {
                list.Add(new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_OUTPUT_OFF,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.OutputOff, i),
                    MonitoringGroupType = MonitoringGroupType.Outputs,
                    IsOutputControlEvent = false,
                });
            }

            return list;
        }

        /// <summary>
        /// The partitions group has two subgroups, arm and disarm, each with one event per
        /// partition from device.Counts.Partitions.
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
        /// Partition ids start at 0, so Partitions = 2 gives ids 0 and 1. The event type is
        /// PartitionArmOld, and IsSkipInitialStateEvent is set to true.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsPartitionsFullArm(ITransmitterDevice device)
        {
            var list = new List<MonitoringEventModelBase>();

            for (int i = 0; i < device.Counts.Partitions; i++)
            {
                list.Add(new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_PARTITION_ARM,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionArmOld, (byte)i),
                    MonitoringGroupType = MonitoringGroupType.Partitions,
                    IsSkipInitialStateEvent = true
                });
            }

            return list;
        }

        /// <summary>
        /// Uses the same 0-based ids as EventsPartitionsFullArm, with the PartitionDisarm type and
        /// IsSkipInitialStateEvent set to true.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsPartitionsDisarming(ITransmitterDevice device)
        {
            var list = new List<MonitoringEventModelBase>();

            for (int i = 0; i < device.Counts.Partitions; i++)
            {
                list.Add(new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_PARTITION_DISARM,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionDisarm, (byte)i),
                    MonitoringGroupType = MonitoringGroupType.Partitions,
                    IsSkipInitialStateEvent = true
                });
            }

            return list;
        }

        /// <summary>
        /// The power group holds a fixed pair of events from EventsControlPanelPower, with no
        /// subgroups.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetControlPanelPowerEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder().AddGroup(Resource.TransmitterPowerEventsGroup,
                                                      TransmitterPowerEventsGroupDescription)
                                            .AddEvents(EventsControlPanelPower(device))
                                            .Build();
        }

        /// <summary>
        /// The power supply failure begin and end events both set IsSkipInitialStateEvent to true.
        /// They are the only fixed-list events here that set this flag.
        /// </summary>
        private List<MonitoringEventModelBase> EventsControlPanelPower(ITransmitterDevice device)
        {
            return new List<MonitoringEventModelBase>
            {
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__POWER,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, (byte)DeviceFailingItem.PowerSupply),
                    IsSkipInitialStateEvent = true
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__POWER,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, (byte)DeviceFailingItem.PowerSupply),
                    IsSkipInitialStateEvent = true
                }
            };
        }

        /// <summary>
        /// Private, so the group layout is fixed, but its contents come from the virtual
        /// EventsControlPanelState and its text from an overridable property.
        /// </summary>
        private List<MonitoringEventGroupModel> GetControlPanelStatesEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.TransmitterStatesEventsGroup,
                          TransmitterStatesEventsGroupDescription)
                .AddEvents(EventsControlPanelState(device)).Build();
        }

        /// <summary>
        /// By default this gives the InService state begin and end pair, with all three flags set
        /// to false. Overrides can return other states without changing the group.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsControlPanelState(ITransmitterDevice device)
        {
            return new List<MonitoringEventModelBase>
            {
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_SERVICE_BEGIN,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateBegin, (byte)DeviceState.InService),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_SERVICE_END,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateEnd, (byte)DeviceState.InService),
                    IsStatusEvent = false,
                    IsSkipInitialStateEvent = false,
                    IsSmsNotificationEvent = false
                }
            };
        }
    }
}
