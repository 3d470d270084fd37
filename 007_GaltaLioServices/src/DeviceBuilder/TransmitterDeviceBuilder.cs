/*
 * Turns a transmitter's configuration into a device model by reading typed parameters through
 * IMemoryMapService and filling in a blank ITransmitterDevice handed to the constructor. AddConfig
 * is the entry point. It stores the config, then builds monitoring events, partitions, wired
 * inputs, wired outputs and the selected communication channels. Last, it builds connection
 * channel profiles when the device supports them. The profile step reads the channel list that the
 * channel step has just filled, so that order must hold. Build returns the same device object,
 * filled in place, and the device's Support flags and Counts decide what is read and how lines are
 * numbered.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Core.Factories;
using GaltaLio.Domain.ConnectionChannel;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter.DtaParams;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.Monitoring.MonitoringEvent.Transmitter;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Partitions;
using GaltaLio.Domain.Profile;
using GaltaLio.Factories;
using GaltaLio.Utils;
using NLog;

namespace GaltaLio.Services.DeviceBuilder
{
    public class TransmitterDeviceBuilder
    {
        protected Logger _logger;
        /// <summary>
        /// The blank device from the constructor; every Add step writes straight into it and Build
        /// returns it as is.
        /// </summary>
        private ITransmitterDevice _device;
        private readonly IMemoryMapService _memoryMapService;

        /// <summary>
        /// The device passed in must already carry Properties.Support and Counts, because every
        /// build step reads them to decide what to load and how many lines to create.
        /// </summary>
        public TransmitterDeviceBuilder(IMemoryMapService memoryMapService, ITransmitterDevice blankDevice)
        {
            _memoryMapService = memoryMapService;
            _device = blankDevice;
        }

        /// <summary>
        /// Does no work of its own; before AddConfig it returns the blank device unchanged.
        /// </summary>
        public IDevice Build()
        {
            return _device;
        }

        /// <summary>
        /// Partitions, wired inputs, wired outputs and channel types are added to the device's
        /// collections without clearing them first, so a second call on the same builder appends a
        /// second set; monitoring events, SMS test messages and profiles are replaced instead.
        /// </summary>
        public TransmitterDeviceBuilder AddConfig(Config config)
        {
            _device.Config = config;

            AddMonitoringEvents(config);

            AddPartitions(config);

            AddWiredInput(config);

            AddWiredOutput(config);

            // Must run before AddConnectionChannelProfiles, which looks up the SMS and cellular
            // channels added here.
            SetSelectedChannels(config, _device.Properties.Support);

            if (_device.Properties.Support.ConnectionChannelProfiles)
            {
                AddConnectionChannelProfiles(config);
            }

            return this;
        }

        /// <summary>
        /// Adds at most one channel of each supported kind, in the order cellular, SMS, Wi-Fi,
        /// Ethernet; a kind the device does not support is not read at all.
        /// </summary>
        private void SetSelectedChannels(Config config, DeviceSupportedProperties support)
        {
            // Fixed priorities used only when the device lacks ChannelPriorities, so each kind
            // then gets a constant rank from 1 to 4.
            byte cellularPriorityDefault = 1;
            byte smsPriorityDefault = 2;
            byte wifiPriorityDefault = 3;
            byte ethernetPriorityDefault = 4;

            if (support.CellularNetwork)
            {
                var primaryAddrPrefix = _memoryMapService.GetParam<TransmitterCellularNetworkPrimaryServerAddress>(config).Value;
                var primaryPortPrefix = _memoryMapService.GetParam<TransmitterCellularNetworkPrimaryServerPortNumber>(config).Value;

                bool isSelected;
                byte priority;
                // With stored priorities, 0 means off and any other value both selects the channel
                // and becomes its Priority; without them, both primary address and port must be
                // non-empty, so an address with an empty port leaves the channel out.
                if (support.ChannelPriorities)
                {
                    priority = _memoryMapService.GetParam<TransmitterCellularNetworkPriority>(config).Value;
                    isSelected = priority > 0;
                }
                else
                {
                    priority = cellularPriorityDefault;
                    isSelected = !string.IsNullOrEmpty(primaryAddrPrefix) && !string.IsNullOrEmpty(primaryPortPrefix);
                }

                if (isSelected)
                {
                    // Backup settings are read only for a selected channel; the backup counts as
                    // active only when its address is non-empty, while its port is copied either
                    // way.
                    var backupAddrPrefix = _memoryMapService.GetParam<TransmitterGprsServerBackupAddress>(config).Value;

                    // The primary server is marked active unconditionally, since reaching this
                    // point already means the channel is in use.
                    _device.ChannelTypes.Add(new CellularNetworkChannel
                    {
                        Priority = priority,
                        PrimaryServer = new ServerBaseInfo
                        {
                            IsActive = true,
                            Address = primaryAddrPrefix,
                            Port = primaryPortPrefix
                        },
                        BackupServer = new ServerBaseInfo
                        {
                            IsActive = !string.IsNullOrEmpty(backupAddrPrefix),
                            Address = backupAddrPrefix,
                            Port = _memoryMapService.GetParam<TransmitterGprsServerBackupPortNumber>(config).Value
                        }
                    });
                }
            }

            // SMS is selected by its primary phone number alone when there are no stored
            // priorities; the backup number is copied as read and carries no active flag.
            if (support.SmsMode)
            {
                var primaryPhoneNumber = _memoryMapService.GetParam<TransmitterPrimaryServerPhoneNumber>(config).Value;

                bool isSelected;
                byte priority;
                if (support.ChannelPriorities)
                {
                    priority = _memoryMapService.GetParam<TransmitterSmsPriority>(config).Value;
                    isSelected = priority > 0;
                }
                else
                {
                    priority = smsPriorityDefault;
                    isSelected = !string.IsNullOrEmpty(primaryPhoneNumber);
                }

                if (isSelected)
                {
                    var backPhoneNumber = _memoryMapService.GetParam<TransmitterBackupServerPhoneNumber>(config).Value;

                    _device.ChannelTypes.Add(new SmsModeChannel
                    {
                        Priority = priority,
                        PrimaryServer = new SmsModeServerBaseInfo
                        {
                            PhoneNumber = primaryPhoneNumber
                        },
                        BackupServer = new SmsModeServerBaseInfo
                        {
                            PhoneNumber = backPhoneNumber
                        }
                    });
                }
            }

            // Same rules as the cellular block, with Wi-Fi parameters and default priority 3.
            if (support.Wifi)
            {
                var primaryAddrPrefix = _memoryMapService.GetParam<TransmitterWiFiNetworkPrimaryServerAddress>(config).Value;
                var primaryPortPrefix = _memoryMapService.GetParam<TransmitterWifiNetworkPrimaryServerPortNumber>(config).Value;

                bool isSelected;
                byte priority;
                if (support.ChannelPriorities)
                {
                    priority = _memoryMapService.GetParam<TransmitterWifiNetworkPriority>(config).Value;
                    isSelected = priority > 0;
                }
                else
                {
                    priority = wifiPriorityDefault;
                    isSelected = !string.IsNullOrEmpty(primaryAddrPrefix) && !string.IsNullOrEmpty(primaryPortPrefix);
                }

                if (isSelected)
                {
                    var backupAddrPrefix = _memoryMapService.GetParam<TransmitterWiFiNetworkBackupServerAddress>(config).Value;

                    _device.ChannelTypes.Add(new WifiChannel
                    {
                        Priority = priority,
                        PrimaryServer = new ServerBaseInfo
                        {
                            IsActive = true,
                            Address = primaryAddrPrefix,
                            Port = primaryPortPrefix
                        },
                        BackupServer = new ServerBaseInfo
                        {
                            IsActive = !string.IsNullOrEmpty(backupAddrPrefix),
                            Address = backupAddrPrefix,
                            Port = _memoryMapService.GetParam<TransmitterWifiNetworkBackupServerPortNumber>(config).Value
                        }
                    });
                }
            }

            // Same rules again for Ethernet, with default priority 4.
            if (support.Ethernet)
            {
                var primaryAddrPrefix = _memoryMapService.GetParam<TransmitterEthernetPrimaryServerAddress>(config).Value;
                var primaryPortPrefix = _memoryMapService.GetParam<TransmitterEthernetPrimaryServerPortNumber>(config).Value;

                bool isSelected;
                byte priority;
                if (support.ChannelPriorities)
                {
                    priority = _memoryMapService.GetParam<TransmitterEthernetPriority>(config).Value;
                    isSelected = priority > 0;
                }
                else
                {
                    priority = ethernetPriorityDefault;
                    isSelected = !string.IsNullOrEmpty(primaryAddrPrefix) && !string.IsNullOrEmpty(primaryPortPrefix);
                }

                if (isSelected)
                {
                    var backupAddrPrefix = _memoryMapService.GetParam<TransmitterEthernetBackupServerAddress>(config).Value;

                    _device.ChannelTypes.Add(new EthernetChannel
                    {
                        Priority = priority,
                        PrimaryServer = new ServerBaseInfo
                        {
                            IsActive = true,
                            Address = primaryAddrPrefix,
                            Port = primaryPortPrefix
                        },
                        BackupServer = new ServerBaseInfo
                        {
                            IsActive = !string.IsNullOrEmpty(backupAddrPrefix),
                            Address = backupAddrPrefix,
                            Port = _memoryMapService.GetParam<TransmitterEthernetBackupServerPortNumber>(config).Value
                        }
                    });
                }
            }
        }

        /// <summary>
        /// Builds the monitoring event list by position: entry i of each per-event parameter
        /// belongs to event i of the event list, and the phone numbers, status messages and SMS
        /// test messages are copied whole.
        /// </summary>
        private void AddMonitoringEvents(Config config)
        {
            var eventList = _memoryMapService.GetDtaParam<TransmitterEventList>(config, false);
            var statusMessages = _memoryMapService.GetDtaParam<TransmitterEventMessages>(config, false);
            var statusMessageNumbersList = _memoryMapService.GetDtaParam<TransmitterEventStatus>(config, false);
            var monitoringEventsNotificationList = _memoryMapService.GetDtaParam<TransmitterEventSmsNotificationsDtaParam>(config, false);
            var eventMonitoring = _memoryMapService.GetDtaParam<TransmitterEventMonitoring>(config, false);
            var phoneNumbers = _memoryMapService.GetDtaParam<TransmitterEventPhoneNumbers>(config, false);
            var smsTestMessages = _memoryMapService.GetDtaParam<TransmitterSmsTestMessageDtaParam>(config, false);
            // Left null when the device has no SIA DC-09 support, which makes the per-event
            // description below get skipped.
            TransmitterDescriptionOfEventsDtaParam siaDc09DescriptionOnEvent = null;
            if (_device.Properties.Support.SiaIpDc09)
            {
                siaDc09DescriptionOnEvent = _memoryMapService.GetDtaParam<TransmitterDescriptionOfEventsDtaParam>(config, false);
            }

            var transmitterMonitoringEvents = new TransmitterMonitoringEvents();
            // Cleared first so only the memory map's numbers remain, whatever the new object
            // starts with.
            transmitterMonitoringEvents.PhoneNumbers.Clear();
            foreach (var item in phoneNumbers.Messages)
            {
                transmitterMonitoringEvents.PhoneNumbers.Add(item);
            }
            foreach (var item in statusMessages.Messages)
            {
                transmitterMonitoringEvents.Messages.Add(item);
            }

            // The event list sets how many events are built; the other per-event parameters are
            // matched to it by the same index.
            for (var i = 0; i < eventList.Events.Count; i++)
            {
                var transmitterEventsInfo = eventList.Events.ElementAt(i);
                // Read without a length check, so the monitoring table must hold at least as many
                // entries as the event list.
                var TransmitterEventMonitoringEvent = eventMonitoring.MonitoringEvents[i];

                var newEvent = new TransmitterMonitoringEvent
                {
                    EventType = transmitterEventsInfo.EventType,
                    Number = transmitterEventsInfo.EventNumber,
                    IsEthernetMonitoring = TransmitterEventMonitoringEvent.IsEthernet,
                    IsSmsMonitoring = TransmitterEventMonitoringEvent.IsSms,
                    IsCellularNetworkMonitoring = TransmitterEventMonitoringEvent.IsCellularNetwork,
                    IsSkipInitialStateInMonitoring = TransmitterEventMonitoringEvent.IsSkipInitialState
                };

                // These three lists may be shorter than the event list; with 10 events and 8
                // status numbers, events 8 and 9 keep their default StatusMessageIndex.
                if (statusMessageNumbersList.MessageNumbers.Count > i)
                {
                    newEvent.StatusMessageIndex = statusMessageNumbersList.MessageNumbers[i];
                }

                if (monitoringEventsNotificationList.Notifications.Count > i)
                {
                    newEvent.SmsNotifications = monitoringEventsNotificationList.Notifications[i].Notifications;
                }

                // When the description parameter is null the lifted comparison is false, so no
                // description is set.
                if (siaDc09DescriptionOnEvent?.Messages.Count > i)
                {
                    newEvent.SiaDc09DescriptionOnEvent = siaDc09DescriptionOnEvent.Messages[i];
                }

                transmitterMonitoringEvents.Events.Add(newEvent);
            }
            // The device's SMS test messages are replaced, not appended, on each run.
            _device.SmsTestMessages.Clear();
            foreach (var item in smsTestMessages.Messages)
            {
                _device.SmsTestMessages.Add(item);
            }

            _device.MonitoringEvents = transmitterMonitoringEvents;
        }

        /// <summary>
        /// Creates one partition per Counts.Partitions, taking its exit delay, entry delay and
        /// arming input from slot i of the matching parameters.
        /// </summary>
        private void AddPartitions(Config config)
        {
            var enableParam = _memoryMapService.GetDtaParam<TransmitterPartitionOptions>(config, false);
            var armingInputs = _memoryMapService.GetDtaParam<TransmitterPartitionsLogicParam>(config, false);
            var exitDelay = _memoryMapService.GetDtaParam<TransmitterPartitionArmingDelayExit>(config, false);
            var entryDelay = _memoryMapService.GetDtaParam<TransmitterPartitionArmingDelayEntry>(config, false);
            for (short i = 0; i < _device.Counts.Partitions; i++)
            {
                TransmitterPartition newPartition = PartitionFactory.GetTransmitterPartition(i);
                // Each of the three parameters is indexed by partition number without a length
                // check, so each needs at least Counts.Partitions entries.
                newPartition.TimeForExit = (short)exitDelay.Values[i].TenMilisecondsToSeconds();
                newPartition.TimeForEntry = (short)entryDelay.Values[i].TenMilisecondsToSeconds();
                newPartition.ArmingInputNumber = armingInputs.Partitions[i].ArmingInputNumber;
                _device.Partitions.Add(newPartition);
            }
        }

        /// <summary>
        /// Creates wired input lines; parameter slot i and the line id factoryId differ, because
        /// with a tamper input the tamper sits in slot 0 but is given the last line id.
        /// </summary>
        private void AddWiredInput(Config config)
        {
            var inputMode = _memoryMapService.GetParam<TransmitterNOInput>(config);
            var eol = _memoryMapService.GetParam<TransmitterEOLInput>(config);
            var deol = _memoryMapService.GetParam<TransmitterDEOLInput>(config);
            var delay = _memoryMapService.GetParam<TransmitterInputDelayed>(config);
            var lockInput = _memoryMapService.GetParam<TransmitterInputLock>(config);
            var partitionInput = _memoryMapService.GetDtaParam<TransmitterPartitionInputs>(config, false);
            var sensitivity = _memoryMapService.GetDtaParam<TransmitterInputsSensitivity>(config, false);
            var interlockingDurations = _memoryMapService.GetDtaParam<TransmitterWiredInputInterlockingPeriod>(config, false);
            var interlockingViolations = _memoryMapService.GetDtaParam<TransmitterWiredInputInterlockingViolations>(config, false);
            var isConfigured = _memoryMapService.GetParam<TransmitterLineIsConfigured>(config);
            var isOutput = _memoryMapService.GetParam<TransmitterLineIsOutput>(config);

            // The loop runs over Counts.WiredInputs slots starting at index: with 4 inputs and a
            // tamper it reads slots 0 to 3, without one slots 1 to 4.
            var index = (short)(_device.Properties.Support.TamperInput ? 0 : 1); // пропустить вход тампера
            for (var i = index; i < _device.Counts.WiredInputs + index; i++)
            {
                var factoryId = (short)((_device.Properties.Support.TamperInput && i <= index) ?/* вход тампера*/ i - 1 + _device.Counts.WiredInputs : i - 1);
                if (_device.Properties.Support.BidirectionalIO)
                {
                    var isNewStaticOutput = false;
                    if (_device.Counts.StaticWiredInOutTotal > 0 && _device.Counts.StaticWiredInputs > 0 && factoryId >= _device.Counts.StaticWiredInputs)
                    {
                        // входы-выходы, две временные зоны в которых можно выбрать режим входа или выхода.
                        // перед ними находятся входы и выходы, которые невозможно поменять.
                        isNewStaticOutput = true;
                    }

                    if (!((isConfigured.Get(factoryId) && !isOutput.Get(factoryId)) || isNewStaticOutput))
                    {
                        continue;
                    }
                }

                // The factory and the configured/output flags use the line id, while sensitivity,
                // interlocking, partition, mode, lock and delay values below are read from slot i.
                TransmitterWiredInput newLine = InputFactory.GetTransmitterWiredInput(factoryId);
                newLine.Sensitivity = sensitivity.Values[i];

                newLine.InterlockingViolations = (byte)interlockingViolations.Values[i];
                // Interlocking is derived, not stored: any non-zero violation count turns it on.
                newLine.IsInterlocking = newLine.InterlockingViolations != 0;
                newLine.InterlockingDuration = interlockingDurations.Values[i];
                // Adds one entry per partition, keyed by partition number, telling whether slot i
                // is assigned to it.
                for (short j = 0; j < _device.Counts.Partitions; j++)
                {
                    var isAssignedToPart = partitionInput.GetInputAssignedToPartitiont(j, i);
                    newLine.Partitions.Add(j, isAssignedToPart);
                }

                // The NO bit picks the normally open family, EOL adds end-of-line, and DEOL counts
                // only together with EOL; NO set, EOL clear, DEOL set gives plain NO.
                if (inputMode.Get(i))
                {
                    newLine.Mode = eol.Get(i) ? (deol.Get(i) ? InputMode.DEOL_NO : InputMode.EOL_NO) : InputMode.NO;
                }
                else
                {
                    newLine.Mode = eol.Get(i) ? (deol.Get(i) ? InputMode.DEOL_NC : InputMode.EOL_NC) : InputMode.NC;
                }

                newLine.IsLocked = lockInput.Get(i);
                // A set delay bit makes the response Delayed, a clear one Instant.
                newLine.ResponseType = delay.Get(i) ? InputResponseType.Delayed : InputResponseType.Instant;

                _device.WiredInputs.Add(newLine);
            }
        }

        /// <summary>
        /// Creates wired output lines; here the line id equals the loop index and is used for every
        /// parameter lookup.
        /// </summary>
        private void AddWiredOutput(Config config)
        {
            var outputReactionTime = _memoryMapService.GetDtaParam<TransmitterOutputsReactionTime>(config, false);
            // The four watchdog option sets are picked by the second argument: 0 for SMS, 1 for
            // cellular, 2 for Ethernet, 3 for Wi-Fi.
            var ethernetWatchdogOptionsParam = _memoryMapService.GetParam<TransmitterWatchdogOptionsParam>(config, 2);
            var celullarNetworkWatchdogOptionsParam = _memoryMapService.GetParam<TransmitterWatchdogOptionsParam>(config, 1);
            var smsWatchdogOptionsParam = _memoryMapService.GetParam<TransmitterWatchdogOptionsParam>(config, 0);
            var wifiWatchdogOptionsParam = _memoryMapService.GetParam<TransmitterWatchdogOptionsParam>(config, 3);
            var outputPhoneActiveNumbers = _memoryMapService.GetDtaParam<TransmitterWiredOutputActivePhoneNumbers>(config, false);
            var outputPhoneActiveMessages = _memoryMapService.GetDtaParam<TransmitterWiredOutputActivationPhoneNumbers>(config, false);
            var outputActivationByInputStatusAndNetworkAvailables = _memoryMapService.GetDtaParam<TransmitterActiveOutputByInputAndNetworkAvailable>(config, false);
            var outputActivationByInputStatusAndNetworkNotAvailables = _memoryMapService.GetDtaParam<TransmitterActivationOutputByInputAndNetworkNotAvailable>(config, false);
            var isConfigured = _memoryMapService.GetParam<TransmitterLineIsConfigured>(config);
            var isOutput = _memoryMapService.GetParam<TransmitterLineIsOutput>(config);

            for (ushort i = 0; i < _device.Counts.WiredOutputs; i++)
            {
                // for wired in/out, need check is output
                if (_device.Properties.Support.BidirectionalIO)
                {
                    var isNewStaticOutput = false;
                    // Lines at or past the static output count lie in the switchable range and are
                    // always taken as outputs here, as inputs are from the static input count on.
                    if (_device.Counts.StaticWiredInOutTotal > 0 && _device.Counts.StaticWiredOutputs > 0 && i >= _device.Counts.StaticWiredOutputs)
                    {
                        isNewStaticOutput = true;
                    }

                    if (!((isConfigured.Get(i) && isOutput.Get(i)) || isNewStaticOutput))
                    {
                        continue;
                    }
                }

                var factoryId = i;
                TransmitterWiredOutput newLine = OutputFactory.GetTransmitterWiredOutput(factoryId);
                // Reaction times are indexed by line id, so the parameter needs at least
                // Counts.WiredOutputs entries.
                newLine.ReactionTime = outputReactionTime.Values[factoryId];

                // Mobile data reads the cellular set, mobile network the SMS set, and Ethernet and
                // Wi-Fi their own sets.
                newLine.ActivateWhenMobileDataWatchdog = celullarNetworkWatchdogOptionsParam.GetActivateOutput(factoryId);
                newLine.ActivateWhenMobileNetworkWatchdog = smsWatchdogOptionsParam.GetActivateOutput(factoryId);
                newLine.ActivateWhenEthernetWatchdog = ethernetWatchdogOptionsParam.GetActivateOutput(factoryId);
                newLine.ActivateWhenWifiDataWatchdog = wifiWatchdogOptionsParam.GetActivateOutput(factoryId);

                // The two no-signal flags read the SMS option set's immediate flag, and the
                // no-server flag reads the cellular set's.
                newLine.ActivateWhenNoGsmSignal = smsWatchdogOptionsParam.GetImmediatelyActivateOutput(factoryId);
                newLine.ActivateWhenNoWifiSignal = smsWatchdogOptionsParam.GetImmediatelyActivateOutput(factoryId);
                newLine.ActivateWhenNoConnectionToServer = celullarNetworkWatchdogOptionsParam.GetImmediatelyActivateOutput(factoryId);

                // Phone-number slots are filled only when some phone entry lists this output;
                // otherwise ActivatePhoneNumbers gets no entries.
                if (outputPhoneActiveNumbers.PhoneNumbers.Any(p => p.OutputIds.Any(o => o == factoryId)))
                {
                    // Each of the Counts.WiredOutputPhoneNumbers slots first gets an empty string;
                    // slot j is then written by index, which lines up with that Add only while the
                    // list starts empty.
                    for (var j = 0; j < _device.Counts.WiredOutputPhoneNumbers; j++)
                    {
                        newLine.ActivatePhoneNumbers.Add(string.Empty);
                        // In the newer layout each output owns a block, so with 3 numbers per
                        // output, output 2 reads entries 6, 7 and 8; otherwise every slot reads
                        // the first entry that lists the output.
                        var phoneNumIndex = _device.Properties.Support.NewWiredOutputPhoneNumbers
                            ? (j + (factoryId * _device.Counts.WiredOutputPhoneNumbers))
                            : outputPhoneActiveNumbers.PhoneNumbers.IndexOf(outputPhoneActiveNumbers.PhoneNumbers.First(p => p.OutputIds.Any(o => o == factoryId)));
                        // A slot stays empty when the index is out of range, when that entry does
                        // not list this output, or when its message fails Functions.IsPhoneNumber.
                        if (outputPhoneActiveNumbers.PhoneNumbers.Count > phoneNumIndex)
                        {
                            if (outputPhoneActiveNumbers.PhoneNumbers[phoneNumIndex].OutputIds.Any(o => o == factoryId))
                            {
                                // Messages is indexed with the same position as PhoneNumbers
                                // without its own length check, so it must be at least as long.
                                var str = outputPhoneActiveMessages.Messages[phoneNumIndex];
                                if (Functions.IsPhoneNumber(str))
                                {
                                    newLine.ActivatePhoneNumbers[j] = str;
                                }
                            }
                        }
                    }
                }

                // Rebuilt from scratch so the list holds exactly one state per wired input, in
                // input order.
                newLine.ActiveOutputByInputStates.Clear();

                // Input j is tested on bit j: with 4 inputs the masks are 0x02, 0x04, 0x08, 0x10,
                // but with a tamper the last input uses 0x01, matching the tamper's slot 0 in
                // AddWiredInput.
                var maskComp = 0x02; //clear last bit
                for (var j = 1; j <= _device.Counts.WiredInputs; j++)
                {
                    // clear last bit, cause of tamper 
                    if (j == _device.Counts.WiredInputs && _device.Properties.Support.TamperInput)
                    {
                        maskComp = 0x01;
                    }

                    // Bits set in both masks give Always, only the network-available mask
                    // WhenNetworkAvailable, only the no-network mask WhenNoNetwork, and neither
                    // Unused.
                    var active = (outputActivationByInputStatusAndNetworkAvailables.Values[factoryId] & maskComp) != 0
                        ? ((outputActivationByInputStatusAndNetworkNotAvailables.Values[factoryId] & maskComp) != 0
                            ? ActiveOutputByInputStates.Always
                            : ActiveOutputByInputStates.WhenNetworkAvailable)
                        : ((outputActivationByInputStatusAndNetworkNotAvailables.Values[factoryId] & maskComp) != 0
                            ? ActiveOutputByInputStates.WhenNoNetwork
                            : ActiveOutputByInputStates.Unused);

                    newLine.ActiveOutputByInputStates.Add(active);
                    maskComp = maskComp << 1;
                }

                _device.WiredOutputs.Add(newLine);
            }
        }

        /// <summary>
        /// Builds a default profile from the selected SMS and cellular channels, plus one custom
        /// profile per slot whose operator codes are set; with neither channel the list stays
        /// empty.
        /// </summary>
        private void AddConnectionChannelProfiles(Config config)
        {
            // SingleOrDefault gives null when SetSelectedChannels did not select that channel and
            // throws if more than one channel of the type is present.
            var smsChannel = (SmsModeChannel)_device.ChannelTypes.SingleOrDefault(c => c.Type == ChannelType.Sms);
            var cellularNetworkChannel = (CellularNetworkChannel)_device.ChannelTypes.SingleOrDefault(c => c.Type == ChannelType.CellularNetwork);
            // Replaces any earlier profile list, so profiles come only from this call.
            _device.ConnectionChannelProfiles = new List<ConnectionChannelProfile>();

            if (smsChannel != null || cellularNetworkChannel != null)
            {
                var def = _memoryMapService.GetParam<TransmitterDefaultProfileName>(config);
                // The default profile holds the same channel objects as the device's channel list,
                // so a change through one is seen through the other.
                var defaultProfile = ConnectionChannelProfileFactory.GetDefaultProfile();
                defaultProfile.CellularNetworkChannel = cellularNetworkChannel;
                defaultProfile.SmsChannel = smsChannel;
                _device.ConnectionChannelProfiles.Add(defaultProfile);

                // A custom slot with empty operator codes is skipped, so profile numbers can have
                // gaps.
                for (var i = 0; i < _device.Counts.ConnectionChannelCustomProfiles; i++)
                {
                    if (!string.IsNullOrEmpty(_memoryMapService.GetParam<TransmitterProfileOperatorsCodes>(config, i).Value))
                    {
                        var profile = ConnectionChannelProfileFactory.GetProfile(i);
                        // MNC and MCC come from the default profile as the factory built it, not
                        // from the slot's own parameters.
                        profile.Mnc = defaultProfile.Mnc;
                        profile.Mcc = defaultProfile.Mcc;
                        var profileNameParam = _memoryMapService.GetParam<TransmitterProfileName>(config, i);
                        profile.Name = profileNameParam.Value;
                        if (smsChannel != null)
                        {
                            var primaryPhoneNumberPrefix = _memoryMapService.GetParam<TransmitterProfilePrimaryServerPhoneNumber>(config, i).Value;

                            // A profile's SMS channel carries only a primary phone number, with no
                            // backup or priority set.
                            profile.SmsChannel = new SmsModeChannel
                            {
                                PrimaryServer = new SmsModeServerBaseInfo
                                {
                                    PhoneNumber = primaryPhoneNumberPrefix
                                }
                            };
                        }

                        if (cellularNetworkChannel != null)
                        {
                            var primaryAddressPrefix = _memoryMapService.GetParam<TransmitterProfileCellularNetworkPrimaryServerAddress>(config, i).Value;
                            var primaryPortPrefix = _memoryMapService.GetParam<TransmitterProfileCellularNetworkPrimaryServerPortNumber>(config, i).Value;

                            var backupAddressPrefix = _memoryMapService.GetParam<TransmitterProfileCellularNetworkBackupServerAddress>(config, i).Value;
                            var backupPortPrefix = _memoryMapService.GetParam<TransmitterProfileCellularNetworkBackupServerPortNumber>(config, i).Value;

                            // Built from the slot's own server parameters; the backup is active
                            // only when its address is non-empty.
                            profile.CellularNetworkChannel = new CellularNetworkChannel
                            {
                                PrimaryServer = new ServerBaseInfo
                                {
                                    IsActive = true,
                                    Address = primaryAddressPrefix,
                                    Port = primaryPortPrefix
                                },
                                BackupServer = new ServerBaseInfo
                                {
                                    IsActive = !string.IsNullOrEmpty(backupAddressPrefix),
                                    Address = backupAddressPrefix,
                                    Port = backupPortPrefix
                                }
                            };
                        }

                        // Each custom profile is added after the default one, in slot order.
                        _device.ConnectionChannelProfiles.Add(profile);
                    }
                }
            }
        }
    }
}
