/*
 * Keeps three keyed collections (zones or input lines, outputs and partitions) in step with a
 * control panel's monitoring data, for a device screen to bind to. Basic-info messages set the
 * device type and build a device whose counts and support flags decide how later monitor events
 * are read. Each multi-status event first adds or removes items, then writes alarm, tamper, lock,
 * service, malfunction, output and partition states onto the items that remain. A plain status
 * event can refresh outputs alone. Changes to an existing item are reported by index through each
 * collection's DeviceEdited callback, while adds and removes raise every property change.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitor;
using GaltaLio.Domain.Monitor.MonitorEvents;
using GaltaLio.Domain.Monitor.MonitorEvents.MultiStatus.MultiStatusPackages;
using GaltaLio.Domain.Monitor.MonitorEvents.Packages;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Partitions;
using GaltaLio.Factories;
using GaltaLio.Models;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Models;
using MvvmCross;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Stays empty until a basic-info message has set _currentDevice, because monitor events that
    /// arrive before that are dropped.
    /// </summary>
    public class ControlPanelDevicesViewModel : BrabeTia.MvvmApp.ViewModels.BaseViewModel
    {
        /// <summary>
        /// Keyed by the element index reported by the panel; the same byte key indexes the
        /// per-element bit arrays in later status packages.
        /// </summary>
        private SortedObservableCollection<byte, MonitorDeviceItem> _zones;
        private SortedObservableCollection<byte, MonitorOutputItem> _outputs;
        private SortedObservableCollection<byte, MonitorPartitionItem> _partitions;
        /// <summary>
        /// Last non-None type received; a repeat of the same type does not rebuild _currentDevice,
        /// so the collections keep their items.
        /// </summary>
        private DeviceType _currentDeviceType;
        private IDevice _currentDevice;
        /// <summary>
        /// Copied from the device's properties when the device is built; the update methods read it
        /// on almost every branch, so it only has meaning once _currentDevice is non-null.
        /// </summary>
        private DeviceSupportedProperties _support;

        public SortedObservableCollection<byte, MonitorDeviceItem> Zones
        {
            get => _zones;
            private set
            {
                SetProperty(ref _zones, value);
                // AllCollectionsEmpty sums all three collections, so replacing any one of them
                // must refresh it too.
                RaisePropertyChanged(() => AllCollectionsEmpty);
            }
        }

        public SortedObservableCollection<byte, MonitorOutputItem> Outputs
        {
            get => _outputs;
            private set
            {
                SetProperty(ref _outputs, value);
                RaisePropertyChanged(() => AllCollectionsEmpty);
            }
        }

        public SortedObservableCollection<byte, MonitorPartitionItem> Partitions
        {
            get => _partitions;
            private set
            {
                SetProperty(ref _partitions, value);
                RaisePropertyChanged(() => AllCollectionsEmpty);
            }
        }

        /// <summary>
        /// Transmitters label their zones as wired inputs; any other device, and the state before
        /// any device is known, uses the generic heading.
        /// </summary>
        public string InputsHeader => _currentDevice is TransmitterDevice ? Resource.WiredInputs : Resource.DevicesWithZones;

        /// <summary>
        /// Only an explicit false selects the wired heading; true, or a null device before basic
        /// info arrives, makes the comparison false and gives the plain Outputs heading.
        /// </summary>
        public string OutputsHeader => _currentDevice?.Properties.Support.WirelessSirenWithoutZones == false ? Resource.WiredOutputs : Resource.Outputs;

        /// <summary>
        /// True only when nothing at all is shown, e.g. 0 partitions + 0 outputs + 0 zones.
        /// </summary>
        public bool AllCollectionsEmpty => Partitions.Count + Outputs.Count + Zones.Count == 0;

        public ControlPanelDevicesViewModel()
        {
            Zones = new SortedObservableCollection<byte, MonitorDeviceItem>();
            Partitions = new SortedObservableCollection<byte, MonitorPartitionItem>();
            Outputs = new SortedObservableCollection<byte, MonitorOutputItem>();

            // Any add, remove or clear in any collection re-raises every property, so headers and
            // AllCollectionsEmpty follow membership changes without separate calls.
            Zones.CollectionChanged += (s,e) => RaiseAllPropertiesChanged();
            Partitions.CollectionChanged += (s, e) => RaiseAllPropertiesChanged();
            Outputs.CollectionChanged += (s, e) => RaiseAllPropertiesChanged();


            // Monitor events are handled on the main thread because they change collections bound
            // to the view. The strong reference keeps the handler alive while the token is held.
            _subscriptionTokens.Add(_messenger.SubscribeOnMainThread<ReceivedMonitorEventMessage>(Update, MvxReference.Strong));
            // This handler only swaps fields and does not touch the bound collections, so it is
            // not marshalled to the main thread.
            _subscriptionTokens.Add(_messenger.Subscribe<ReceivedDeviceBasicInfoMessage>(ReceivedDeviceBasicInfo, MvxReference.Strong));
        }

        private void ReceivedDeviceBasicInfo(ReceivedDeviceBasicInfoMessage message)
        {
            // A None type, or the type already in use, is ignored, so the device and _support are
            // replaced only when the panel type actually changes.
            if (_currentDeviceType != message.Type && message.Type != DeviceType.None)
            {
                _currentDeviceType = message.Type;
                // The new device supplies the Counts and Properties.Support that the update
                // methods read; it holds no live state.
                _currentDevice = DeviceFactory.GetBlankDevice(_currentDeviceType, false);
                // If the factory returns null, _currentDevice is null and Update ignores all
                // events until another type arrives.
                if (_currentDevice != null)
                {
                    _support = _currentDevice.Properties.Support;
                }
            }
        }

        private void Update(ReceivedMonitorEventMessage message)
        {
            // Until basic info has named the device there are no counts or support flags to
            // read the event with.
            if (_currentDevice == null)
            {
                return;
            }
            var monitorEvent = message.MonitorEvent;
            // Multi-status events are handled in two passes. Membership is settled first, so the
            // status pass writes only onto the final set of items.
            if (monitorEvent is MultiStatusMonitorEvent monitorEventMultiStatus)
            {
                UpdateUsedElements(monitorEventMultiStatus);
                UpdateElementsStatus(monitorEventMultiStatus);
                RaisePropertyChanged(() => AllCollectionsEmpty);
            }
            else if (monitorEvent is StatusMonitorEvent statusMonitorEvent)
            {
                // On panels with this flag, output on/off comes from plain status events.
                // Otherwise plain status events are ignored here, and outputs take their state
                // from the multi-status alarms package.
                if (_support.OutputStatusFromStatusEvent)
                {
                    UpdateOutputsStatus(statusMonitorEvent);
                }
            }
        }

        /// <summary>
        /// _currentDeviceType is kept, so a later basic-info message of the same type will not
        /// rebuild the device. The next multi-status event fills the collections again.
        /// </summary>
        public void Clear()
        {
            Zones.Clear();
            Outputs.Clear();
            Partitions.Clear();
        }

        private void UpdateUsedElements(MultiStatusMonitorEvent monitorEventMultiStatus)
        {
            // Runs first so every zone package carries the current support flags before
            // UpdateUsedZonesAndLines hands those packages to zone items.
            UpdateDevice(monitorEventMultiStatus.Packages);
            UpdateUsedZonesAndLines(monitorEventMultiStatus.Packages);
            UpdateUsedOutputs(monitorEventMultiStatus.Packages);
            UpdateUsedPartitions(monitorEventMultiStatus.Packages);
        }

        private void UpdateElementsStatus(MultiStatusMonitorEvent monitorEventMultiStatus)
        {
            UpdateZonesStatus(monitorEventMultiStatus);
            UpdateZonesAdditionalStatus(monitorEventMultiStatus);
            // Mirrors the check in Update, so each output's state comes from one kind of event
            // only.
            if (!_support.OutputStatusFromStatusEvent)
            {
                UpdateOutputsStatus(monitorEventMultiStatus);
            }
            UpdatePartitionsStatus(monitorEventMultiStatus);
        }

        private void UpdatePartitionsStatus(MultiStatusMonitorEvent monitorEventMultiStatus)
        {
            // If the event has no partition package, null is passed on, and UpdatePartitionStatus
            // then changes nothing.
            var partitionStatusPackage = monitorEventMultiStatus.Packages.FirstOrDefault(p => p is PartitionStatusMultiStatusPackage) as PartitionStatusMultiStatusPackage;
            UpdatePartitionStatus(partitionStatusPackage);
        }

        private void UpdateOutputsStatus(StatusMonitorEvent statusMonitorEvent)
        {
            // Only indices already in Outputs are queried; the status event is asked about each
            // output key in turn.
            foreach (var key in Outputs.Keys)
            {
                var output = Outputs[key];
                var oldBasicInfo = GetOutputBasicInfo(output);
                output.State = statusMonitorEvent.IsOutputOn(key) ? OutputState.On : OutputState.Off;
                // DeviceEdited fires only when the output's on/off state actually changed.
                CheckIfOutputBasicInfoWasChanged(output, key, oldBasicInfo);
            }
        }

        private void UpdateOutputsStatus(MultiStatusMonitorEvent monitorEventMultiStatus)
        {
            // A set alarm bit for an output index maps to On and a clear bit to Off.
            var outputStatusPackage = monitorEventMultiStatus.Packages.FirstOrDefault(p => p is OutputAlarmsMultiStatusPackage) as OutputAlarmsMultiStatusPackage;
            UpdateOutputStatus(outputStatusPackage);
        }

        private void UpdateZonesAdditionalStatus(MultiStatusMonitorEvent monitorEventMultiStatus)
        {
            var service = monitorEventMultiStatus.Packages.FirstOrDefault(p => p is ServiceMultiStatusPackage) as ServiceMultiStatusPackage;
            var malfunction = monitorEventMultiStatus.Packages.FirstOrDefault(p => p is MalfunctionMultiStatusPackage) as MalfunctionMultiStatusPackage;
            // Both packages must be present. If either one is missing, no extra state is touched,
            // not even the one that did arrive.
            if (service != null && malfunction != null)
            {
                foreach (var index in Zones.Keys)
                {
                    // Each array is bounds-checked on its own, so a shorter array leaves the
                    // higher zones' extra state as it was. These changes are not reported through
                    // DeviceEdited.
                    if (index < malfunction.DevicesMalfunction.Length)
                    {
                        Zones[index].SetAdditionalState(MonitorDeviceExtraState.Malfunction, malfunction.DevicesMalfunction[index]);
                    }
                    if(index < service.DevicesService.Length)
                    {
                        Zones[index].SetAdditionalState(MonitorDeviceExtraState.Service, service.DevicesService[index]);
                    }
                }
            }
        }

        private void UpdateZonesStatus(MultiStatusMonitorEvent monitorEventMultiStatus)
        {
            var alarms = monitorEventMultiStatus.Packages.FirstOrDefault(p => p is AlarmsMultiStatusPackage) as AlarmsMultiStatusPackage;
            var tampers = monitorEventMultiStatus.Packages.FirstOrDefault(p => p is TamperMultiStatusPackage) as TamperMultiStatusPackage;
            var locks = monitorEventMultiStatus.Packages.FirstOrDefault(p => p is LockMultiStatusPackage) as LockMultiStatusPackage;
            // The three arrays are combined into one state per zone, so a missing package skips
            // every zone for this event.
            if (alarms != null && tampers != null && locks != null)
            {
                foreach (var key in Zones.Keys)
                {
                    var devicesItem = Zones[key];
                    // Snapshot taken before the change so the displayed fields can be compared
                    // afterwards.
                    var oldBasicInfo = GetZoneBasicInfo(devicesItem);
                    // A zone past the shortest of the three arrays keeps its previous state. With
                    // 16 alarm bits and 8 lock bits, only zones 0–7 are refreshed.
                    if (key < alarms.DevicesAlarmed.Length && key < tampers.DevicesTampered.Length && key < locks.DevicesLocked.Length)
                    {
                        devicesItem.GetStateFromPackages(alarms.DevicesAlarmed[key], tampers.DevicesTampered[key], locks.DevicesLocked[key]);
                        CheckIfZoneBasicInfoWasChanged(devicesItem, key, oldBasicInfo);
                    }
                }
            }

        }

        private void UpdateDevice(ICollection<MultiStatusPackage> packages)
        {
            // Every zone package in the event gets the device's support flags before any zone item
            // receives it.
            foreach (var zoneStatusPackage in packages.OfType<ZoneStatusMultiStatusPackage>())
            {
                zoneStatusPackage.Support = _currentDevice.Properties.Support;
            }
        }

        private void UpdateUsedZonesAndLines(ICollection<MultiStatusPackage> packages)
        {
            // Branches are tried in this order: packed zone packages, fixed transmitter inputs,
            // bidirectional lines, then zone packages that carry their own numbers.
            if (_currentDevice != null && _support.ControlPanelMultiStatusZoneStatusPacked)
            {
                byte number = 0;
                foreach (var zoneStatusPackage in packages.OfType<ZoneStatusMultiStatusPackage>())
                {
                    // Numbers come from the position among zone packages and overwrite ZoneNumber,
                    // so the third zone package becomes zone 2.
                    zoneStatusPackage.ZoneNumber = number++;
                    UpdateZoneMultiStatus(zoneStatusPackage);
                }
            }
            else if (_currentDevice is TransmitterDevice transmitterDevice && !_support.BidirectionalIO)
            {
                // The list is rebuilt only when its size differs from the wired input count, so an
                // unchanged transmitter keeps its items and their states. For example, 5 wired
                // inputs with a tamper input give keys 0–3, shown as 1–4, plus key 4 for the
                // tamper. That is 5 items, which matches on the next event.
                if (Zones.Count != transmitterDevice.Counts.WiredInputs)
                {
                    bool hasTamper = transmitterDevice.Properties.Support.TamperInput;
                    int zonesCount = transmitterDevice.Counts.WiredInputs - (hasTamper ? 1 : 0);
                    Zones.Clear();
                    for (byte i = 0; i < zonesCount; i++)
                    {
                        var device = Mvx.IoCProvider.IoCConstruct<MonitorDeviceItem>();
                        device.Id = i;
                        device.DisplayedNumber = $"{i + 1}";
                        Zones.Add(i, device);
                    }
                    if (hasTamper)
                    {
                        var device = Mvx.IoCProvider.IoCConstruct<MonitorDeviceItem>();
                        device.Id = (byte)zonesCount;
                        // The tamper input is shown with a TMP label and its own icon instead of a
                        // number.
                        device.DisplayedNumber = "TMP";
                        device.IconResourceName = "Tmp";
                        Zones.Add((byte)zonesCount, device);
                    }
                }
            }
            else if (_support.BidirectionalIO)
            {
                // Without both the used-outputs and the used-lines package, zone membership is
                // left unchanged for this event.
                var outputs = packages.FirstOrDefault(p => p is UsedOutputsMultiStatusPackage) as UsedOutputsMultiStatusPackage;
                if (outputs != null)
                {
                    var lines = packages.FirstOrDefault(p => p is UsedLinesMultiStatusPackage) as UsedLinesMultiStatusPackage;
                    if (lines != null)
                    {
                        for (byte i = 0; i < lines.Lines.Length; i++)
                        {
                            var line = lines.Lines[i];
                            // A line is a zone only if it is used and not marked as a used output;
                            // indices past the outputs array count as non-outputs. For example,
                            // lines[3] and outputs[3] both set removes zone 3.
                            if (line && (i >= outputs.Outputs.Length || !outputs.Outputs[i]))
                            {
                                if (!Zones.ContainsKey(i))
                                {
                                    var device = Mvx.IoCProvider.IoCConstruct<MonitorDeviceItem>();
                                    device.Id = i;
                                    device.DisplayedNumber = $"{i + 1}";
                                    Zones.Add(i, device);
                                }
                            }
                            else
                            {
                                // Unused lines, and lines working as outputs, drop any zone held
                                // at that index.
                                Zones.Remove(i);
                            }
                        }
                        return;
                    }
                }
            }
            else
            {
                // Here each package's own ZoneNumber decides which zone it updates.
                foreach (var zoneStatusPackage in packages.Where(p => p is ZoneStatusMultiStatusPackage).Select(p => p as ZoneStatusMultiStatusPackage))
                {
                    UpdateZoneMultiStatus(zoneStatusPackage);
                }
            }
        }

        private void UpdatePartitionStatus(PartitionStatusMultiStatusPackage partitionStatusPackage)
        {
            if (partitionStatusPackage != null)
            {
                foreach (var key in Partitions.Keys)
                {
                    var partition = Partitions[key];
                    var oldBasicInfo = GetPartitionBasicInfo(partition);
                    // Partitions beyond the package's array keep their last state.
                    if (key < partitionStatusPackage.Partitions.Count())
                    {
                        Partitions[key].State = partitionStatusPackage.Partitions[key];
                        CheckIfPartitionBasicInfoWasChanged(partition, oldBasicInfo);
                    }
                }
            }
        }

        private void UpdateOutputStatus(OutputAlarmsMultiStatusPackage outputAlarmStatusPackage)
        {
            if (outputAlarmStatusPackage != null)
            {
                foreach (var key in Outputs.Keys)
                {
                    var output = Outputs[key];
                    var oldBasicInfo = GetOutputBasicInfo(output);
                    // Outputs past the end of the alarm array keep their previous state and fire
                    // no edit.
                    if (key < outputAlarmStatusPackage.OutputsAlarmed.Count())
                    {
                        output.State = outputAlarmStatusPackage.OutputsAlarmed[key] ? OutputState.On : OutputState.Off;
                        CheckIfOutputBasicInfoWasChanged(output, key, oldBasicInfo);
                    }
                }
                // A zone linked to an output is shown as Violation when that output's alarm bit is
                // set. OutputNumber is 1-based, so output 3 reads bit 2. A clear bit leaves the
                // zone's state unchanged rather than resetting it.
                foreach (var zoneKey in Zones.Keys)
                {
                    var zone = Zones[zoneKey];
                    if (zone.DisplayOutputNumber)
                    {
                        zone.State = outputAlarmStatusPackage.OutputsAlarmed[zone.OutputNumber - 1] ? MonitorDeviceState.Violation : zone.State;

                    }
                }

            }
        }

        private void UpdateUsedPartitions(ICollection<MultiStatusPackage> packages)
        {
            // With a used-partitions list, membership follows its bits: a set bit adds a missing
            // item, and a clear bit removes the item at that index.
            if (_support.UsingUsedPartitionsInMultiStatus)
            {
                if (packages.FirstOrDefault(p => p is UsedPartitionsMultiStatusPackage) is UsedPartitionsMultiStatusPackage usedPartitionsPackage)
                {
                    for (byte i = 0; i < usedPartitionsPackage.Partitions.Length; i++)
                    {
                        if (usedPartitionsPackage.Partitions[i])
                        {
                            if (!Partitions.ContainsKey(i))
                            {
                                var partition = Mvx.IoCProvider.IoCConstruct<MonitorPartitionItem>();
                                partition.Id = i;
                                Partitions.Add(i, partition);
                            }
                        }
                        else
                        {
                            Partitions.Remove(i);
                        }
                    }
                    return;
                }
            }
            else
            {
                // Without that list, every index below the device's partition count is shown, and
                // items are only added here, never removed.
                for (byte i = 0; i < _currentDevice.Counts.Partitions; i++)
                {
                    if (!Partitions.ContainsKey(i))
                    {
                        var partition = Mvx.IoCProvider.IoCConstruct<MonitorPartitionItem>();
                        partition.Id = i;
                        Partitions.Add(i, partition);
                    }
                }
            }
        }

        private void UpdateUsedOutputs(ICollection<MultiStatusPackage> packages)
        {
            // Same rule as for partitions: with a used-outputs list, set bits add and clear bits
            // remove.
            if (_support.UsingUsedOutputsInMultiStatus)
            {
                if (packages.FirstOrDefault(p => p is UsedOutputsMultiStatusPackage) is UsedOutputsMultiStatusPackage usedOutputsPackage)
                {
                    for (byte i = 0; i < usedOutputsPackage.Outputs.Length; i++)
                    {
                        if (usedOutputsPackage.Outputs[i])
                        {
                            if (!Outputs.ContainsKey(i))
                            {
                                var output = Mvx.IoCProvider.IoCConstruct<MonitorOutputItem>();
                                output.Id = i;
                                Outputs.Add(i, output);
                            }
                        }
                        else
                        {
                            Outputs.Remove(i);
                        }
                    }
                    return; 
                }
            }
            else
            {
                // Wireless outputs are counted only when the device's wireless sirens have no
                // zones. For example, 4 wired and 2 wireless outputs give keys 0–5, or 0–3 without
                // the flag.
                var outputsCount = _currentDevice.Counts.WiredOutputs + (_support.WirelessSirenWithoutZones ? _currentDevice.Counts.WirelessOutputs : 0);
                for (byte i = 0; i < outputsCount; i++)
                {
                    if (!Outputs.ContainsKey(i))
                    {
                        var output = Mvx.IoCProvider.IoCConstruct<MonitorOutputItem>();
                        output.Id = i;
                        Outputs.Add(i, output);
                    }
                }
            }
        }

        private void UpdateZoneMultiStatus(ZoneStatusMultiStatusPackage zoneStatusPackage)
        {
            if (zoneStatusPackage != null)
            {
                var zoneNumber = zoneStatusPackage.ZoneNumber;
                // There are three cases. A new zone that is in use is added. An existing zone that
                // became unused is removed. Otherwise the item takes the new package, and
                // DeviceEdited fires only if its shown fields changed.
                if (!Zones.ContainsKey(zoneNumber))
                {
                    // An unknown or empty zone package creates no item.
                    if (!IsReallyUnusedDevice(zoneStatusPackage))
                    {
                        var device = Mvx.IoCProvider.IoCConstruct<MonitorDeviceItem>();
                        device.Package = zoneStatusPackage;
                        Zones.Add(zoneNumber, device);
                    }
                }
                else if (IsReallyUnusedDevice(zoneStatusPackage))
                {
                    Zones.Remove(zoneNumber);
                }
                else
                {
                    var device = Zones[zoneNumber];
                    var oldBasicInfo = GetZoneBasicInfo(device);
                    device.Package = zoneStatusPackage;
                    CheckIfZoneBasicInfoWasChanged(device, zoneNumber, oldBasicInfo);
                }
                // Raised for every non-null package, even when the zone did not change.
                RaisePropertyChanged(() => Zones);
            }
        }

        private bool IsReallyUnusedDevice(ZoneStatusMultiStatusPackage package)
        {
            // Unknown mode always counts as unused. Unused mode counts as empty only with serial
            // number 0, so an unused-mode zone that still has a serial number stays listed.
            return package.ZoneMode == ZoneStatusZoneMode.Unknown || (package.ZoneMode == ZoneStatusZoneMode.Unused && package.SerialNumber == 0);
        }

        /// <summary>
        /// Holds the fields a zone row displays; comparing them before and after an update decides
        /// whether the row is reported as edited.
        /// </summary>
        private class ZoneBasicInfo
        {
            public MonitorDeviceState State { get; set; }
            public string SignalStrengthText { get; set; }
            public string DisplayedNumber { get; set; }
            public string IconResourceName { get; set; }
        }

        /// <summary>
        /// Partition and output snapshots hold only the state, so for them only a state change
        /// counts as an edit.
        /// </summary>
        private class PartitionBasicInfo
        {
            public PartitionState State { get; set; }
        }

        private class OutputBasicInfo
        {
            public OutputState State { get; set; }
        }

        private ZoneBasicInfo GetZoneBasicInfo(MonitorDeviceItem monitorDeviceItem)
        {
            return new ZoneBasicInfo
            {
                State = monitorDeviceItem.FullState,
                SignalStrengthText = monitorDeviceItem.SignalStrengthText,
                DisplayedNumber = monitorDeviceItem.DisplayedNumber,
                IconResourceName = monitorDeviceItem.IconResourceName
            };
        }

        /// <summary>
        /// index is the zone key; any difference in the four snapshot fields fires DeviceEdited
        /// once.
        /// </summary>
        private void CheckIfZoneBasicInfoWasChanged(MonitorDeviceItem monitorDeviceItem, int index, ZoneBasicInfo old)
        {
            if (monitorDeviceItem.FullState != old.State ||
                monitorDeviceItem.SignalStrengthText != old.SignalStrengthText ||
                monitorDeviceItem.DisplayedNumber != old.DisplayedNumber ||
                monitorDeviceItem.IconResourceName != old.IconResourceName)
            {
                Zones.DeviceEdited?.Invoke(index);
            }
        }

        private OutputBasicInfo GetOutputBasicInfo(MonitorOutputItem monitorOutputItem)
        {
            return new OutputBasicInfo
            {
                State = monitorOutputItem.State
            };
        }

        private void CheckIfOutputBasicInfoWasChanged(MonitorOutputItem monitorOutputItem, int index, OutputBasicInfo old)
        {
            if (monitorOutputItem.State != old.State)
            {
                Outputs.DeviceEdited?.Invoke(index);
            }
        }

        private PartitionBasicInfo GetPartitionBasicInfo(MonitorPartitionItem monitorPartitionItem)
        {
            return new PartitionBasicInfo
            {
                State = monitorPartitionItem.State
            };
        }

        private void CheckIfPartitionBasicInfoWasChanged(MonitorPartitionItem monitorPartitionItem, PartitionBasicInfo old)
        {
            // Unlike zones and outputs, the edited partition is reported by its position in the
            // collection, not by its key.
            var itemId = monitorPartitionItem.Id;
            if (monitorPartitionItem.State != old.State)
            {
                int i = 0;
                bool found = false;
                // Scans Partitions with an int index from 0 up to Count and reports the first
                // position whose item has the same Id. If no item matches, nothing fires.
                while (!found && i < Partitions.Count)
                {
                    if(Partitions[i].Id == itemId)
                    {
                        Partitions.DeviceEdited?.Invoke(i);
                        found = true;
                    }
                    else
                    {
                        i++;
                    }
                }
            }
        }
    }
}
