/*
 * Builds the monitoring-event tree for a WX2NB transmitter. GetEvents returns null unless the
 * device is an ITransmitterDevice; otherwise it merges eight groups in a fixed order. Each
 * Get...Group method uses its own EventsGroupsBuilder to add one named group whose description
 * comes from a virtual property. It then fills that group with either a flat event list or
 * sub-groups and returns the built collection. Per-channel lists are sized from device.Counts
 * (zones, external inputs, wired outputs, partitions), and the other lists are fixed. No state is
 * kept between calls, so each call creates new models.
 */
namespace GaltaLio.Services.EventsMonitoringService.Utils
{
    using Domain.Device;
    using Domain.Monitoring.MonitoringEvent;
    using Domain.MonitoringEvent;
    using Models;
    using Models.MonitoringEvent;
    using System.Collections.Generic;
    using Resources;

    /// <summary>
    /// Класс, отвечающий за построение связей монитроинга для WX2NB
    /// </summary>
    public class WX2NBEventsFactory : IEventsFactory
    {
        /// <inheritdoc />
        public DeviceType Type => DeviceType.WX2NB;

        /// <summary>
        /// Group descriptions are virtual so a derived factory can reuse every list builder here
        /// and swap only the resource text. Group titles are read straight from Resource inside the
        /// Get...Group methods, except the outputs title below.
        /// </summary>
        protected virtual string InputsOnOffGroupDescription => Resource.EventsGroupDescription_OnOff_Lock_Tamper;

        /// <summary>
        /// The only overridable group title; every other group name is fixed inside its builder
        /// chain.
        /// </summary>
        protected virtual string OutputsEventsGroupName => Resource.OutputsEventsGroup;

        protected virtual string OutputsEventsGroupDescription => Resource.OutputsTransmitterEventsGroupDescription;

        protected virtual string TransmitterPowerEventsGroupDescription => Resource.Wx2nbTransmitterPowerEventsGroupDescription;

        protected virtual string PartitionEventsGroupDescription => Resource.PartitionEventsGroupDescription;

        protected virtual string PhoneLineEventsGroupDescription => Resource.PhoneLineWithoutPstnEventsGroupDescription;

        protected virtual string TransmitterStatesEventsGroupDescription => Resource.TransmitterStatesWithOneSimCardGroupDescription;

        protected virtual string CommunicationWithMonitoringCenterEventsGroupDescription => Resource.Wx2nbCommunicationWithMonitoringCenterEventsGroupDescription;

        protected virtual string InformationEventsGroupDescription => Resource.Wx2nbTransmitterInformationEventsGroupDescription;

        /// <inheritdoc />
        public MonitoringEventGroupsModel GetEvents(IDevice device)
        {
            // Anything that is not a transmitter, null included, yields null rather than an empty
            // model, so callers must check the result before using it.
            if (!(device is ITransmitterDevice transmitterDevice))
            {
                return null;
            }

            // The groups are passed to the builder in the order written here: inputs, outputs,
            // power, partitions, phone line, states, monitoring-centre communication, information.
            // Each AddGroups call receives a collection already built by a separate builder, so
            // the group methods share no builder instance and can be reordered independently.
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
        /// Private and non-virtual, as is its event list, so a derived factory can change this
        /// group only through PhoneLineEventsGroupDescription.
        /// </summary>
        private ICollection<MonitoringEventGroupModel> GetPhoneLineEventsGroup(ITransmitterDevice transmitterDevice)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.PhoneLine, PhoneLineEventsGroupDescription)
                .AddEvents(EventsPhoneLine(transmitterDevice))
                .Build();
        }
        
        /// <summary>
        /// Two timer kinds, each with a timeout and an update event, give four fixed entries. The
        /// list does not depend on any of the device's counts.
        /// </summary>
        private List<MonitoringEventModelBase> EventsPhoneLine(ITransmitterDevice transmitterDevice)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>
            {
                new TransmitterMonitoringEventModel
                {
                    // The second argument is the timer kind's byte value, so timeout and update
                    // for the same timer share one number and differ only in event type.
                    Name = Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerTimeout, (byte) TimerType.OFF_HOOK),
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerUpdate, (byte) TimerType.OFF_HOOK),
                },

                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK_IDLE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerTimeout, (byte) TimerType.OFF_HOOK_IDLE),
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK_IDLE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerUpdate, (byte) TimerType.OFF_HOOK_IDLE),
                }
            };

            return events;
        }

        /// <summary>
        /// Protected so derived factories keep this group's title and shape while replacing its
        /// contents through the virtual EventsCommunicationWithMonitoringCenter.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetCommunicationWithMonitoringCenterEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.CommunicationWithMonitoringCenterEventsGroup, CommunicationWithMonitoringCenterEventsGroupDescription)
                .AddEvents(EventsCommunicationWithMonitoringCenter(device))
                .Build();
        }
        
        /// <summary>
        /// Fixed list of eight entries: five time, configuration and firmware notifications, a
        /// Wi-Fi watchdog notification, and the lost/restored pair for the server bearer. A derived
        /// factory overrides this to add or drop entries without touching the group builder.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsCommunicationWithMonitoringCenter(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>
            {
                new TransmitterMonitoringEventModel
                {
                    // Every entry in this list sets IsStatusEvent to false. The watchdog entry
                    // takes its name from a state resource but is still raised as a Notification
                    // event.
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__TIME_UPDATE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)NotificationEventNumber.TIME_UPDATE),
                    IsStatusEvent = false
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGE_START,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)NotificationEventNumber.CONFIGURATION_CHANGE_START),
                    IsStatusEvent = false
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGED,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)NotificationEventNumber.CONFIGURATION_CHANGED),
                    IsStatusEvent = false
                },
                            
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_UPGRADE_START,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)NotificationEventNumber.FIRMWARE_UPGRADE_START),
                    IsStatusEvent = false
                },
                           
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_CHANGED,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)NotificationEventNumber.FIRMWARE_CHANGED),
                    IsStatusEvent = false
                },
                                        
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventState__StateGeneral__WIFI_WATCHDOG,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)NotificationEventNumber.WIFI_WATCHDOG),
                    IsStatusEvent = false
                },
                    
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__SERVER,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, (byte)BearerType.SERVER),
                    IsStatusEvent = false
                },
            
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__SERVER,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, (byte)BearerType.SERVER),
                    IsStatusEvent = false
                },
            };
        
            return events;
        }
        
        /// <summary>
        /// Same shape as the communication group: a fixed title, a virtual description and a
        /// virtual event list.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetInformationEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.InformationEventsGroup, InformationEventsGroupDescription)
                .AddEvents(EventsInformation(device))
                .Build();
        }

        /// <summary>
        /// A single STARTUP notification; virtual so that other transmitter variants can extend the
        /// list.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsInformation(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>
            {
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__STARTUP,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, (byte)NotificationEventNumber.STARTUP),
                    IsStatusEvent = false
                }
            };

            return events;
        }
        
        /// <summary>
        /// Six sub-groups in on/off, lock/unlock and tamper/restore pairs. Only the arm sub-group
        /// also lists external inputs; the other five cover zones only.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetInputsEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.Inputs, InputsOnOffGroupDescription)
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_ON_GroupDescription, subEvents: EventsInputsArm(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_OFF_GroupDescription, subEvents: EventsInputsDisarm(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_LOCK, subEvents: EventsInputsLock(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_UNLOCK, subEvents: EventsInputsUnlock(device))
                .AddSubGroup(Resource.MonitorEventEvent_WIRED_INPUT_TAMPER, subEvents: EventsInputsTamperBegin(device))
                .AddSubGroup(Resource.MonitorEventEvent_WIRED_INPUT_TAMPER_END, subEvents: EventsInputsTamperRestore(device))
                .Build();
        }
        
        protected List<MonitoringEventModelBase> EventsInputsArm(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>();
            // Zones are numbered from 1: with Zones = 4 the loop yields event numbers 1, 2, 3, 4.
            // A zero or negative count adds nothing. The byte cast keeps only the low eight bits
            // in the default unchecked context.
            for (int i = 0; i < device.Counts.Zones; i++)
            {
                // Zone arm entries set IsSkipInitialStateEvent but leave IsStatusEvent at whatever
                // default the model gives it.
                var zone = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_ON,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputArm, (byte) (i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Inputs,
                    IsSkipInitialStateEvent = true,
                };
                events.Add(zone);
            }

            // External inputs continue the numbering after the last zone: Zones = 8 and
            // ExternalInputs = 2 give numbers 9 and 10. They get their own name and IsStatusEvent
            // = false, unlike the zone entries above.
            for (int i = 0; i < device.Counts.ExternalInputs; i++)
            {
                var externalInput = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_ON_EXTERNAL,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputArm, (byte)(device.Counts.Zones + i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Inputs,
                    IsSkipInitialStateEvent = true,
                    IsStatusEvent = false
                };
                events.Add(externalInput);
            }
            
            return events;
        }
        
        /// <summary>
        /// Mirrors the zone part of EventsInputsArm with InputDisarm and the same 1-based numbers,
        /// so the arm and disarm entries for zone n share number n. External inputs get no disarm
        /// entry.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsDisarm(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>();
            for (int i = 0; i < device.Counts.Zones; i++)
            {
                var zone = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_OFF,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputDisarm, (byte) (i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Inputs,
                    IsSkipInitialStateEvent = true,
                };
                events.Add(zone);
            }

            return events;
        }
        
        /// <summary>
        /// Lock, unlock, tamper and tamper-restore share one pattern: one entry per zone, numbered
        /// from 1, with IsStatusEvent = false and without IsSkipInitialStateEvent.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsLock(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>();
            for (int i = 0; i < device.Counts.Zones; i++)
            {
                var zone = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_LOCK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputLock, (byte) (i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Inputs,
                    IsStatusEvent = false
                };
                events.Add(zone);
            }

            return events;
        }

        /// <summary>
        /// Unlock is raised as EndOfInputLock and pairs with the InputLock entry of the same zone
        /// number.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsUnlock(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>();
            for (int i = 0; i < device.Counts.Zones; i++)
            {
                var zone = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_UNLOCK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.EndOfInputLock, (byte) (i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Inputs,
                    IsStatusEvent = false
                };
                events.Add(zone);
            }

            return events;
        }
        
        /// <summary>
        /// Tamper entries use ZoneTamper, and the sub-group title comes from the wired-input tamper
        /// resource. The restore list below pairs with this one by zone number through
        /// ZoneTamperRestore.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsTamperBegin(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>();
            for (int i = 0; i < device.Counts.Zones; i++)
            {
                var zone = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_TAMPER,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.ZoneTamper, (byte) (i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Inputs,
                    IsStatusEvent = false
                };
                events.Add(zone);
            }

            return events;
        }
        
        protected List<MonitoringEventModelBase> EventsInputsTamperRestore(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>();
            for (int i = 0; i < device.Counts.Zones; i++)
            {
                var zone = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_INPUT_TAMPER_RESTORE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.ZoneTamperRestore, (byte) (i + 1)),
                    MonitoringGroupType = MonitoringGroupType.Inputs,
                    IsStatusEvent = false
                };
                events.Add(zone);
            }

            return events;
        }

        /// <summary>
        /// Uses the overridable title and description, with on and off sub-groups that are each
        /// sized by WiredOutputs.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetOutputsEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(OutputsEventsGroupName, OutputsEventsGroupDescription)
                .AddSubGroup(Resource.MonitorEventEvent_OUTPUT_ON, subEvents: EventsOutputsOn(device))
                .AddSubGroup(Resource.MonitorEventEvent_OUTPUT_OFF, subEvents: EventsOutputsOff(device))
                .Build();
        }
        
        protected List<MonitoringEventModelBase> EventsOutputsOn(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>();
            // Outputs are numbered from 0, unlike inputs: WiredOutputs = 3 gives 0, 1, 2. The byte
            // counter itself is passed as the event number, with no offset.
            for (byte i = 0; i < device.Counts.WiredOutputs; i++)
            {
                // Both output lists set IsOutputControlEvent to false on every entry and put them
                // in the Outputs group type.
                var zone = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_OUTPUT_ON,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.OutputOn, i),
                    MonitoringGroupType = MonitoringGroupType.Outputs,
                    IsOutputControlEvent = false
                };
                events.Add(zone);
            }

            return events;
        }
        
        protected List<MonitoringEventModelBase> EventsOutputsOff(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>();
            // Same 0-based numbering as EventsOutputsOn, so the on and off entries for one output
            // share a number.
            for (byte i = 0; i < device.Counts.WiredOutputs; i++)
            {
                var zone = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_OUTPUT_OFF,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.OutputOff, i),
                    MonitoringGroupType = MonitoringGroupType.Outputs,
                    IsOutputControlEvent = false
                };
                events.Add(zone);
            }

            return events;
        }
        
        /// <summary>
        /// Partitions get only arm and disarm sub-groups, each holding one entry per partition.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetPartitionEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.PartitionEventsGroup, PartitionEventsGroupDescription)
                .AddSubGroup(Resource.MonitorEventEvent_PARTITION_ARM, subEvents: EventsPartitionsFullArm(device))
                .AddSubGroup(Resource.MonitorEventEvent_PARTITION_DISARM, subEvents: EventsPartitionsDisarming(device))
                .Build();
        }
        
        protected List<MonitoringEventModelBase> EventsPartitionsFullArm(ITransmitterDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            // Partitions are numbered from 0: Partitions = 2 gives 0 and 1. Arming is reported
            // with the PartitionArmOld event type.
            for (int i = 0; i < device.Counts.Partitions; i++)
            {
                var partition = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_PARTITION_ARM,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionArmOld, (byte) i),
                    MonitoringGroupType = MonitoringGroupType.Partitions,
                    IsSkipInitialStateEvent = true,
                };
                events.Add(partition);
            }

            return events;
        }
        
        protected List<MonitoringEventModelBase> EventsPartitionsDisarming(ITransmitterDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            // Same 0-based numbers as the arm list, so arm and disarm for partition n share number
            // n. Both lists set IsSkipInitialStateEvent.
            for (int i = 0; i < device.Counts.Partitions; i++)
            {
                var partition = new TransmitterMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_PARTITION_DISARM,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionDisarm, (byte) i),
                    MonitoringGroupType = MonitoringGroupType.Partitions,
                    IsSkipInitialStateEvent = true,
                };
                events.Add(partition);
            }

            return events;
        }
        
        /// <summary>
        /// Protected builder around a private, fixed list, so only the description can vary in
        /// derived factories.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetControlPanelPowerEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.TransmitterPowerEventsGroup, TransmitterPowerEventsGroupDescription)
                .AddEvents(EventsControlPanelPower(device))
                .Build();
        }
        
        /// <summary>
        /// One failure begin/end pair for the power item, both marked IsSkipInitialStateEvent. They
        /// differ only in event type, Failure versus FailureEnd.
        /// </summary>
        private List<MonitoringEventModelBase> EventsControlPanelPower(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>
            {
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__POWER,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, (byte) FailItems.POWER),
                    IsSkipInitialStateEvent = true,
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__POWER,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, (byte) FailItems.POWER),
                    IsSkipInitialStateEvent = true,
                },
            };

            return events;
        }
        
        /// <summary>
        /// Private builder whose contents can still be replaced through the virtual
        /// EventsControlPanelState.
        /// </summary>
        private List<MonitoringEventGroupModel> GetControlPanelStatesEventsGroup(ITransmitterDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.TransmitterStatesEventsGroup, TransmitterStatesEventsGroupDescription)
                .AddEvents(EventsControlPanelState(device))
                .Build();
        }
        
        /// <summary>
        /// Service begin and end both carry SERVICE_ENTER as their number and differ only in event
        /// type, ServiceBegin versus ServiceEnd. Both set IsStatusEvent to false.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsControlPanelState(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>
            {
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_SERVICE_BEGIN,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.ServiceBegin, (byte) ServiceStateEventNumber.SERVICE_ENTER),
                    IsStatusEvent = false
                },
                new TransmitterMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_SERVICE_END,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.ServiceEnd, (byte) ServiceStateEventNumber.SERVICE_ENTER),
                    IsStatusEvent = false
                },
            };

            return events;
        }
    }
}
