/*
 * Builds, for an ICpxDevice panel, the catalogue of monitoring events it can report, sorted into
 * named groups for display and notification settings. Each Get…EventsGroup method starts a new
 * EventsGroupsBuilder, opens one group with a resource name and a description, attaches event
 * lists either as named subgroups or as loose entries, and returns what Build produces. The
 * Events… methods create those lists as CpxMonitoringEventModel entries, each pairing a localized
 * name with a MonitoringEventBase type and parameter, and often with smart-home event names and
 * details. Lists that repeat per zone, output, partition or peripheral take their size from
 * device.Counts; the others are fixed. The class holds no fields, so each call builds fresh lists,
 * and subclasses supply GetEvents, the peripherals group and any overridden descriptions or lists.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;
using GaltaLio.Tcl.Domain.Events.Types;
using System.Collections.Generic;
using static GaltaLio.Utils.Functions;

namespace GaltaLio.Services.EventsMonitoringService.Utils
{
    /// <summary>
    /// Abstract base for device-specific event factories. The protected group and list builders
    /// below are the parts a subclass combines inside GetEvents. Members marked virtual are the
    /// extension points, and the rest are meant to be called as they are.
    /// </summary>
    public abstract class CPXEventsFactoryBase : IEventsFactory
    {
        /// <summary>
        /// Only the subclass knows which peripherals its panel has, so the base class leaves this
        /// group to it. The EventsPheripherals helper and its four wrappers further down number
        /// keypads, the controller and sirens in a shared sequence that such an implementation can
        /// use.
        /// </summary>
        protected abstract List<MonitoringEventGroupModel> GetPeripheralsEventsGroup(ICpxDevice device);
        /// <summary>
        /// Entry point of IEventsFactory. The subclass chooses which of the protected
        /// Get…EventsGroup methods to call and in what order, so the order of groups in the result
        /// is decided there and not in this base class.
        /// </summary>
        public abstract MonitoringEventGroupsModel GetEvents(IDevice device);

        /// <summary>
        /// Each group description is a virtual property that returns a shared resource string by
        /// default, so a subclass can swap in its own wording for one group without rewriting the
        /// builder method that uses it.
        /// </summary>
        protected virtual string AlarmFromDetectorsEventsGroupDescription 
            => Resource.AlarmFromDetectorsEventsGroupDescription;
        protected virtual string DetectorsTamperEventsGroupDescription 
            => Resource.DetectorsTamperEventsGroupDescription;
        /// <summary>
        /// The outputs group is the only group whose name, and not just its description, can be
        /// overridden; every other builder passes its group name straight from Resource.
        /// </summary>
        protected virtual string OutputsEventsGroupName 
            => Resource.OutputsEventsGroup;
        protected virtual string OutputsEventsGroupDescription 
            => Resource.OutputsEventsGroupDescription;
        protected virtual string ControlPanelPowerEventsGroupDescription 
            => Resource.ControlPanelPowerEventsGroupDescription;
        protected virtual string DetectorsStateEventsGroupDescription 
            => Resource.DetectorsStateEventsGroupDescription;
        protected virtual string PartitionEventsGroupDescription 
            => Resource.PartitionEventsGroupDescription;
        /// <summary>
        /// The peripherals name and description default to string.Empty. The base class never
        /// builds a peripherals group itself, so these exist only for subclasses that override them
        /// together with GetPeripheralsEventsGroup.
        /// </summary>
        protected virtual string PeripheralsEventsGroupName
            => string.Empty;
        protected virtual string PeripheralsEventsGroupDescription
            => string.Empty;
        protected virtual string EventsOfEmergencyEventsGroupDescription
            => Resource.EventsOfEmergencyEventsGroupDescription;
        protected virtual string ControlPanelStatesEventsGroupDescription
            => Resource.ControlPanelStatesEventsGroupDescription;
        protected virtual string CommunicationWithMonitoringCenterEventsGroupDescription
            => Resource.CommunicationWithMonitoringCenterEventsGroupDescription;
        protected virtual string InformationEventsGroupDescription 
            => Resource.InformationEventsGroupDescription;
        /// <summary>
        /// Device type reported by this factory. It defaults to DeviceType.HAC, and subclasses for
        /// other panels override it.
        /// </summary>
        public virtual DeviceType Type => DeviceType.HAC;

        /// <summary>
        /// Four subgroups, each holding one entry per zone, so a panel with Counts.Zones = 8
        /// contributes 4 × 8 = 32 entries here. The subgroup captions are the same resource strings
        /// that the per-zone entries use as their own names.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetAlarmFromDetectorsEventsGroup(ICpxDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.AlarmFromDetectorsEventsGroup, AlarmFromDetectorsEventsGroupDescription)
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_ARM, events: EventsInputsArm(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_DISARM, events: EventsInputsDisarm(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_LOCK, events: EventsInputsLock(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_UNLOCK, events: EventsInputsUnlock(device))
                .Build();
        }

        /// <summary>
        /// Two per-zone subgroups for tamper begin and tamper restore. Entries are numbered from 1
        /// in both, so the two lists line up zone by zone.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetDetectorsTamperEventsGroup(ICpxDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.DetectorsTamperEventsGroup, DetectorsTamperEventsGroupDescription)
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_TAMPER, events: EventsInputsTamperBegin(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_TAMPER_RESTORE, events: EventsInputsTamperRestore(device))
                .Build();
        }

        /// <summary>
        /// On and Off come from virtual methods that cover only wired outputs by default, while the
        /// TAMPER and TAMPER_RESTORE subgroups always cover wired outputs only. The TAMPER subgroup
        /// is filled from EventsOutputsFailure, which uses MonitoringEventType.OutputFailure.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetOutputsEventsGroup(ICpxDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(OutputsEventsGroupName, OutputsEventsGroupDescription)
                .AddSubGroup(Resource.MonitorEventEvent_OUTPUT_ON, events: EventsOutputsOn(device))
                .AddSubGroup(Resource.MonitorEventEvent_OUTPUT_OFF, events: EventsOutputsOff(device))
                .AddSubGroup(Resource.MonitorEventEvent_OUTPUT_TAMPER, events: EventsOutputsFailure(device))
                .AddSubGroup(Resource.MonitorEventEvent_OUTPUT_TAMPER_RESTORE, events: EventsOutputsRestore(device))
                .Build();
        }

        /// <summary>
        /// The power events go in as loose entries through AddEvents rather than under a subgroup
        /// caption, because EventsControlPanelPower returns a fixed list that is not per zone.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetControlPanelPowerEventsGroup(ICpxDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.ControlPanelPowerEventsGroup, ControlPanelPowerEventsGroupDescription)
                .AddEvents(EventsControlPanelPower(device))
                .Build();
        }

        /// <summary>
        /// This group mixes two shapes. Eight per-zone subgroups carry SMS-only entries
        /// (IsMonitoringEvent = false), and four loose monitoring-only group entries (IsGroupEvent
        /// = true) follow them. With Z zones that gives 8Z + 4 entries, for example 8 × 4 + 4 = 36
        /// when Z = 4. The subgroups come before the loose entries in the builder chain.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetDetectorsStateEventsGroup(ICpxDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.DetectorsStateEventsGroup, DetectorsStateEventsGroupDescription)
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_SERVICE_BEGIN, events: EventsInputsServiceBegin(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_SERVICE_END, events: EventsInputsServiceRestore(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_MALFUNCTION_BEGIN, events: EventsInputsMalfunctionBegin(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_MALFUNCTION_END, events: EventsInputsMalfunctionEnd(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_POWER_FAILURE, events: EventsDetectorsBatteryFailureSms(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_POWER_RESTORE, events: EventsDetectorsBatteryRestoreSms(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_LOST, events: EventsDetectorsCommunicationLostSms(device))
                .AddSubGroup(Resource.MonitorEventEvent_INPUT_RESTORE, events: EventsDetectorsCommunicationRestoreSms(device))
                .AddEvents(EventsDetectorsBatteryFailureMonitoring(device))
                .AddEvents(EventsDetectorsBatteryRestoreMonitoring(device))
                .AddEvents(EventsDetectorsCommunicationLostMonitoring(device))
                .AddEvents(EventsDetectorsCommunicationRestoreMonitoring(device))
                .Build();
        }

        /// <summary>
        /// Four per-partition subgroups. Unlike the zone lists, their event parameters start at 0;
        /// see EventsPartitionsFullArm.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetPartitionEventsGroup(ICpxDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.PartitionEventsGroup, PartitionEventsGroupDescription)
                .AddSubGroup(Resource.MonitorEventEvent_PARTITION_ARM_FULL, events: EventsPartitionsFullArm(device))
                .AddSubGroup(Resource.MonitorEventEvent_PARTITION_ARM_STAY, events: EventsPartitionsArmStay(device))
                .AddSubGroup(Resource.MonitorEventEvent_PARTITION_ARM_NIGHT, events: EventsPartitionsArmSleep(device))
                .AddSubGroup(Resource.MonitorEventEvent_PARTITION_DISARM, events: EventsPartitionsDisarming(device))
                .Build();
        }

        /// <summary>
        /// The only virtual group builder, so a subclass can replace the whole emergency group. Its
        /// three lists, keypad alarms, aux power outputs and keyswitch alarms, are added as loose
        /// entries in that order.
        /// </summary>
        protected virtual List<MonitoringEventGroupModel> GetEventsOfEmergencyEventsGroup(ICpxDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.EventsOfEmergencyEventsGroup, EventsOfEmergencyEventsGroupDescription)
                .AddEvents(EventsKeypadAlarms(device))
                .AddEvents(EventsAuxOutputs(device))
                .AddEvents(EventsKeyswitchAlarms(device))
                .Build();
        }

        /// <summary>
        /// The control-panel-state, monitoring-center and information groups all follow the same
        /// single-list pattern. Each one wraps one virtual list method with AddEvents, so
        /// overriding that list method changes the group's content without touching the builder
        /// call.
        /// </summary>
        protected List<MonitoringEventGroupModel> GetControlPanelStatesEventsGroup(ICpxDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.ControlPanelStatesEventsGroup, ControlPanelStatesEventsGroupDescription)
                .AddEvents(EventsControlPanelState(device))
                .Build();
        }

        protected List<MonitoringEventGroupModel> GetCommunicationWithMonitoringCenterEventsGroup(ICpxDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.CommunicationWithMonitoringCenterEventsGroup, CommunicationWithMonitoringCenterEventsGroupDescription)
                .AddEvents(EventsCommunicationWithMonitoringCenter(device))
                .Build();
        }

        protected List<MonitoringEventGroupModel> GetInformationEventsGroup(ICpxDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.InformationEventsGroup, InformationEventsGroupDescription)
                .AddEvents(EventsInformation(device))
                .Build();
        }

        /// <summary>
        /// Per-zone pattern shared by every zone list below. The loop runs from index 0 to
        /// Counts.Zones − 1, and each entry carries the one-based zone number both as the
        /// MonitoringEventBase parameter and as a string Detail. With Zones = 3 that gives
        /// parameters 1, 2, 3 and details "1", "2", "3". This list sets both a smart-home zone
        /// event (ALARM_BEGIN) and a CPX event (INPUT_ARM).
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsArm(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            // When Counts.Zones is zero or negative the loop body never runs and an empty list is
            // returned. A null device throws on the device.Counts access before any entry is
            // built.
            for (int index = 0; index < device.Counts.Zones; index++)
            {
                // The parameter is narrowed to byte, so only zone numbers 1 to 255 keep their
                // value. In C#'s default unchecked context a zone count above 255 would wrap,
                // turning zone 256 into 0.
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_ARM,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputArm, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Alarm,
                    SmartHomeZoneEvent = new ZoneEvent
                    {
                        Name = "ALARM_BEGIN",
                        Detail = (index + 1).ToString()
                    },
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "INPUT_ARM",
                        Detail = (index + 1).ToString()
                    }
                });
            }

            return events;
        }

        /// <summary>
        /// Mirrors EventsInputsArm with InputDisarm and the zone event ALARM_END, so arm and disarm
        /// entries for the same zone share parameter and Detail.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsDisarm(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.Zones; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_DISARM,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputDisarm, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Alarm,
                    SmartHomeZoneEvent = new ZoneEvent
                    {
                        Name = "ALARM_END",
                        Detail = (index + 1).ToString()
                    },
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "INPUT_DISARM",
                        Detail = (index + 1).ToString()
                    }
                });
            }

            return events;
        }

        /// <summary>
        /// Lock entries set only the CPX event (INPUT_LOCK). No SmartHomeZoneEvent is attached,
        /// unlike the arm, disarm, tamper, service and malfunction lists.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsLock(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.Zones; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_LOCK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputLock, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Alarm,
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "INPUT_LOCK",
                        Detail = (index + 1).ToString()
                    }
                });
            }

            return events;
        }

        /// <summary>
        /// The unlock entry maps to MonitoringEventType.EndOfInputLock and, like lock, carries only
        /// a CPX event.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsUnlock(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.Zones; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_UNLOCK,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.EndOfInputLock, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Alarm,
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "INPUT_UNLOCK",
                        Detail = (index + 1).ToString()
                    }
                });
            }

            return events;
        }

        /// <summary>
        /// Uses MonitoringEventType.ZoneTamper and pairs the zone event TAMPER_BEGIN with the CPX
        /// event INPUT_TAMPER.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsTamperBegin(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.Zones; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_TAMPER,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.ZoneTamper, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Alarm,
                    SmartHomeZoneEvent = new ZoneEvent
                    {
                        Name = "TAMPER_BEGIN",
                        Detail = (index + 1).ToString()
                    },
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "INPUT_TAMPER",
                        Detail = (index + 1).ToString()
                    }
                });
            }

            return events;
        }

        /// <summary>
        /// Restore counterpart of EventsInputsTamperBegin, using ZoneTamperRestore with TAMPER_END
        /// and INPUT_TAMPER_RESTORE and the same one-based numbering.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsTamperRestore(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.Zones; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_TAMPER_RESTORE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.ZoneTamperRestore, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Alarm,
                    SmartHomeZoneEvent = new ZoneEvent
                    {
                        Name = "TAMPER_END",
                        Detail = (index + 1).ToString()
                    },
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "INPUT_TAMPER_RESTORE",
                        Detail = (index + 1).ToString()
                    }
                });
            }

            return events;
        }

        /// <summary>
        /// Wired outputs are numbered 1 to Counts.WiredOutputs. The wireless lists continue from
        /// there, so wired and wireless outputs together form one numbering sequence.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsWiredOutputsOn(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.WiredOutputs; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_OUTPUT_ON,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.OutputOn, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Output,
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "OUTPUT_ON",
                        Detail = (index + 1).ToString()
                    }
                });
            }

            return events;
        }

        /// <summary>
        /// By default only wired outputs appear in the On subgroup. A subclass whose panel also
        /// reports wireless outputs can override this to combine EventsWiredOutputsOn with
        /// EventsWirelessOutputsOn.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsOutputsOn(ICpxDevice device)
        {
            return EventsWiredOutputsOn(device);
        }

        /// <summary>
        /// Off counterpart of EventsOutputsOn, with the same wired-only default and the same
        /// override point.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsOutputsOff(ICpxDevice device)
        {
            return EventsWiredOutputsOff(device);
        }

        /// <summary>
        /// Wireless outputs are offset by the wired count so their numbers follow the wired ones.
        /// With WiredOutputs = 4 and WirelessOutputs = 2, the two entries get parameter and Detail
        /// 5 and 6. The combined number goes through the same byte narrowing as the zone lists.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsWirelessOutputsOn(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.WirelessOutputs; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_OUTPUT_ON,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.OutputOn, (byte)(device.Counts.WiredOutputs + index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Output,
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "OUTPUT_ON",
                        Detail = (device.Counts.WiredOutputs + index + 1).ToString()
                    }
                });
            }

            return events;
        }

        /// <summary>
        /// Off entries for wired outputs, numbered 1 to WiredOutputs just like
        /// EventsWiredOutputsOn.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsWiredOutputsOff(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.WiredOutputs; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_OUTPUT_OFF,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.OutputOff, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Output,
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "OUTPUT_OFF",
                        Detail = (index + 1).ToString()
                    }
                });
            }

            return events;
        }

        /// <summary>
        /// Off entries for wireless outputs, using the same WiredOutputs offset as
        /// EventsWirelessOutputsOn so on and off parameters match for each output.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsWirelessOutputsOff(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.WirelessOutputs; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_OUTPUT_OFF,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.OutputOff, (byte)(device.Counts.WiredOutputs + index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Output,
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "OUTPUT_OFF",
                        Detail = (device.Counts.WiredOutputs + index + 1).ToString()
                    }
                });
            }

            return events;
        }

        /// <summary>
        /// Failure entries are built for wired outputs only. Wireless outputs never receive tamper
        /// or restore entries from this base class.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsOutputsFailure(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.WiredOutputs; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_OUTPUT_TAMPER,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.OutputFailure, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Output,
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "OUTPUT_TAMPER",
                        Detail = (index + 1).ToString()
                    }
                });
            }

            return events;
        }

        /// <summary>
        /// Restore counterpart of EventsOutputsFailure, with the same wired-only range and
        /// one-based numbering.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsOutputsRestore(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.WiredOutputs; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_OUTPUT_TAMPER_RESTORE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.OutputRestore, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Output,
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "OUTPUT_TAMPER_RESTORE",
                        Detail = (index + 1).ToString()
                    }
                });
            }

            return events;
        }

        /// <summary>
        /// Fixed list of four entries that ignores its device argument entirely, so the result does
        /// not depend on device counts. The begin and end entries for mains share parameter 0 and
        /// the battery pair share parameter 1, with Failure and FailureEnd telling them apart. No
        /// MonitoringGroupType is set on these entries.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsControlPanelPower(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__POWER,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, 0),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "FAILURE",
                    Detail = "POWER",
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__POWER,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, 0),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "FAILURE_END",
                    Detail = "POWER",
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__BATTERY,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, 1),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "FAILURE",
                    Detail = "BATTERY",
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__BATTERY,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, 1),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "FAILURE_END",
                    Detail = "BATTERY",
                }
            });
            return events;
        }

        /// <summary>
        /// Start of a zone's service state, built on MonitoringEventType.TimeToService, with the
        /// zone event SERVICE_BEGIN and the CPX event INPUT_SERVICE_BEGIN.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsServiceBegin(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.Zones; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_SERVICE_BEGIN,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimeToService, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Alarm,
                    SmartHomeZoneEvent = new ZoneEvent
                    {
                        Name = "SERVICE_BEGIN",
                        Detail = (index + 1).ToString()
                    },
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "INPUT_SERVICE_BEGIN",
                        Detail = (index + 1).ToString()
                    }
                });
            }

            return events;
        }

        /// <summary>
        /// End of a zone's service state, built on InputServiceEnd, with matching one-based
        /// numbering so begin and end pair up per zone.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsServiceRestore(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.Zones; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_SERVICE_END,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputServiceEnd, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Alarm,
                    SmartHomeZoneEvent = new ZoneEvent
                    {
                        Name = "SERVICE_END",
                        Detail = (index + 1).ToString()
                    },
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "INPUT_SERVICE_END",
                        Detail = (index + 1).ToString()
                    }
                });
            }

            return events;
        }

        /// <summary>
        /// Zone malfunction start, built on MalfunctionOfZone with per-zone numbering and both
        /// smart-home event kinds.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsMalfunctionBegin(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.Zones; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_MALFUNCTION_BEGIN,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.MalfunctionOfZone, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Alarm,
                    SmartHomeZoneEvent = new ZoneEvent
                    {
                        Name = "MALFUNCTION_BEGIN",
                        Detail = (index + 1).ToString()
                    },
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "INPUT_MALFUNCTION_BEGIN",
                        Detail = (index + 1).ToString()
                    }
                });
            }

            return events;
        }

        /// <summary>
        /// Zone malfunction end, built on MalfunctionEndInZone, the counterpart of
        /// EventsInputsMalfunctionBegin.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsInputsMalfunctionEnd(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.Zones; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_MALFUNCTION_END,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.MalfunctionEndInZone, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Alarm,
                    SmartHomeZoneEvent = new ZoneEvent
                    {
                        Name = "MALFUNCTION_END",
                        Detail = (index + 1).ToString()
                    },
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "INPUT_MALFUNCTION_END",
                        Detail = (index + 1).ToString()
                    }
                });
            }

            return events;
        }

        /// <summary>
        /// One entry standing for all detectors rather than one per zone: a fixed parameter 8,
        /// IsGroupEvent = true and SMS notification turned off. Its name goes through
        /// StripMarks(true) from the statically imported Functions, while the per-zone SMS variant
        /// uses the raw resource string. The device argument is not read.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsDetectorsBatteryFailureMonitoring(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_INPUT_POWER_FAILURE.StripMarks(true),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputPowerFailure, 8),
                IsSmsNotificationEvent = false,
                IsGroupEvent = true,
            });
            return events;
        }

        /// <summary>
        /// Group-level restore counterpart of EventsDetectorsBatteryFailureMonitoring, with the
        /// same fixed parameter 8 and the same flags.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsDetectorsBatteryRestoreMonitoring(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_INPUT_POWER_RESTORE.StripMarks(true),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputPowerRestore, 8),
                IsSmsNotificationEvent = false,
                IsGroupEvent = true,
            });
            return events;
        }

        /// <summary>
        /// Per-zone counterpart of the group-level monitoring entry. Each zone gets an entry with
        /// IsMonitoringEvent = false and no smart-home events, so these entries serve SMS
        /// notification and not monitoring. The method is virtual, so a subclass can change how
        /// zones are listed.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsDetectorsBatteryFailureSms(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.Zones; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_POWER_FAILURE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputPowerFailure, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Alarm,
                    IsMonitoringEvent = false,
                });
            }
            return events;
        }

        /// <summary>
        /// Per-zone SMS-only restore entries on InputPowerRestore, numbered 1 to Zones.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsDetectorsBatteryRestoreSms(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.Zones; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_POWER_RESTORE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputPowerRestore, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Alarm,
                    IsMonitoringEvent = false,
                });
            }
            return events;
        }

        /// <summary>
        /// Group-level communication-loss entry on InputLost with the fixed parameter 8, following
        /// the same shape as the battery monitoring entries.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsDetectorsCommunicationLostMonitoring(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_INPUT_LOST.StripMarks(true),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputLost, 8),
                IsSmsNotificationEvent = false,
                IsGroupEvent = true,
            });
            return events;
        }

        /// <summary>
        /// Group-level communication-restore entry on InputRestore with the fixed parameter 8.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsDetectorsCommunicationRestoreMonitoring(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_INPUT_RESTORE.StripMarks(true),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputRestore, 8),
                IsSmsNotificationEvent = false,
                IsGroupEvent = true,
            });
            return events;
        }

        /// <summary>
        /// Per-zone SMS-only InputLost entries. The same event type serves the single monitoring
        /// entry, which uses parameter 8, and these entries, which use zone numbers.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsDetectorsCommunicationLostSms(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.Zones; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_LOST,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputLost, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Alarm,
                    IsMonitoringEvent = false,
                });
            }
            return events;
        }

        /// <summary>
        /// Per-zone SMS-only InputRestore entries, numbered 1 to Zones.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsDetectorsCommunicationRestoreSms(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.Zones; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_INPUT_RESTORE,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.InputRestore, (byte)(index + 1)),
                    MonitoringGroupType = MonitoringGroupType.Alarm,
                    IsMonitoringEvent = false,
                });
            }
            return events;
        }

        /// <summary>
        /// Partition entries break the zone convention. The MonitoringEventBase parameter is the
        /// zero-based index, while the Detail string is one-based, so the first partition has
        /// parameter 0 and Detail "1". The full-arm entry maps to the CPX name PARTITION_ARM_AWAY.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsPartitionsFullArm(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.Partitions; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_PARTITION_ARM_FULL,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionArm, (byte)index),
                    MonitoringGroupType = MonitoringGroupType.Partition,
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "PARTITION_ARM_AWAY",
                        Detail = (index + 1).ToString()
                    }
                });
            }
            return events;
        }

        /// <summary>
        /// Stay-arm entries, using the same zero-based parameter and one-based Detail as
        /// EventsPartitionsFullArm.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsPartitionsArmStay(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.Partitions; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_PARTITION_ARM_STAY,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionArmStay, (byte)index),
                    MonitoringGroupType = MonitoringGroupType.Partition,
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "PARTITION_ARM_STAY",
                        Detail = (index + 1).ToString()
                    }
                });
            }
            return events;
        }

        /// <summary>
        /// Night-arm entries built on PartitionArmNight and the CPX name PARTITION_ARM_NIGHT, with
        /// the same numbering as the other partition lists.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsPartitionsArmSleep(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.Partitions; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_PARTITION_ARM_NIGHT,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionArmNight, (byte)index),
                    MonitoringGroupType = MonitoringGroupType.Partition,
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "PARTITION_ARM_NIGHT",
                        Detail = (index + 1).ToString()
                    }
                });
            }
            return events;
        }

        /// <summary>
        /// Disarm entries, with the same zero-based parameter and one-based Detail as the other
        /// partition lists.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsPartitionsDisarming(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            for (int index = 0; index < device.Counts.Partitions; index++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_PARTITION_DISARM,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionDisarm, (byte)index),
                    MonitoringGroupType = MonitoringGroupType.Partition,
                    SmartHomeCpxEvent = new CpxEvent
                    {
                        Name = "PARTITION_DISARM",
                        Detail = (index + 1).ToString()
                    }
                });
            }
            return events;
        }

        /// <summary>
        /// Returns a new empty list by default. It is virtual so subclasses can fill it, and the
        /// base class itself never calls it.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsPeripheralsGroup(ICpxDevice device)
        {
            return new List<MonitoringEventModelBase>();
        }

        /// <summary>
        /// Builds peripheral entries in three blocks: wired keypads, one controller, then one entry
        /// per wireless output under the siren name. A single byte counter supplies the parameter
        /// across all three blocks. Skipped blocks still advance the counter unless
        /// indexOnlyNotNullEvents is true. Every entry sets IsMonitoringEvent = false and carries
        /// no smart-home event.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsPheripherals(ICpxDevice device, MonitoringEventType eventType, string KeypadEventName, string ControllerEventName, string SirenEventName, bool indexOnlyNotNullEvents = false)
        {
            var events = new List<MonitoringEventModelBase>();
            // Shared running parameter for all peripheral entries. Because it is a byte, the
            // numbering is limited to 0 to 255.
            byte index = 0;
            // With a keypad name, each keypad gets the next value and a "K<n>" label in place of
            // "{1}". With 2 keypads that gives K1 at 0 and K2 at 1. Without a keypad name and with
            // the flag false, the counter jumps by a fixed 3, not by WiredKeypads, so later
            // parameters start at 3 whatever the keypad count is.
            if (KeypadEventName != null)
            {
                for (int i = 0; i < device.Counts.WiredKeypads; i++)
                {
                    events.Add(new CpxMonitoringEventModel
                    {
                        Name = KeypadEventName.Replace("{1}", "K" + (index + 1).ToString()),
                        DeviceEvent = new MonitoringEventBase(eventType, index++),
                        IsMonitoringEvent = false,
                    });
                }
            }
            else if (!indexOnlyNotNullEvents)
                index += 3;
            // The controller entry needs both a name and at least one wireless output. Otherwise
            // the counter skips one slot unless indexOnlyNotNullEvents is set. Example: with 2
            // keypads and 2 wireless outputs, the controller gets 2 and the sirens get 3 and 4.
            // With no keypad name and the flag false, the controller gets 3 and the sirens get 4
            // and 5.
            if (ControllerEventName != null && device.Counts.WirelessOutputs > 0)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = ControllerEventName,
                    DeviceEvent = new MonitoringEventBase(eventType, index++),
                    IsMonitoringEvent = false,
                });
            }
            else if (!indexOnlyNotNullEvents)
                index += 1;
            // The siren block checks neither SirenEventName nor the flag. It always adds
            // Counts.WirelessOutputs entries, numbered on from wherever the counter stands.
            for (int i = 0; i < device.Counts.WirelessOutputs; i++)
            {
                events.Add(new CpxMonitoringEventModel
                {
                    Name = SirenEventName,
                    DeviceEvent = new MonitoringEventBase(eventType, index++),
                    IsMonitoringEvent = false,
                });
            }
            return events;
        }

        /// <summary>
        /// The four wrappers pass the same three-block layout with Keypad… event types and the
        /// matching PERIPHERAL, CONTROLLER and SIREN resource names. They leave
        /// indexOnlyNotNullEvents false, so skipped blocks keep their reserved slots.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsPheripheralCommunicationLost(ICpxDevice device)
        {
            return EventsPheripherals(device, MonitoringEventType.KeypadCommunicationLost, Resource.MonitorEventEvent_PERIPHERAL_LOST, Resource.MonitorEventEvent_CONTROLLER_LOST, Resource.MonitorEventEvent_SIREN_LOST);
        }

        protected List<MonitoringEventModelBase> EventsPheripheralCommunicationRestore(ICpxDevice device)
        {
            return EventsPheripherals(device, MonitoringEventType.KeypadCommunicationRestore, Resource.MonitorEventEvent_PERIPHERAL_RETURN, Resource.MonitorEventEvent_CONTROLLER_RETURN, Resource.MonitorEventEvent_SIREN_RETURN);
        }

        protected List<MonitoringEventModelBase> EventsPeripheralTamperBegin(ICpxDevice device)
        {
            return EventsPheripherals(device, MonitoringEventType.KeypadTamper, Resource.MonitorEventEvent_PERIPHERAL_TAMPER, Resource.MonitorEventEvent_CONTROLLER_TAMPER, Resource.MonitorEventEvent_SIREN_TAMPER);
        }

        protected List<MonitoringEventModelBase> EventsPeripheralTamperRestore(ICpxDevice device)
        {
            return EventsPheripherals(device, MonitoringEventType.KeypadTamperRestore, Resource.MonitorEventEvent_PERIPHERAL_TAMPER_RESTORE, Resource.MonitorEventEvent_CONTROLLER_TAMPER_RESTORE, Resource.MonitorEventEvent_SIREN_TAMPER_RESTORE);
        }

        /// <summary>
        /// Fixed emergency list that ignores device counts. Every keypad alarm shares
        /// MonitoringEventType.KeypadAlarm and is told apart by its parameter: 0 burglary, 10 fire,
        /// 40 fire end, 20 help, 30 silent. The list order follows the Add calls, so fire end sits
        /// right after fire rather than in parameter order.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsKeypadAlarms(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_KEYPAD_ALARM_BURGLARY,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadAlarm, 0),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "KEYPAD_ALARM",
                    Detail = "PANIC_BEGIN"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_KEYPAD_ALARM_FIRE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadAlarm, 10),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "KEYPAD_ALARM",
                    Detail = "FIRE_BEGIN"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_KEYPAD_ALARM_FIRE_END,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadAlarm, 40),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "KEYPAD_ALARM",
                    Detail = "FIRE_END"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_KEYPAD_ALARM_HELP,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadAlarm, 20),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "KEYPAD_ALARM",
                    Detail = "MEDICAL_BEGIN"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_KEYPAD_ALARM_SILENT,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadAlarm, 30),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "KEYPAD_ALARM",
                    Detail = "SILENT_ALARM_BEGIN"
                }
            });
            // Duress is built on MonitoringEventType.AccessCode with parameter 1. The invalid-code
            // entry in EventsInformation uses the same type with parameter 0, so the parameter
            // alone separates the two.
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_ACCESS_CODE_DURESS,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.AccessCode, 1),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "ACCESS_CODE",
                    Detail = "DURES"
                }
            });
            return events;
        }

        /// <summary>
        /// Three failure and restore pairs for power outputs: parameter 0 for the entry with Detail
        /// KPOUT, then 1 and 2 for AUX1 and AUX2. Each pair shares a parameter and differs in
        /// PowerOutFailure versus PowerOutRestore.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsAuxOutputs(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_POWER_OUT_FAILURE_DP,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutFailure, 0),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "POWER_OUT_FAILURE",
                    Detail = "KPOUT"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_POWER_OUT_RESTORE_DP,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutRestore, 0),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "POWER_OUT_RESTORE",
                    Detail = "KPOUT"
                }
            });
            // The shared resource template carries a "{1}" placeholder that is filled with the
            // output number here, so one string serves both numbered aux outputs.
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_POWER_OUT_FAILURE.Replace("{1}", "1"),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutFailure, 1),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "POWER_OUT_FAILURE",
                    Detail = "AUX1"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_POWER_OUT_RESTORE.Replace("{1}", "1"),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutRestore, 1),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "POWER_OUT_RESTORE",
                    Detail = "AUX1"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_POWER_OUT_FAILURE.Replace("{1}", "2"),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutFailure, 2),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "POWER_OUT_FAILURE",
                    Detail = "AUX2"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_POWER_OUT_RESTORE.Replace("{1}", "2"),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutRestore, 2),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "POWER_OUT_RESTORE",
                    Detail = "AUX2"
                }
            });
            return events;
        }

        /// <summary>
        /// Not virtual, unlike the other emergency lists. It holds three KeyswitchAlarm entries
        /// with parameters 0, 1 and 2 for alarm, silent alarm and medical.
        /// </summary>
        protected List<MonitoringEventModelBase> EventsKeyswitchAlarms(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_KEYSWITCH_ALARM,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeyswitchAlarm, 0),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "KEYSWITCH",
                    Detail = "ALARM"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_KEYSWITCH_ALARM_SILENT,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeyswitchAlarm, 1),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "KEYSWITCH",
                    Detail = "SILENT_ALARM"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_KEYSWITCH_ALARM_HELP,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeyswitchAlarm, 2),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "KEYSWITCH",
                    Detail = "MEDICAL"
                }
            });

            return events;
        }

        /// <summary>
        /// Fixed list of panel states. Notification parameters 3, 9, 10 and 18 cover modem reset,
        /// FIFO failure, FIFO overflow and time lost, and ServiceBegin and ServiceEnd use 9.
        /// Failure and FailureEnd pairs use 4 for SIM1 and 5 for SIM2, and the dual-SIM switch
        /// notifications use 22 and 23. Within this class each Notification parameter appears in
        /// exactly one entry, so adding a notification means choosing an unused number.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsControlPanelState(ICpxDevice device)
        {
            // The SIM2 entries are built first but added later. Their place in the list is set
            // only by the Add calls further down, where they follow the SIM1 pair and the
            // switch-to-SIM1 notification.
            var sim2FailureBegin = new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__SIM_2,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, 5),
                MonitoringGroupType = MonitoringGroupType.SmartHomeBackup,
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "FAILURE",
                    Detail = "SIM2"
                }
            };
            var sim2FailureEnd = new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__SIM_2,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, 5),
                MonitoringGroupType = MonitoringGroupType.SmartHomeBackup,
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "FAILURE_END",
                    Detail = "SIM2"
                }
            };
            var switchToSim2 = new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__DUALSIM_SWITCH_TO_SIM2,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 23),
                MonitoringGroupType = MonitoringGroupType.SmartHomeBackup,
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "NOTIFICATION",
                    Detail = "USING_SIM2"
                }
            };

            var events = new List<MonitoringEventModelBase>();
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__MODEM_RESET,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 3),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "NOTIFICATION",
                    Detail = "MODEM_RESET"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIFO_FAILURE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 9),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "NOTIFICATION",
                    Detail = "FIFO_FAILURE"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIFO_OVERFLOW,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 10),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "NOTIFICATION",
                    Detail = "FIFO_OVERFLOW"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__TIME_LOST,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 18),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "NOTIFICATION",
                    Detail = "TIME_LOST"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_SERVICE_BEGIN,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.ServiceBegin, 9),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "STATE_BEGIN",
                    Detail = "SERVICE"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_SERVICE_END,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.ServiceEnd, 9),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "STATE_END",
                    Detail = "SERVICE"
                }
            });
            // SIM1 entries carry MonitoringGroupType.SmartHomeMain together with a NameGrouped
            // resource. Their SIM2 counterparts use SmartHomeBackup and set no NameGrouped, so
            // changing one side of the pair does not change the other.
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__SIM_1,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, 4),
                MonitoringGroupType = MonitoringGroupType.SmartHomeMain,
                NameGrouped = Resource.MonitorEventEvent_SIM_FAILURE,
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "FAILURE",
                    Detail = "SIM1"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__SIM_1,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, 4),
                MonitoringGroupType = MonitoringGroupType.SmartHomeMain,
                NameGrouped = Resource.MonitorEventEvent_SIM_FAILURE_END,
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "FAILURE_END",
                    Detail = "SIM1"
                }
            });
            // Final order for the SIM entries: SIM1 begin and end, SIM2 begin and end, switch to
            // SIM1, then switch to SIM2.
            events.Add(sim2FailureBegin);
            events.Add(sim2FailureEnd);
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__DUALSIM_SWITCH_TO_SIM1,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 22),
                MonitoringGroupType = MonitoringGroupType.SmartHomeMain,
                NameGrouped = Resource.MonitorEventEvent_DUALSIM_SWITCH,
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "NOTIFICATION",
                    Detail = "USING_SIM1"
                }
            });
            events.Add(switchToSim2);
            return events;
        }

        /// <summary>
        /// Fixed list for communication with the monitoring center. Notification parameters 1, 4, 6
        /// and 7 cover time update, configuration change and the GSM and GPRS watchdogs. The
        /// jamming pair reuses ServiceBegin and ServiceEnd with parameter 8, while panel service
        /// uses 9 with the same types.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsCommunicationWithMonitoringCenter(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__TIME_UPDATE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 1),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "NOTIFICATION",
                    Detail = "TIME_UPDATE_OLD"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGED,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 4),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "NOTIFICATION",
                    Detail = "CONFIG_CHANGED"
                }
            });
            // The GSM watchdog entry is the only one in this list without a SmartHomeCpxEvent. It
            // has just a name and a device event.
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventState__StateGeneral__GSM_WATCHDOG,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 6),
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventState__StateGeneral__GPRS_WATCHDOG,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 7),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "NOTIFICATION",
                    Detail = "CELLULAR_WATCHDOG"
                }
            });
            // Jamming start and end are told apart from the panel service state in
            // EventsControlPanelState only by parameter 8 versus 9 on the same event types.
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_STATE_BEGIN__States__JAMMING,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.ServiceBegin, 8),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "STATE_BEGIN",
                    Detail = "JAMMING "
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_STATE_END__States__JAMMING,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.ServiceEnd, 8),
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "STATE_END",
                    Detail = "JAMMING "
                }
            });

            return events;
        }

        /// <summary>
        /// Informational entries: startup with Notification 0, caller ID with Notification 5 and
        /// invalid access code with AccessCode 0. All three turn off SMS notification through
        /// IsSmsNotificationEvent = false, unlike the other fixed lists.
        /// </summary>
        protected virtual List<MonitoringEventModelBase> EventsInformation(ICpxDevice device)
        {
            var events = new List<MonitoringEventModelBase>();
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__STARTUP,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 0),
                IsSmsNotificationEvent = false,
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "NOTIFICATION",
                    Detail = "STARTUP"
                }
            });
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CLIP,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 5),
                IsSmsNotificationEvent = false,
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "NOTIFICATION",
                    Detail = "CLIP"
                }
            });
            // AccessCode with parameter 0 is the invalid-code event. Parameter 1 on the same type
            // is duress in EventsKeypadAlarms, so the two share a type but sit in different
            // groups.
            events.Add(new CpxMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_ACCESS_CODE_INVALID,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.AccessCode, 0),
                IsSmsNotificationEvent = false,
                SmartHomeCpxEvent = new CpxEvent
                {
                    Name = "ACCESS_CODE",
                    Detail = "BAD_CODE"
                }
            });
            return events;
        }
    }
}
