/*
 * Turns monitoring events from a device into display text by replacing the "{1}" placeholder in
 * the event name with the name of the input, output, partition or wireless device the event refers
 * to. A static table sorts event types into classes, and each class has its own rule for turning
 * the event's VirtualNumber into an element Id. The constructor takes the element collections from
 * the observable device once, and both public methods then search them on each call. When no
 * element is found, the text keeps the raw number, and the display flag tells the caller whether
 * to show the event.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Extensions;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Partitions;
using GaltaLio.Interfaces;
using GaltaLio.Models.MonitoringEvent;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using GaltaLio.DataContext;

namespace VALNOTEC.Config.Two.Core.Utils
{
    public class MonitoringHelper
    {
        /// <summary>
        /// Groups event types by the kind of element their VirtualNumber points to, which picks the
        /// branch of the numbering rule used in GetMonitoringEventControlName.
        /// </summary>
        private enum MonitoringEventClass
        {
            Input,
            WirelessInput,
            Output,
            Partition,
            WirelessSiren,
            Peripheral
        }

        /// <summary>
        /// Event types missing from this table skip every lookup, so their text keeps the raw
        /// number and they are always displayed.
        /// </summary>
        private static readonly Dictionary<MonitoringEventType, MonitoringEventClass> MonitoringEventClassification =
            new Dictionary<MonitoringEventType, MonitoringEventClass>
            {
                //Input
                {MonitoringEventType.Input, MonitoringEventClass.Input},
                {MonitoringEventType.InputUnit, MonitoringEventClass.Input},
                {MonitoringEventType.InputActive, MonitoringEventClass.Input},
                {MonitoringEventType.InputRestore, MonitoringEventClass.Input},
                {MonitoringEventType.TamperActive, MonitoringEventClass.Input},
                {MonitoringEventType.TamperInactive, MonitoringEventClass.Input},
                
                //Wireless input
                {MonitoringEventType.WirelessDetectorOpened, MonitoringEventClass.WirelessInput},
                {MonitoringEventType.WirelessDetectorClosed, MonitoringEventClass.WirelessInput},
                {MonitoringEventType.WirelessDetectorTamperActive, MonitoringEventClass.WirelessInput},
                {MonitoringEventType.WirelessDetectorTamperInactive, MonitoringEventClass.WirelessInput},               
                {MonitoringEventType.HeartbeatLost, MonitoringEventClass.WirelessInput},
                {MonitoringEventType.HeartbeatResumed, MonitoringEventClass.WirelessInput},
                {MonitoringEventType.LowBatteryTransmitter, MonitoringEventClass.WirelessInput},
                {MonitoringEventType.LowBatteryTransmitterNo, MonitoringEventClass.WirelessInput},

                // Output
                {MonitoringEventType.OutputActive, MonitoringEventClass.Output},
                {MonitoringEventType.OutputInactive, MonitoringEventClass.Output},
                {MonitoringEventType.ExitError, MonitoringEventClass.Output},
                {MonitoringEventType.ExitErrorReset, MonitoringEventClass.Output},

                //Partition
                {MonitoringEventType.PartitionNotSet, MonitoringEventClass.Partition},
                {MonitoringEventType.PartitionSet, MonitoringEventClass.Partition},
                {MonitoringEventType.PartitionIncompleteSet, MonitoringEventClass.Partition},
                {MonitoringEventType.DoorNotClosed, MonitoringEventClass.Partition},
                {MonitoringEventType.DoorClosed, MonitoringEventClass.Partition},

                //Wireless siren
                {MonitoringEventType.WirelessSirenTamperDX, MonitoringEventClass.WirelessSiren},
                {MonitoringEventType.WirelessSirenLowBattery, MonitoringEventClass.WirelessSiren},

                //Tamper, battery
                {MonitoringEventType.TamperActivePeripheral, MonitoringEventClass.Peripheral},
                {MonitoringEventType.TamperInactivePeripheral, MonitoringEventClass.Peripheral},
                {MonitoringEventType.BatteryLow, MonitoringEventClass.Peripheral},
                {MonitoringEventType.BatteryBad, MonitoringEventClass.Peripheral},
                {MonitoringEventType.BatteryOk, MonitoringEventClass.Peripheral},
                {MonitoringEventType.BatteryMissing, MonitoringEventClass.Peripheral}
            };

        private readonly IEnumerable<IInput> _deviceInputs;
        private readonly IEnumerable<IOutput> _deviceOutputs;
        /// <summary>
        /// Stays null unless the device is an ICpxObservableDevice, so the output and wireless siren
        /// branches throw on other devices once they reach it.
        /// </summary>
        private readonly IEnumerable<CpxWirelessOutputObservable> _deviceOutputsWireless;

        private readonly IEnumerable<IPartition> _devicePartitions;
        private readonly IObservableDevice _device;

        public MonitoringHelper(IObservableDevice device)
        {
            _device = device;
            // Wired inputs come first, then wireless ones, and both are searched by Id. Concat is
            // deferred, so each lookup enumerates the device's current collections.
            _deviceInputs = device.WiredInputs.Concat(device.WirelessInputs);            
            _deviceOutputs = device.WiredOutputs;
            _devicePartitions = device.Partitions;            
            
            if (device is ICpxObservableDevice cpxDevice)
            {
                _deviceOutputsWireless = cpxDevice.WirelessOutputs.OfType<CpxWirelessOutputObservable>();
            }
        }

        /// <summary>
        /// Reports the IsLocked state of the input behind an event. It applies only to the Input
        /// class, so wireless-detector events and inputs of any other type return false.
        /// </summary>
        public bool GetIsMonitoringEventInputInactive(MonitoringEventModelBase monitoringEvent)
        {
            var eventIndex = monitoringEvent.VirtualNumber;
            var eventEvent = monitoringEvent.DeviceEvent.EventType;
            
            if (MonitoringEventClassification.ContainsKey(eventEvent))
            {
                if (MonitoringEventClassification[eventEvent] == MonitoringEventClass.Input)
                {
                    // VirtualNumber is 1-based while input Ids are 0-based, so event 5 looks up Id
                    // 4.
                    var inputIndex = eventIndex - 1;
                    // SingleOrDefault throws if two inputs share the same Id.
                    var input = _deviceInputs?.SingleOrDefault(e => e.Id == inputIndex);

                    if (input != null)
                    {
                        if(input is WiredInputTransmitterObservable observableWiredTransmitter)
                            return observableWiredTransmitter.IsLocked;

                        if (input is CpxWiredInputObservable observableWiredInput) return observableWiredInput.IsLocked;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Fills the placeholder with a control name, and sets display to false only when a
        /// classified event's element was not found and showIfNotExisting is false.
        /// </summary>
        public string GetMonitoringEventControlName(MonitoringEventModelBase monitoringEvent, bool showIfNotExisting, out bool display)
        {
            var eventIndex = monitoringEvent.VirtualNumber;            
            var controlName = $"{eventIndex}";
            display = true;
            var checkDisplay = true;
            
            if (monitoringEvent.IsGroupEvent)
            {
                // Group events are displayed even when no element is found.
                showIfNotExisting = true;
            }

            var eventType = monitoringEvent.DeviceEvent.EventType;
            if (MonitoringEventClassification.ContainsKey(eventType))
            {
                var monitoringEventClass = MonitoringEventClassification[eventType];
                // A classified event is hidden unless its branch finds an element, or hits a case
                // below that sets checkDisplay again.
                checkDisplay = false;

                switch (monitoringEventClass)
                {
                    case MonitoringEventClass.Input:
                    case MonitoringEventClass.WirelessInput:
                        var inputIndex = eventIndex - 1;
                        var input = _deviceInputs?.SingleOrDefault(e => e.Id == inputIndex);

                        if (input != null)
                        {
                            // A wireless-detector event that resolves to a wired input is left
                            // unnamed and counts as not found.
                            if (input is IWirelessInput || monitoringEventClass == MonitoringEventClass.Input)
                            {
                                // Uses the short display name when the input has one, and
                                // otherwise falls back to ToString.
                                controlName = (input as IDisplayNameShortModel)?.DisplayNameShort ?? input.ToString();
                                checkDisplay = true;
                            }
                        }
                        else 
                        {
                            // Numbers beyond all wired and wireless inputs keep a numeric name.
                            // With 8 wired and 8 wireless inputs, VirtualNumber 17 gives
                            // inputIndex 16, so the name is "16" when TamperInput is supported and
                            // "17" when it is not.
                            if(inputIndex >= _device.Counts.WiredInputs + _device.Counts.WirelessInputs)
                            {
                                controlName = _device.Support.TamperInput ? $"{inputIndex}" : $"{inputIndex + 1}";
                                checkDisplay = true;
                            }                           
                            else if (_device.Support.WirelessSirenWithZones)
                            {
                                // Wireless devices are matched on their device Number here, not on
                                // their Id.
                                var output = _deviceOutputsWireless?.SingleOrDefault(e => e.WirelessDevice.Number == inputIndex);
                                if (output != null)
                                {
                                    controlName = output.DisplayName;
                                    checkDisplay = true;
                                }                                    
                            }
                        }                            
                        break;

                    case MonitoringEventClass.Output:
                        // The first WiredOutputs event numbers map to wired outputs. Higher
                        // numbers are shifted down into the wireless range. With 4 wired outputs,
                        // event 6 gives wirelessOutputIndex 2 and then Id 1.
                        if (eventIndex > 0 && eventIndex <= _device.Counts.WiredOutputs)
                        {
                            var outputIndex = eventIndex - 1;
                            var output = _deviceOutputs.SingleOrDefault(e => e.Id == outputIndex);

                            if (output != null)
                            {
                                controlName = (output as IDisplayNameShortModel)?.DisplayNameShort ?? output.ToString();
                                checkDisplay = true;
                            }
                        }                    
                        else
                        {
                            var wirelessOutputIndex = eventIndex - _device.Counts.WiredOutputs;
                            if (wirelessOutputIndex > 0 && wirelessOutputIndex <= _device.Counts.WirelessOutputs)
                            {
                                var outputIndex = wirelessOutputIndex - 1;
                                var output = _deviceOutputsWireless.SingleOrDefault(e => e.Id == outputIndex);

                                if (output != null)
                                {
                                    controlName = output.DisplayNameWithNumber;                                    
                                    checkDisplay = true;
                                }
                            }
                        }
                        break;

                    case MonitoringEventClass.Partition:
                        // Partition Ids are compared with VirtualNumber directly, with no 1-based
                        // shift as for inputs and outputs.
                        var partition = _devicePartitions.SingleOrDefault(e => e.Id == eventIndex);

                        if (partition != null)
                        {
                            controlName = partition.DisplayNameFull;
                            checkDisplay = true;
                        }
                        break;

                    case MonitoringEventClass.WirelessSiren:
                        // Siren events use a 0-based number, so the valid range is 0 up to
                        // WirelessOutputs minus 1.
                        if (eventIndex >= 0 && eventIndex < _device.Counts.WirelessOutputs)
                        {
                            var outputIndex = eventIndex;
                            var output = _deviceOutputsWireless.SingleOrDefault(e => e.Id == outputIndex);

                            if (output != null)
                            {
                                controlName = output.DisplayNameWithNumber;                                
                                checkDisplay = true;
                            }
                        }
                        break;

                    case MonitoringEventClass.Peripheral:
                        // Numbers up to WiredKeypads give a negative index and stay numeric but
                        // visible. With 2 wired keypads, event 4 gives peripheralIndex 1, which is
                        // looked up by Id in the wireless output list.
                        var peripheralIndex = eventIndex - _device.Counts.WiredKeypads - 1;

                        if (peripheralIndex >= 0)
                        {
                            var wirelessKeypad = _deviceOutputsWireless?.SingleOrDefault(e => e.Id == peripheralIndex);

                            if (wirelessKeypad != null)
                            {
                                controlName = wirelessKeypad.DisplayName;                                
                                checkDisplay = true;
                            }
                        }
                        else
                        {
                            checkDisplay = true;
                        }
                        break;
                }
            }

            display = checkDisplay || showIfNotExisting;

            // Only the "{1}" placeholder is replaced. A name without it is returned unchanged.
            return monitoringEvent.Name.Replace("{1}", controlName);           
        }
    }
}
