/*
 * Editable, observable copy of a transmitter device used by the configurator. The parameterless
 * constructor gives every collection an empty instance. The device constructor chains to it,
 * copies type, counts and supported properties, then refills channels, wired inputs and outputs,
 * partitions, messages, phone numbers, connection profiles and SMS test messages from the device,
 * wrapping or cloning the items. Users, wireless inputs and outputs, smart tags and devices,
 * remote controllers and SMS notifications stay empty, and event groups are built from the
 * supplied groups model and the device's monitoring events.
 */
using BrabeTia.MvvmApp.Extensions;
using GaltaLio.DataContext;
using GaltaLio.Domain;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Partitions;
using GaltaLio.Domain.Profile;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Domain.WirelessDevices;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using SelriRix.Core.ObservableDevice.Transmitter.ConnectionChannel;
using System;
using System.Collections.ObjectModel;
using System.Linq;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.Sms;
using System.Collections.Generic;
using GaltaLio.Domain.Monitoring.MonitoringEvent.Transmitter;
using GaltaLio.Domain.RemoteController;

namespace VALNOTEC.Config.Two.Core.ObservableDevice
{
    public class TransmitterObservableDevice : ITransmitterObservableDevice
    {
        /// <summary>
        /// Every collection is created here so no collection property is null, including those the
        /// device constructor leaves unfilled.
        /// </summary>
        public TransmitterObservableDevice()
        {
            MonitoringChannels = new ObservableCollection<IChannel>();
            Users = new ObservableCollection<IUser>();
            Partitions = new ObservableCollection<IPartition>();
            WiredInputs = new ObservableCollection<IInput>();
            WirelessInputs = new ObservableCollection<IWirelessInput>();
            WiredOutputs = new ObservableCollection<IOutput>();
            WirelessOutputs = new ObservableCollection<ICpxWirelessOutput>();
            SmartTags = new ObservableCollection<ISmartTag>();
            SmartDevices = new ObservableCollection<ISmartDevice>();
            RemoteControllers = new ObservableCollection<IRemoteController>();
            ConnectionChannelProfiles = new ObservableCollection<IConnectionChannelProfile>();
            SmsNotifications = new ObservableCollection<TransmitterSmsNotificationModel>();
            PhoneNumbers = new ObservableCollection<string>();
            Messages = new ObservableCollection<string>();
            SmsTestMessages = new ObservableCollection<TransmitterEventSmsNotification>();
        }

        /// <summary>
        /// Takes a snapshot of the given device: its items are wrapped or cloned into new
        /// collections, and this object keeps no field of its own pointing to the device.
        /// </summary>
        public TransmitterObservableDevice(ITransmitterDevice device, GaltaLio.Models.MonitoringEventGroupsModel monitoringEventGroups)
            : this()
        {
            Type = device.Type;
            Counts = device.Counts;
            // Support must be set before partitions are built, since each partition receives
            // Support.TamperInput.
            Support = device.Properties.Support;

            MonitoringChannels = new ObservableCollection<IChannel>();
            foreach (var monChannel in device.ChannelTypes)
            {
                // Channels are cloned so edits go to the copies rather than to the device's own
                // channel objects.
                MonitoringChannels.Add((IChannel)monChannel.Clone());
            }

            WiredInputs = new ObservableCollection<IInput>();
            foreach (var input in device.WiredInputs)
            {
                var inputTrsm = input as ITransmitterWiredInput;
                WiredInputs.Add(new WiredInputTransmitterObservable(device, inputTrsm));
            }

            WiredOutputs = new ObservableCollection<IOutput>();
            foreach (var output in device.WiredOutputs)
            {
                var outputTrsm = output as ITransmitterWiredOutput;
                WiredOutputs.Add(new WiredOutputTransmitterObservable(device, outputTrsm));
            }

            // Built after WiredInputs because each partition wrapper receives that collection.
            Partitions = new ObservableCollection<IPartition>();
            foreach (var partition in device.Partitions)
            {
                Partitions.Add(new PartitionTransmitterObservable(partition, WiredInputs, Support.TamperInput));
            }

            // The groups are derived by the events factory from the supplied groups model and the
            // device's monitoring events.
            MonitoringEventGroups = GaltaLio.Factories.EventsFactory.GetTransmitterMonitoringEventGroups(monitoringEventGroups, device.MonitoringEvents);

            // Messages and phone numbers are copied one by one into fresh collections, so adding
            // or removing entries here leaves the device's lists unchanged.
            Messages = new ObservableCollection<string>();
            foreach (var message in device.MonitoringEvents.Messages)
            {
                Messages.Add(message);
            }

            PhoneNumbers = new ObservableCollection<string>();
            foreach (var phone in device.MonitoringEvents.PhoneNumbers)
            {
                PhoneNumbers.Add(phone);
            }

            ConnectionChannelProfiles = new ObservableCollection<IConnectionChannelProfile>();
            foreach (var profile in device.ConnectionChannelProfiles)
            {
                ConnectionChannelProfiles.Add(new ConnectionChannelProfileObservable(profile));
            }

            SmsTestMessages = new ObservableCollection<TransmitterEventSmsNotification>();
            foreach (var msg in device.SmsTestMessages)
            {
                // Each test message is cloned; the as-cast yields null if a clone is not a
                // TransmitterEventSmsNotification.
                SmsTestMessages.Add(msg.Clone() as TransmitterEventSmsNotification);
            }
        }

        public ObservableCollection<IChannel> MonitoringChannels { get; set; }


        public DeviceType Type { get; set; }

        public DeviceCounts Counts { get; set; }

        public ObservableCollection<IUser> Users { get; set; }

        public ObservableCollection<IPartition> Partitions { get; set; }

        public ObservableCollection<IInput> WiredInputs { get; set; }

        public ObservableCollection<IWirelessInput> WirelessInputs { get; set; }

        public ObservableCollection<IOutput> WiredOutputs { get; set; }

        public ObservableCollection<ICpxWirelessOutput> WirelessOutputs { get; set; }

        public ObservableCollection<ISmartTag> SmartTags { get; set; }

        public ObservableCollection<ISmartDevice> SmartDevices { get; set; }

        public ObservableCollection<IRemoteController> RemoteControllers { get; set; }

        /// <summary>
        /// Recomputed on each enumeration, in the order wireless inputs, wireless outputs, remote
        /// controllers, smart tags; smart devices are not included.
        /// </summary>
        public IEnumerable<WirelessDevice> AllWirelessDevices =>
            WirelessInputs.Select(wi => wi.WirelessDevice)
                .Concat(WirelessOutputs.Select(wo => wo.WirelessDevice))
                .Concat(RemoteControllers.Select(rc => rc.WirelessDevice))
                .Concat(SmartTags.Select(st => st.WirelessDevice));

        public ObservableCollection<IConnectionChannelProfile> ConnectionChannelProfiles { get; set; }

        public ObservableCollection<string> PhoneNumbers { get; set; }
        public ObservableCollection<string> Messages { get; set; }

        public ObservableCollection<TransmitterSmsNotificationModel> SmsNotifications { get; set; }

        public ObservableCollection<TransmitterEventSmsNotification> SmsTestMessages { get; set; }

        public GaltaLio.Models.MonitoringEventGroupsModel MonitoringEventGroups { get; set; }

        /// <summary>
        /// Defaults to ValnotecOsm; neither constructor changes it.
        /// </summary>
        public MonitoringStationProtocolType ProtocolType { get; set; } = MonitoringStationProtocolType.ValnotecOsm;

        public bool IsDualSim { get; set; }

        /// <summary>
        /// Neither constructor sets this, so it starts as false.
        /// </summary>
        public bool ConfigurationWasChanged { get; set; }

        public DeviceSupportedProperties Support { get; set; }

        public int AccessCodeLength { get; set; }
    }
}
