/*
 * Builds the list of monitoring events that a CPX200NB control panel can report, arranged into
 * named groups and subgroups. GetEvents first checks that the device is an ICpxDevice. It then
 * chains group helpers through EventsGroupsBuilder, and each helper returns a list of
 * MonitoringEventGroupModel. Several helpers come from CPXEventsFactoryBase, while the event lists
 * they consume are overridden here with the event types and numbers for this model. The partition
 * lists grow with device.Counts.Partitions, and every other list is fixed. No state is kept
 * between calls apart from the two overridden group label properties.
 */
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Utils;
using System;
using System.Collections.Generic;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;

namespace GaltaLio.Services.EventsMonitoringService.Utils
{
    /// <summary>
    /// Specialises the CPX event factory for the CPX200NB model by overriding the event lists and
    /// group labels that the base class and GetEvents combine.
    /// </summary>
    public class CPX200NBEventsFactory : CPXEventsFactoryBase
    {
        /// <summary>
        /// The peripherals group takes its label from the keypad resources, so peripherals appear
        /// to the user as keypads on this model.
        /// </summary>
        protected override string PeripheralsEventsGroupName { get => Resource.KeypadsEventsGroup; }
        protected override string PeripheralsEventsGroupDescription { get => Resource.KeypadsEventsGroupDescription; }
        /// <summary>
        /// Identifies the device type that this factory describes.
        /// </summary>
        public override DeviceType Type => DeviceType.CPX200NB;
        /// <summary>
        /// Returns null instead of throwing when the device is not a CPX device, so callers must
        /// check the result before using it.
        /// </summary>
        public override MonitoringEventGroupsModel GetEvents(IDevice device)
        {
            if (!(device is ICpxDevice cpxDevice))
                return null;

            // Each helper returns ready-made groups, and AddGroups collects them into one result.
            // GetPeripheralsEventsGroup is virtual, so the override below is the one used here
            // even though the call has no "this.".
            return new EventsGroupsBuilder()
                .AddGroups(this.GetAlarmFromDetectorsEventsGroup(cpxDevice))
                .AddGroups(this.GetDetectorsTamperEventsGroup(cpxDevice))
                .AddGroups(this.GetOutputsEventsGroup(cpxDevice))
                .AddGroups(GetPeripheralsEventsGroup(cpxDevice))
                .AddGroups(this.GetControlPanelPowerEventsGroup(cpxDevice))
                .AddGroups(this.GetCPX200NBPartitionEventsGroup(cpxDevice))
                .AddGroups(this.GetCPX200NBEventsOfEmergencyEventsGroup(cpxDevice))
                .AddGroups(this.GetControlPanelStatesEventsGroup(cpxDevice))
                .AddGroups(this.GetCPX200NBCommunicationWithMonitoringCenterEventsGroup(cpxDevice))
                .AddGroups(GetInformationEventsGroup(cpxDevice))
                .Build();
        }

        /// <summary>
        /// The group description is the unqualified member
        /// CommunicationWithMonitoringCenterEventsGroupDescription rather than a Resource string.
        /// The jamming description is passed as an extra argument beside it, and the events come
        /// from the override of EventsCommunicationWithMonitoringCenter.
        /// </summary>
        private List<MonitoringEventGroupModel> GetCPX200NBCommunicationWithMonitoringCenterEventsGroup(ICpxDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.CommunicationWithMonitoringCenterEventsGroup, CommunicationWithMonitoringCenterEventsGroupDescription, Resource.JammingCommunicationWithMonitoringCenterEventsGroupDescription)
                .AddEvents(this.EventsCommunicationWithMonitoringCenter(device))
                .Build();
        }

        /// <summary>
        /// Has one subgroup per partition action (full arm, stay arm, disarm), and each subgroup
        /// holds one event per partition. The subgroup descriptions are null.
        /// </summary>
        private List<MonitoringEventGroupModel> GetCPX200NBPartitionEventsGroup(ICpxDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.PartitionEventsGroup, Resource.PartitionEventsGroupDescription)
                .AddSubGroup(Resource.MonitorEventEvent_PARTITION_ARM_FULL, null, this.EventsPartitionsFullArm(device))
                .AddSubGroup(Resource.MonitorEventEvent_PARTITION_ARM_STAY, null, this.EventsPartitionsArmStay(device))
                .AddSubGroup(Resource.MonitorEventEvent_PARTITION_DISARM, null, this.EventsPartitionsDisarming(device))
                .Build();
        }

        /// <summary>
        /// The emergency group merges keypad alarm events and power-output events into a single
        /// flat list with no subgroups.
        /// </summary>
        private List<MonitoringEventGroupModel> GetCPX200NBEventsOfEmergencyEventsGroup(ICpxDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.EventsOfEmergencyEventsGroup, Resource.EventsOfEmergencyEventsGroupDescription)
                .AddEvents(this.EventsKeypadAlarms(device))
                .AddEvents(this.EventsAuxOutputs(device))
                .Build();
        }

        /// <summary>
        /// The four subgroups come from base-class helpers for communication loss and tamper. The
        /// flat list from EventsPeripheralsGroup is added after them. The subgroup titles and the
        /// flat event names both go through StripMarks, so the same resource yields matching text
        /// in both places.
        /// </summary>
        protected override List<MonitoringEventGroupModel> GetPeripheralsEventsGroup(ICpxDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(PeripheralsEventsGroupName, PeripheralsEventsGroupDescription)
                .AddSubGroup(Resource.MonitorEventEvent_PERIPHERAL_LOST.StripMarks(), null, EventsPheripheralCommunicationLost(device))
                .AddSubGroup(Resource.MonitorEventEvent_PERIPHERAL_RETURN.StripMarks(), null, EventsPheripheralCommunicationRestore(device))
                .AddSubGroup(Resource.MonitorEventEvent_PERIPHERAL_TAMPER.StripMarks(), null, EventsPeripheralTamperBegin(device))
                .AddSubGroup(Resource.MonitorEventEvent_PERIPHERAL_TAMPER_RESTORE.StripMarks(), null, EventsPeripheralTamperRestore(device))
                .AddEvents(this.EventsPeripheralsGroup(device))
                .Build();
        }

        /// <summary>
        /// Gives six peripheral events as begin/restore pairs, all with event number 0 and with SMS
        /// notification turned off. The lost, return and tamper pairs repeat the subgroup titles
        /// above, and the power pair appears only in this flat list.
        /// </summary>
        protected override List<MonitoringEventModelBase> EventsPeripheralsGroup(ICpxDevice device)
        {
            var models = new List<MonitoringEventModelBase>();
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_PERIPHERAL_LOST.StripMarks(),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadCommunicationLost, 0),
                IsSmsNotificationEvent = false
            });
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_PERIPHERAL_RETURN.StripMarks(),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadCommunicationRestore, 0),
                IsSmsNotificationEvent = false
            });
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_PERIPHERAL_TAMPER.StripMarks(),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadTamper, 0),
                IsSmsNotificationEvent = false
            });
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_PERIPHERAL_TAMPER_RESTORE.StripMarks(),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadTamperRestore, 0),
                IsSmsNotificationEvent = false
            });

            // The power failure and restore pair has no matching subgroup in
            // GetPeripheralsEventsGroup, so it is reachable only through this flat list.
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_PERIPHERAL_POWER_FAILURE.StripMarks(),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadPowerFailure, 0),
                IsSmsNotificationEvent = false
            });

            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_PERIPHERAL_POWER_RESTORE.StripMarks(),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadPowerRestore, 0),
                IsSmsNotificationEvent = false
            });
            return models;
        }

        /// <summary>
        /// Gives three failure/restore pairs for power outputs, numbered 0, 1 and 2. None of them
        /// sets IsSmsNotificationEvent, so they keep the model's default value.
        /// </summary>
        protected override List<MonitoringEventModelBase> EventsAuxOutputs(ICpxDevice device)
        {
            var models = new List<MonitoringEventModelBase>();



            // Output 0 uses its own keypad labels rather than the numbered template used for
            // outputs 1 and 2.
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_POWER_OUT_FAILURE_KEYPAD,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutFailure, 0)
            });
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_POWER_OUT_RESTORE_KEYPAD,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutRestore, 0)
            });

            // The output number is written into the "{1}" placeholder as text. For output 1, "{1}"
            // becomes "1" and the event number is 1, so the label and the number must be changed
            // together.
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_POWER_OUT_FAILURE.Replace("{1}", "1"),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutFailure, 1)
            });
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_POWER_OUT_RESTORE.Replace("{1}", "1"),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutRestore, 1)
            });


            // Output 2 follows the same pattern: the placeholder becomes "2" and the event number
            // is 2.
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_POWER_OUT_FAILURE.Replace("{1}", "2"),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutFailure, 2)
            });
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_POWER_OUT_RESTORE.Replace("{1}", "2"),
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutRestore, 2)
            });
            return models;
        }

        /// <summary>
        /// Lists the control panel state events: Notification numbers 3, 9, 10 and 18, then service
        /// begin and end, both numbered 9. All have SMS turned off.
        /// </summary>
        protected override List<MonitoringEventModelBase> EventsControlPanelState(ICpxDevice device)
        {
            var models = new List<MonitoringEventModelBase>();
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__MODEM_RESET,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 3),
                IsSmsNotificationEvent = false
            });
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIFO_FAILURE ,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 9),
                IsSmsNotificationEvent = false
            });
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIFO_OVERFLOW,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 10),
                IsSmsNotificationEvent = false
            });
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__TIME_LOST,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 18),
                IsSmsNotificationEvent = false
            });
            // ServiceBegin 9 is a separate event from Notification 9 because the event type
            // differs while the number is the same.
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_SERVICE_BEGIN,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.ServiceBegin, 9),
                IsSmsNotificationEvent = false
            });
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_SERVICE_END,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.ServiceEnd, 9),
                IsSmsNotificationEvent = false
            });
            return models;
        }


        /// <summary>
        /// Each keypad alarm is a KeypadAlarm event, and only its number tells them apart: 30 is
        /// burglary, 10 is fire, 40 is fire end and 20 is help. The list order does not follow the
        /// numbers. A new alarm must use a number not already listed.
        /// </summary>
        protected override List<MonitoringEventModelBase> EventsKeypadAlarms(ICpxDevice device)
        {
            var models = new List<MonitoringEventModelBase>();
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_KEYPAD_ALARM_BURGLARY,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadAlarm, 30)
            });
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_KEYPAD_ALARM_FIRE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadAlarm, 10)
            });
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_KEYPAD_ALARM_FIRE_END,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadAlarm, 40)
            });
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_KEYPAD_ALARM_HELP,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadAlarm, 20)
            });

            // The duress code is an AccessCode event with number 1, placed in this list so that it
            // shows in the emergency group. SMS is left at the default.
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_ACCESS_CODE_DURESS,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.AccessCode, 1)
            });
            return models;
        }


        /// <summary>
        /// Creates one full-arm event per partition, using the zero-based partition index as the
        /// event number. With 3 partitions this yields PartitionArm 0, 1 and 2. A partition count
        /// of zero gives an empty list and so an empty subgroup.
        /// </summary>
        protected override List<MonitoringEventModelBase> EventsPartitionsFullArm(ICpxDevice device)
        {
            var models = new List<MonitoringEventModelBase>();
            for (int i = 0; i < device.Counts.Partitions; i++)
            {
                var modelFull = new CpxMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_PARTITION_ARM_FULL,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionArm, (byte)i),
                    MonitoringGroupType = MonitoringGroupType.Full
                };
                models.Add(modelFull);
            }
            return models;
        }
        /// <summary>
        /// Stay arm uses the same PartitionArm type as full arm, so its event numbers are shifted
        /// past the full-arm range by the partition count. With 4 partitions, index 1 becomes event
        /// number 5. Both this offset and the one in EventsPartitionsFullArm depend on the same
        /// Partitions value.
        /// </summary>
        protected override List<MonitoringEventModelBase> EventsPartitionsArmStay(ICpxDevice device)
        {
            var models = new List<MonitoringEventModelBase>();
            for (int i = 0; i < device.Counts.Partitions; i++)
            {
                var modelStayVirt = new CpxMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_PARTITION_ARM_STAY,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionArm, (byte)(device.Counts.Partitions + i)),
                    MonitoringGroupType = MonitoringGroupType.Full
                };

                // The unshifted partition index is passed to SetVirtualNumber, so the event stays
                // linked to partition i even though its event number is Partitions + i.
                modelStayVirt.SetVirtualNumber((byte)i);

                models.Add(modelStayVirt);
            }

            return models;
        }

        /// <summary>
        /// Disarm has its own event type, PartitionDisarm, so it needs no offset and uses the
        /// partition index directly. With 2 partitions it gives numbers 0 and 1.
        /// </summary>
        protected override List<MonitoringEventModelBase> EventsPartitionsDisarming(ICpxDevice device)
        {
            var models = new List<MonitoringEventModelBase>();
            for (int i = 0; i < device.Counts.Partitions; i++)
            {
                var modelFull = new CpxMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_PARTITION_DISARM,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionDisarm, (byte)i),
                    MonitoringGroupType = MonitoringGroupType.Full
                };

                models.Add(modelFull);
            }
            return models;
        }


        /// <summary>
        /// Gives four Notification events, numbered 1, 4, 6 and 7, with SMS off. It then adds a
        /// jamming begin/end pair that uses the ServiceBegin and ServiceEnd types with number 8,
        /// and that pair keeps the default SMS setting.
        /// </summary>
        protected override List<MonitoringEventModelBase> EventsCommunicationWithMonitoringCenter(ICpxDevice device)
        {
            var models = new List<MonitoringEventModelBase>();
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__TIME_UPDATE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 1),
                IsSmsNotificationEvent = false
            });

            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGED,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 4),
                IsSmsNotificationEvent = false
            });

            // The watchdog labels come from state resources, but the events are registered as
            // Notification type with numbers 6 and 7.
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventState__StateGeneral__GSM_WATCHDOG,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 6),
                IsSmsNotificationEvent = false
            });
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventState__StateGeneral__GPRS_WATCHDOG,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 7),
                IsSmsNotificationEvent = false
            });
            // Jamming shares the ServiceBegin/ServiceEnd types with the service events in
            // EventsControlPanelState, and only the number 8 tells it apart from their number 9.
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_STATE_BEGIN__States__JAMMING,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.ServiceBegin, 8)
            });
            models.Add(new CpxMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_STATE_END__States__JAMMING,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.ServiceEnd, 8)
            });

            return models;
        }

    }
}
