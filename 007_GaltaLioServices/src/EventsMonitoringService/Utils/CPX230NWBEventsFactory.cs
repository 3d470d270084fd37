/*
 * Builds the catalogue of monitoring events that can be chosen for a CPX230NWB control panel,
 * arranged in display groups. GetEvents casts the device to ICpxDevice and chains group methods
 * through an EventsGroupsBuilder. Nine of those eleven group methods are not defined in this
 * class, so they come from CPXEventsFactoryBase, while the overrides here supply this model's own
 * event lists. Each event pairs a localized name from Resource with a MonitoringEventBase made of
 * an event type and a one-byte number. That number is either a fixed code or an index derived from
 * the device's Counts. No fields are kept, so the output depends only on the device passed in.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;
using GaltaLio.Services.ServicesImplementations;

namespace GaltaLio.Services.EventsMonitoringService.Utils
{
    /// <summary>
    /// Specialises CPXEventsFactoryBase for the CPX230NWB. It renames the outputs and peripherals
    /// groups and replaces the base lists for panel state, aux power outputs, peripherals, keypad
    /// alarms, partition arming and disarming, and monitoring-centre communication with this
    /// model's codes.
    /// </summary>
    public class CPX230NWBEventsFactory : CPXEventsFactoryBase
    {
        #region Методы, переопределенные из базового класса

        /// <summary>
        /// Title for the outputs group; this model labels it with the wired-outputs resource.
        /// </summary>
        protected override string OutputsEventsGroupName
        {
            get
            {
                return Resource.WiredOutputs;
            }
        }

        /// <summary>
        /// Sirens and keypads share one peripherals group; this name and the description below are
        /// read by GetPeripheralsEventsGroup when it opens that group.
        /// </summary>
        protected override string PeripheralsEventsGroupName
        {
            get
            {
                return Resource.SirensAndKeypadsEventsGroup;
            }
        }

        protected override string PeripheralsEventsGroupDescription
        {
            get
            {
                return Resource.SirensAndKeypadsEventsGroupDescription;
            }
        }

        /// <summary>
        /// Reports CPX230NWB as the device type these event lists are built for.
        /// </summary>
        public override DeviceType Type
        {
            get
            {
                return DeviceType.CPX230NWB;
            }
        }

        /// <inheritdoc />
        public override MonitoringEventGroupsModel GetEvents(IDevice device)
        {
            var partitionsEventsGroups = new List<ICollection<CpxMonitoringEventModel>>();

            for (int i = 0; i < device.Counts.Partitions; i++)
            {
                partitionsEventsGroups.Add(new List<CpxMonitoringEventModel>());
            }

            var outputsEventsGroups = new List<ICollection<CpxMonitoringEventModel>>();

            for (int i = 0; i < device.Counts.WiredOutputs; i++)
            {
                outputsEventsGroups.Add(new List<CpxMonitoringEventModel>());
            }

            var zonesEventsGroups = new List<ICollection<CpxMonitoringEventModel>>();

            for (int i = 0; i < device.Counts.Zones; i++)
            {
                zonesEventsGroups.Add(new List<CpxMonitoringEventModel>());
            }

            // Every list built below needs ICpxDevice members, so any other IDevice makes
            // GetEvents return null rather than an empty model, and callers must handle that null.
            var deviceTypecast = device as ICpxDevice;
            if (deviceTypecast == null)
            {
                return null;
            }

            // Each group method returns a list of groups that AddGroups appends to one builder,
            // and Build combines them into the result. GetPeripheralsEventsGroup resolves to the
            // override in this class, and the monitoring-centre group comes from this class's own
            // private method.
            return new EventsGroupsBuilder()
                .AddGroups(GetAlarmFromDetectorsEventsGroup(deviceTypecast))
                .AddGroups(GetDetectorsTamperEventsGroup(deviceTypecast))
                .AddGroups(GetOutputsEventsGroup(deviceTypecast))
                .AddGroups(GetPeripheralsEventsGroup(deviceTypecast))
                .AddGroups(GetControlPanelPowerEventsGroup(deviceTypecast))
                .AddGroups(GetDetectorsStateEventsGroup(deviceTypecast))
                .AddGroups(GetPartitionEventsGroup(deviceTypecast))
                .AddGroups(GetEventsOfEmergencyEventsGroup(deviceTypecast))
                .AddGroups(GetControlPanelStatesEventsGroup(deviceTypecast))
                .AddGroups(GetCPX230NBCommunicationWithMonitoringCenterEventsGroup(deviceTypecast))
                .AddGroups(GetInformationEventsGroup(deviceTypecast))
                .Build();
        }

        /// <summary>
        /// Opens one group and fills it from EventsCommunicationWithMonitoringCenter. The third
        /// AddGroup argument is the jamming description, which pairs with the jamming begin and end
        /// entries in that list. The second argument is the inherited
        /// CommunicationWithMonitoringCenterEventsGroupDescription member, not a Resource entry.
        /// </summary>
        private List<MonitoringEventGroupModel> GetCPX230NBCommunicationWithMonitoringCenterEventsGroup(ICpxDevice device)
        {
            return new EventsGroupsBuilder()
                .AddGroup(Resource.CommunicationWithMonitoringCenterEventsGroup, CommunicationWithMonitoringCenterEventsGroupDescription, Resource.JammingCommunicationWithMonitoringCenterEventsGroupDescription)
                .AddEvents(EventsCommunicationWithMonitoringCenter(device))
                .Build();
        }

        /// <inheritdoc />
        protected override List<MonitoringEventModelBase> EventsControlPanelState(ICpxDevice device)
        {
            // Holds four notification codes (3, 9, 10 and 18) plus a StateBegin/StateEnd pair on
            // code 9. A number identifies an event only together with its type, so StateBegin 9
            // and Notification 9 are different entries. All six entries are marked as not SMS
            // notification events.
            var result = new List<MonitoringEventModelBase>();

            result.Add(new CpxMonitoringEventModel { Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__MODEM_RESET, DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 3), IsSmsNotificationEvent = false });
            result.Add(new CpxMonitoringEventModel { Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIFO_FAILURE, DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 9), IsSmsNotificationEvent = false });
            result.Add(new CpxMonitoringEventModel { Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIFO_OVERFLOW, DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 10), IsSmsNotificationEvent = false });
            result.Add(new CpxMonitoringEventModel { Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__TIME_LOST, DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 18), IsSmsNotificationEvent = false });
            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitorEventEvent_SERVICE_BEGIN, DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateBegin, 9), IsSmsNotificationEvent = false });
            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitorEventEvent_SERVICE_END, DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateEnd, 9), IsSmsNotificationEvent = false });

            return result;
        }

        /// <inheritdoc />
        protected override List<MonitoringEventModelBase> EventsAuxOutputs(ICpxDevice device)
        {
            // Number 0 is the keypad power output, and 1 and 2 are numbered outputs. Each failure
            // entry has a matching restore entry with the same number.
            var events = new List<MonitoringEventModelBase>();

            events.Add(new CpxMonitoringEventModel { Name = Resource.MonitorEventEvent_POWER_OUT_FAILURE_KEYPAD, DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutFailure, 0) });
            events.Add(new CpxMonitoringEventModel { Name = Resource.MonitorEventEvent_POWER_OUT_RESTORE_KEYPAD, DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutRestore, 0) });

            // Replace swaps only the literal "{1}" token. For example, output 2 gets the failure
            // text with "{1}" turned into "2", and any other placeholder in the resource is left
            // untouched. None of these six entries sets IsSmsNotificationEvent, so they keep the
            // model's default.
            events.Add(new CpxMonitoringEventModel { Name = Resource.MonitorEventEvent_POWER_OUT_FAILURE.Replace("{1}", "1"), DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutFailure, 1) });
            events.Add(new CpxMonitoringEventModel { Name = Resource.MonitorEventEvent_POWER_OUT_RESTORE.Replace("{1}", "1"), DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutRestore, 1) });

            events.Add(new CpxMonitoringEventModel { Name = Resource.MonitorEventEvent_POWER_OUT_FAILURE.Replace("{1}", "2"), DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutFailure, 2) });
            events.Add(new CpxMonitoringEventModel { Name = Resource.MonitorEventEvent_POWER_OUT_RESTORE.Replace("{1}", "2"), DeviceEvent = new MonitoringEventBase(MonitoringEventType.PowerOutRestore, 2) });

            return events;
        }

        /// <inheritdoc />
        protected override List<MonitoringEventGroupModel> GetPeripheralsEventsGroup(ICpxDevice device)
        {
            // Builds ten subgroups, each fed by a per-peripheral event list and with no event
            // names excluded. The eight summary events of EventsPeripheralsGroup are then added
            // straight into the group. Every subgroup title except the siren on/off pair reuses a
            // resource that also names one of those summary events.
            return new EventsGroupsBuilder()
                .AddGroup(
                    PeripheralsEventsGroupName,
                    PeripheralsEventsGroupDescription)
                .AddSubGroup(
                    Resource.WirelessOutputsActivatedGroupDescription,
                    excludedEventsNames: null,
                    events: EventsSirensOn(device))
                .AddSubGroup(
                    Resource.WirelessOutputsDeactivatedGroupDescription,
                    excludedEventsNames: null,
                    events: EventsSirensOff(device))
                .AddSubGroup(
                    Resource.MonitoringEventPeripheralCommunicationLost,
                    excludedEventsNames: null,
                    events: EventsPheripheralCommunicationLost(device))
                .AddSubGroup(
                    Resource.MonitoringEventPeripheralCommunicationReturn,
                    excludedEventsNames: null,
                    events: EventsPheripheralCommunicationRestore(device))
                .AddSubGroup(
                    Resource.MonitoringEventPeripheralTamperBegin,
                    excludedEventsNames: null,
                    events: EventsPeripheralTamperBegin(device))
                .AddSubGroup(
                    Resource.MonitoringEventPeripheralTamperRestore,
                    excludedEventsNames: null,
                    events: EventsPeripheralTamperRestore(device))
                .AddSubGroup(
                    Resource.MonitoringEventPeripheralPowerFailure,
                    excludedEventsNames: null,
                    events: EventsPeripheralPowerFailure(device))
                .AddSubGroup(
                    Resource.MonitoringEventPeripheralPowerRestore,
                    excludedEventsNames: null,
                    events: EventsPeripheralPowerRestore(device))
                .AddSubGroup(
                    Resource.WirelessOutputsBatteryLowGroupDescription,
                    excludedEventsNames: null,
                    events: EventsPeripheralLowPowerBegin(device))
                .AddSubGroup(
                    Resource.WirelessOutputsBatteryRestoreGroupDescription,
                    excludedEventsNames: null,
                    events: EventsPeripheralLowPowerEnd(device))
                .AddEvents(EventsPeripheralsGroup(device))
                .Build();
        }


        /// <summary>
        /// Calls the inherited EventsPheripherals with the keypad power event type, both a
        /// controller name and a siren name, and false as the last argument. The low-battery pair
        /// below differs by passing null for the controller name and true as the last argument.
        /// </summary>
        List<MonitoringEventModelBase> EventsPeripheralPowerFailure(ICpxDevice device)
        {
            return EventsPheripherals(device, MonitoringEventType.KeypadPowerFailure, null, Resource.MonitorEventEvent_CONTROLLER_POWER_FAILURE, Resource.MonitorEventEvent_SIREN_POWER_FAILURE, false);
        }

        List<MonitoringEventModelBase> EventsPeripheralPowerRestore(ICpxDevice device)
        {
            return EventsPheripherals(device, MonitoringEventType.KeypadPowerRestore, null, Resource.MonitorEventEvent_CONTROLLER_POWER_RESTORE, Resource.MonitorEventEvent_SIREN_POWER_RESTORE, false);
        }


        /// <summary>
        /// Uses the siren low-battery event types and gives only a siren name. The controller name
        /// is null and the final flag is true, unlike the power failure and restore pair above.
        /// </summary>
        List<MonitoringEventModelBase> EventsPeripheralLowPowerBegin(ICpxDevice device)
        {
            return EventsPheripherals(device, MonitoringEventType.SirenLowBatteryBegin, null, null, Resource.MonitorEventEvent_SIREN_LOW_POWER_BEGIN, true);
        }

        List<MonitoringEventModelBase> EventsPeripheralLowPowerEnd(ICpxDevice device)
        {
            return EventsPheripherals(device, MonitoringEventType.SirenLowBatteryRestore, null, null, Resource.MonitorEventEvent_SIREN_LOW_POWER_END, true);
        }

        /// <inheritdoc />
        protected override List<MonitoringEventModelBase> EventsPeripheralsGroup(ICpxDevice device)
        {
            // Flat summary entries, all numbered 0 and all marked as not SMS notification events.
            // Each type pair here (keypad communication, keypad tamper, keypad power, siren low
            // battery) matches one subgroup pair in GetPeripheralsEventsGroup.
            var result = new List<MonitoringEventModelBase>();

            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitoringEventPeripheralCommunicationLost, DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadCommunicationLost, 0), IsSmsNotificationEvent = false });
            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitoringEventPeripheralCommunicationReturn, DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadCommunicationRestore, 0), IsSmsNotificationEvent = false });
            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitoringEventPeripheralTamperBegin, DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadTamper, 0), IsSmsNotificationEvent = false });
            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitoringEventPeripheralTamperRestore, DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadTamperRestore, 0), IsSmsNotificationEvent = false });
            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitoringEventPeripheralPowerFailure, DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadPowerFailure, 0), IsSmsNotificationEvent = false });
            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitoringEventPeripheralPowerRestore, DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadPowerRestore, 0), IsSmsNotificationEvent = false });
            result.Add(new CpxMonitoringEventModel() { Name = Resource.WirelessOutputsBatteryLowGroupDescription, DeviceEvent = new MonitoringEventBase(MonitoringEventType.SirenLowBatteryBegin, 0), IsSmsNotificationEvent = false });
            result.Add(new CpxMonitoringEventModel() { Name = Resource.WirelessOutputsBatteryRestoreGroupDescription, DeviceEvent = new MonitoringEventBase(MonitoringEventType.SirenLowBatteryRestore, 0), IsSmsNotificationEvent = false });


            return result;
        }

        protected List<MonitoringEventModelBase> EventsSirensOn(ICpxDevice device)
        {
            var result = new List<MonitoringEventModelBase>();

            // Wireless sirens get 1-based numbers placed after the wired outputs. With 2 wired and
            // 3 wireless outputs, the loop emits OutputOn 3, 4 and 5. No wireless outputs gives an
            // empty list.
            for (int i = 0; i < device.Counts.WirelessOutputs; i++)
            {
                var number = i + 1;
                // In an unchecked context the byte cast keeps only the low eight bits, so a sum
                // above 255 wraps around to a small number.
                var virtualNumber = device.Counts.WiredOutputs + number;

                result.Add(new CpxMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_SIREN_ON,
                    DeviceEvent = new MonitoringEventBase(
                        MonitoringEventType.OutputOn,
                        (byte)virtualNumber)
                });
            }

            return result;
        }

        protected List<MonitoringEventModelBase> EventsSirensOff(ICpxDevice device)
        {
            var result = new List<MonitoringEventModelBase>();

            // Uses the same numbering as EventsSirensOn but with OutputOff, so each siren's on and
            // off entries share one number.
            for (int i = 0; i < device.Counts.WirelessOutputs; i++)
            {
                var number = i + 1;
                var virtualNumber = device.Counts.WiredOutputs + number;

                result.Add(new CpxMonitoringEventModel()
                {
                    Name = Resource.MonitorEventEvent_SIREN_OFF,
                    DeviceEvent = new MonitoringEventBase(
                        MonitoringEventType.OutputOff,
                        (byte)virtualNumber)
                });
            }

            return result;
        }

        /// <inheritdoc />
        protected override List<MonitoringEventModelBase> EventsKeypadAlarms(ICpxDevice device)
        {
            // The first four entries share the KeypadAlarm type and differ only by code: 30 for
            // burglary, 10 for fire, 40 for fire end and 20 for help. The duress entry uses the
            // AccessCode type instead, with code 1.
            var result = new List<MonitoringEventModelBase>();

            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitorEventEvent_KEYPAD_ALARM_BURGLARY, DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadAlarm, 30) });

            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitorEventEvent_KEYPAD_ALARM_FIRE, DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadAlarm, 10) });
            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitorEventEvent_KEYPAD_ALARM_FIRE_END, DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadAlarm, 40) });

            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitorEventEvent_KEYPAD_ALARM_HELP, DeviceEvent = new MonitoringEventBase(MonitoringEventType.KeypadAlarm, 20) });
            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitorEventEvent_ACCESS_CODE_DURESS, DeviceEvent = new MonitoringEventBase(MonitoringEventType.AccessCode, 1) });

            return result;
        }

        /// <inheritdoc />
        protected override List<MonitoringEventModelBase> EventsPartitionsFullArm(ICpxDevice device)
        {
            var result = new List<MonitoringEventModelBase>();

            // Partition numbers here are 0-based, unlike the 1-based siren numbers. Full arming
            // takes the first band of PartitionArmOld codes, 0 to Partitions-1, and sets no
            // virtual number.
            for (int i = 0; i < device.Counts.Partitions; i++)
            {
                result.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_PARTITION_ARM_FULL,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionArmOld, (byte)i),
                    MonitoringGroupType = MonitoringGroupType.Partitions
                });
            }
            return result;
        }

        /// <inheritdoc />
        protected override List<MonitoringEventModelBase> EventsPartitionsArmStay(ICpxDevice device)
        {
            var result = new List<MonitoringEventModelBase>();

            for (int i = 0; i < device.Counts.Partitions; i++)
            {
                // Stay arming uses the second band of the same event type. With 4 partitions,
                // partition i gets code 4 + i, giving codes 4 to 7.
                var eventModel = new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_PARTITION_ARM_STAY,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionArmOld, (byte)(device.Counts.Partitions + i)),
                    MonitoringGroupType = MonitoringGroupType.Partitions
                };
                // SetVirtualNumber is given the plain partition index i, not the offset code used
                // as the event number.
                eventModel.SetVirtualNumber((byte)i);
                result.Add(eventModel);
            }

            return result;
        }

        /// <inheritdoc />
        protected override List<MonitoringEventModelBase> EventsPartitionsArmSleep(ICpxDevice device)
        {
            var result = new List<MonitoringEventModelBase>();

            for (int i = 0; i < device.Counts.Partitions; i++)
            {
                // Night arming uses the third band, Partitions*2 + i; with 4 partitions that gives
                // codes 8 to 11. The three bands keep distinct byte values only up to 85
                // partitions, since 3*85-1 is 255.
                var eventModel = new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_PARTITION_ARM_NIGHT,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionArmOld, (byte)(device.Counts.Partitions * 2 + i)),
                    MonitoringGroupType = MonitoringGroupType.Partitions
                };
                eventModel.SetVirtualNumber((byte)i);
                result.Add(eventModel);
            }

            return result;
        }

        /// <inheritdoc />
        protected override List<MonitoringEventModelBase> EventsPartitionsDisarming(ICpxDevice device)
        {
            var result = new List<MonitoringEventModelBase>();

            for (int i = 0; i < device.Counts.Partitions; i++)
            {
                // Disarming has its own event type, so it needs no band offset and uses the index
                // i directly, with no virtual number.
                result.Add(new CpxMonitoringEventModel
                {
                    Name = Resource.MonitorEventEvent_PARTITION_DISARM,
                    DeviceEvent = new MonitoringEventBase(MonitoringEventType.PartitionDisarm, (byte)i),
                    MonitoringGroupType = MonitoringGroupType.Partitions
                });
            }
            return result;
        }

        /// <inheritdoc />
        protected override List<MonitoringEventModelBase> EventsCommunicationWithMonitoringCenter(ICpxDevice device)
        {
            // Holds notification codes 1, 4, 6 and 7 plus a jamming StateBegin/StateEnd pair on
            // code 8. The jamming pair leaves IsSmsNotificationEvent at the model's default, while
            // the four notifications set it to false.
            var result = new List<MonitoringEventModelBase>();
            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__TIME_UPDATE, DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 1), IsSmsNotificationEvent = false });
            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGED, DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 4), IsSmsNotificationEvent = false });
            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitorEventState__StateGeneral__GSM_WATCHDOG, DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 6), IsSmsNotificationEvent = false });
            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitorEventState__StateGeneral__GPRS_WATCHDOG, DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 7), IsSmsNotificationEvent = false });
            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitorEventEvent_STATE_BEGIN__States__JAMMING, DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateBegin, 8)});
            result.Add(new CpxMonitoringEventModel() { Name = Resource.MonitorEventEvent_STATE_END__States__JAMMING, DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateEnd, 8) });

            return result;
        }

        #endregion
    }
}
