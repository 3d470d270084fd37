/*
 * Decodes a status frame made of a counted list of typed packages. Each type byte selects a
 * package class, and that package then reads its own body from the same reader. Packages receive
 * this event, and through it the input, output and partition limits, plus the device properties.
 * They are added to Packages in the order they appear in the stream. Without a device, or without
 * its properties or support data, no package is created. The event is neither logged nor saved.
 */
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Linq;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitor.MonitorEvents.Packages;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    /// <summary>
    /// Event Frame internal
    /// Packages(1);
    /// Packages: 1st byte - type, other bytes - data
    /// </summary>
    public class MultiStatusMonitorEvent : MonitorEventBase
    {
        /// <summary>
        /// Given in the constructor and used both to build packages and for
        /// DeviceSupportedProperties. It may be null.
        /// </summary>
        private IDevice _device;
        public ICollection<MultiStatusPackage> Packages { get; set; }
        public int MaxInputs { get; private set; }
        public int MaxOutputs { get; private set; }
        public int MaxWiredOutputs { get; private set; }
        public int MaxPartitions { get; private set; }

        /// <summary>
        /// Returns null when no device is set.
        /// </summary>
        public DeviceSupportedProperties DeviceSupportedProperties => _device?.Properties.Support;

        public MultiStatusMonitorEvent(EventFrame eventFrame, int inputs, int outputs, int maxWiredOutputs, int partitions, IDevice device) : base(eventFrame)
        {
            ShowOnLog = false;
            SaveToFile = false;
            MaxInputs = inputs;
            MaxOutputs = outputs;
            MaxWiredOutputs = maxWiredOutputs;
            MaxPartitions = partitions;
            _device = device;
        }

        public override void Deserialize(BinaryReader reader)
        {
            // Each call starts with a new list, so packages from a previous read are dropped.
            Packages = new List<MultiStatusPackage>();

            // One byte, so at most 255 packages.
            var packageCount = reader.ReadByte();

            for (var i = 0; i < packageCount; i++)
            {
                // The type byte is read here, so each package's own Deserialize starts at its
                // data.
                var type = (MultiStatusPackageType)reader.ReadByte();
                var package = GetPackage(reader, type, i);

                package?.Deserialize(reader);
                // Packages that GetPackage returned as null are not added.
                if (package != null)
                    Packages.Add(package);
            }
        }

        /// <summary>
        /// Returns null when the device, its properties or its support data is missing, and the
        /// caller then skips the package.
        /// </summary>
        private MultiStatusPackage GetPackage(BinaryReader reader, MultiStatusPackageType type, int packageIndex)
        {
            if (_device == null || _device.Properties == null || _device.Properties.Support == null)
                return null;

            switch (type)
            {
                case MultiStatusPackageType.Alarms:
                    // The tamper input setting from the device support data is passed to the
                    // alarms package.
                    return new AlarmsMultiStatusPackage(this, _device.Properties.Support.TamperInput);

                case MultiStatusPackageType.Lock:
                    return new LockMultiStatusPackage(this);

                case MultiStatusPackageType.Tamper:
                    return new TamperMultiStatusPackage(this);

                case MultiStatusPackageType.OutputsAlarms:
                    // The output offset comes from the device parameters.
                    return new OutputAlarmsMultiStatusPackage(
                        this,
                        _device.Properties.Parameters.MonitorOutputOffset);

                case MultiStatusPackageType.BatteryVoltage:
                    return new BatteryVoltageMultiStatusPackage();

                case MultiStatusPackageType.ACVoltage:
                    return new ACVoltageMultiStatusPackage();

                case MultiStatusPackageType.MobileTech:
                    return new MobileTechMultiStatusPackage();

                case MultiStatusPackageType.ServerConn:
                    return new ServerConnectionMultiStatusPackage();

                case MultiStatusPackageType.PartitionStatus:
                    return new PartitionStatusMultiStatusPackage(this, _device);

                case MultiStatusPackageType.Service:
                    return new ServiceMultiStatusPackage(this);

                case MultiStatusPackageType.Malfunction:
                    return new MalfunctionMultiStatusPackage(this);

                case MultiStatusPackageType.ZoneStatus:
                    // packageIndex is the package's position in the stream, counted from 0.
                    return new ZoneStatusMultiStatusPackage(
                        this,
                        _device.Properties.Support,
                        packageIndex);

                case MultiStatusPackageType.UsedPartitions:
                    return new UsedPartitionsMultiStatusPackage(this);

                case MultiStatusPackageType.UsedOutputs:
                    return new UsedOutputsMultiStatusPackage(this);

                case MultiStatusPackageType.UsedLines:
                    return new MultiStatus.MultiStatusPackages.UsedLinesMultiStatusPackage(this);

                case MultiStatusPackageType.Failures:
                    return new FailuresMultiStatusPackage();

                case MultiStatusPackageType.ChannelsState:
                    return new MultiStatus.MultiStatusPackages.ChannelState.ChannelsStateMultiStatusPackage(this);

                // These two types have no class of their own and are handled through
                // UnknownPackage, like unrecognised types.
                case MultiStatusPackageType.PSTNVoltage:
                case MultiStatusPackageType.PSTNThreshold:
                    return new UnknownPackage(type);

                case MultiStatusPackageType.Unknown:
                default:
                    return new UnknownPackage(type);
            }
        }

        /// <summary>
        /// Uses a placeholder value of a single zero byte, since the package contents are not part
        /// of the name.
        /// </summary>
        public override EventNameParams GetNameParams()
        {
            return new EventNameParams(SectorNumber, EventIndex,
                DateTime, MonitorEventClass.MultiStatus, 0, 0, new MixedValue(new byte[1], true));
        }

        public override string ToDebugString()
        {
            // Each package's ToString output goes on its own tab-indented line.
            var packageDebugString = "\n\t" + 
                                     string.Join("\n\t", Packages) + 
                                     "\n";
            return $"MultiStatus Packages: {{{packageDebugString}}}";
        }
    }
}
