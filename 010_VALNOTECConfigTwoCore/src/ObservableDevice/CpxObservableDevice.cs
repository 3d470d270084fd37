/*
 * Builds an editable, change-notifying copy of a CPX device configuration for the UI layer. The
 * mapping constructor first runs the parameterless one, then reads each section of the ICpxDevice.
 * It wraps that section's items in observable models, mostly through factory classes, and stores
 * them in ObservableCollection properties. Users is filled before remote controllers and smart
 * tags, because those wrappers are handed the Users collection. AllWirelessDevices gathers the
 * wireless devices behind four of the collections on demand.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Partitions;
using GaltaLio.Domain.Profile;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Factories;
using GaltaLio.Models;
using GaltaLio.Tcl.Domain.Configuration;
using GaltaLio.Tcl.Domain.Rules;
using GaltaLio.Tcl.Domain.Scenes;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;

namespace VALNOTEC.Config.Two.Core.ObservableDevice
{
    public class CpxObservableDevice : ICpxObservableDevice
    {
        /// <summary>
        /// Gives every collection an empty instance, so a device created without a source can be
        /// filled by hand.
        /// </summary>
        public CpxObservableDevice()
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
            SmartScenes = new ObservableCollection<ITclScene>();
            SmartHomeConfiguration = new SmartHomeConfigurationObservable();
        }

        /// <summary>
        /// Evaluated lazily on each enumeration, in the order wireless inputs, wireless outputs,
        /// remote controllers, then smart tags. An item added to any of these four collections
        /// therefore shows up the next time this is read. Wired inputs, wired outputs and smart
        /// devices are not included.
        /// </summary>
        public IEnumerable<WirelessDevice> AllWirelessDevices => WirelessInputs.Select(wi => wi.WirelessDevice)
            .Concat(WirelessOutputs.Select(wo => wo.WirelessDevice))
            .Concat(RemoteControllers.Select(rc => rc.WirelessDevice))
            .Concat(SmartTags.Select(st => st.WirelessDevice));

        /// <summary>
        /// Copies the device type, counts and support properties, then replaces each collection
        /// this() created with one mapped from the device.
        /// </summary>
        public CpxObservableDevice(ICpxDevice device, MonitoringEventGroupsModel monitoringEventGroups)
            : this()
        {
            Type = device.Type;
            Counts = device.Counts;
            Support = device.Properties.Support;

            MonitoringChannels = new ObservableCollection<IChannel>();
            // Channels are added as clones rather than as the device's own instances.
            foreach (var channel in device.ChannelTypes)
                MonitoringChannels.Add((IChannel) channel.Clone());

            WiredInputs = new ObservableCollection<IInput>();
            foreach (var item in device.WiredInputs)
            {
                var input = item as ICpxInput;
                WiredInputs.Add(new CpxWiredInputObservable(input));
            }

            WiredOutputs = new ObservableCollection<IOutput>();
            foreach (var item in device.WiredOutputs)
            {
                var output = item as ICpxOutput;
                // Unlike the input wrappers, each output wrapper is also given the whole device.
                WiredOutputs.Add(new CpxWiredOutputObservable(device, output));
            }

            // Built by EventsFactory from the supplied group model together with the device's
            // monitoring events.
            MonitoringEventGroups = EventsFactory.GetCpxMonitoringEventGroups(monitoringEventGroups,
                device.MonitoringEvents);

            Users = new ObservableCollection<IUser>();
            foreach (var user in device.Users)
            {
                // Installer-category users become AdminObservable and all others become
                // UserObservable. Both receive the device's partition count and its A1D8UserIds
                // support value, so a device with 4 partitions passes 4 to every user wrapper.
                var observable = user.Category == UserCategoryType.Installer
                    ? new AdminObservable(user, device.Partitions.Count, device.Properties.Support.A1D8UserIds)
                    : new UserObservable(user, device.Partitions.Count, device.Properties.Support.A1D8UserIds);
                Users.Add(observable);
            }

            Partitions = new ObservableCollection<IPartition>();
            foreach (var partition in device.Partitions)
                Partitions.Add(new CpxPartitionObservable(partition));

            WirelessInputs = new ObservableCollection<IWirelessInput>();
            foreach (var wi in device.WirelessInputs)
            {
                // Keypads are detected by runtime type and routed to the keypad factory method;
                // any other wireless input uses the generic one.
                if (wi is IWirelessKeypad)
                    WirelessInputs.Add(WirelessInputObservableFactory.GetWirelessKeypadObservable(wi));
                else
                    WirelessInputs.Add(WirelessInputObservableFactory.GetWirelessInputObservable(wi));
            }

            RemoteControllers = new ObservableCollection<IRemoteController>();
            foreach (var rc in device.RemoteControllers)
                RemoteControllers.Add(new RemoteControllerObservable(rc, Users));

            WirelessOutputs = new ObservableCollection<ICpxWirelessOutput>();
            foreach (var wo in device.WirelessOutputs)
                WirelessOutputs.Add(new CpxWirelessOutputObservable(device, wo));

            SmartTags = new ObservableCollection<ISmartTag>();
            foreach (var st in device.SmartTags)
                SmartTags.Add(SmartTagObservableFactory.GetSmartTagObservable(Users, st));

            SmartDevices = new ObservableCollection<ISmartDevice>();
            foreach (var sd in device.SmartDevices)
            {
                var observableSmartDevice = SmartHomeObservableFactory.GetObservableDevice(sd);
                SmartDevices.Add(observableSmartDevice);
            }


            // Only rules are carried into the fresh configuration; each one goes through
            // SmartHomeRuleFactory.Get so that its event lists are non-null. SmartScenes is not
            // mapped and keeps the empty collection from this().
            SmartHomeConfiguration = new SmartHomeConfigurationObservable();
            foreach (var rule in device.SmartHomeConfiguration.Rules)
            {
                var observableRule = SmartHomeRuleFactory.Get(rule);
                SmartHomeConfiguration.Rules.Add(observableRule);
            }
        }

        public DeviceType Type { get; set; }
        public DeviceCounts Counts { get; set; }
        public ObservableCollection<IChannel> MonitoringChannels { get; set; }
        public ObservableCollection<IUser> Users { get; set; }
        public ObservableCollection<IPartition> Partitions { get; set; }
        public ObservableCollection<IInput> WiredInputs { get; set; }
        public ObservableCollection<IWirelessInput> WirelessInputs { get; set; }
        public ObservableCollection<IOutput> WiredOutputs { get; set; }
        public ObservableCollection<ICpxWirelessOutput> WirelessOutputs { get; set; }
        public ObservableCollection<ISmartTag> SmartTags { get; set; }
        public ObservableCollection<ISmartDevice> SmartDevices { get; set; }
        public ObservableCollection<ITclScene> SmartScenes { get; set; }
        public ObservableCollection<IRemoteController> RemoteControllers { get; set; }
        public MonitoringEventGroupsModel MonitoringEventGroups { get; set; }
        /// <summary>
        /// Starts empty and is not filled by either constructor.
        /// </summary>
        public ObservableCollection<IConnectionChannelProfile> ConnectionChannelProfiles { get; set; } = new ObservableCollection<IConnectionChannelProfile>();
        public ISmartHomeConfiguration SmartHomeConfiguration { get; set; }

        /// <summary>
        /// Defaults to SiaIpDc09; neither constructor reads a protocol from the device.
        /// </summary>
        public MonitoringStationProtocolType ProtocolType { get; set; } = MonitoringStationProtocolType.SiaIpDc09;
        /// <summary>
        /// IsDualSim, ConfigurationWasChanged and AccessCodeLength are left at false, false and 0
        /// by both constructors.
        /// </summary>
        public bool IsDualSim { get; set; }
        public bool ConfigurationWasChanged { get; set; }
        public int AccessCodeLength { get; set; }
        public DeviceSupportedProperties Support { get; set; }
    }
}
