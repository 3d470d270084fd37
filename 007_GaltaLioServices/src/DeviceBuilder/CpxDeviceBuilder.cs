/*
 * Fills a CPX device object step by step from panel configuration data. Each public Add method
 * returns the builder so calls can be chained, and Build hands back the same device instance.
 * AddConfig attaches the memory-map config and derives monitoring events, partitions, wired
 * inputs, wired outputs and communication channels from it through the memory-map service. The
 * other Add methods merge users, wireless inputs, outputs, keypads, remote controllers, smart tags
 * and smart devices, either from wireless-device lists combined with per-line config parameters
 * or, in AddDevices, from packet device records whose sections carry the settings. Call order
 * matters: AddUsers reads the device's config, user lookups for remotes and tags read the device's
 * user list, and line-conflict checks read the device's wireless input and output collections.
 */
using GaltaLio.Domain.ConnectionChannel;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Partitions;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Domain.WirelessDevices.RemoteControllers;
using GaltaLio.Exceptions;
using GaltaLio.Factories;
using GaltaLio.Resources;
using GaltaLio.Tcl.Domain.Configuration;
using GaltaLio.Services.Snap.DeviceBuilder;
using GaltaLio.Utils;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

namespace GaltaLio.Services.DeviceBuilder
{
    public class CpxDeviceBuilder
    {
        #region Fields

        /// <summary>
        /// Reads and writes typed parameters inside a Config; every config-derived value in this
        /// builder goes through it.
        /// </summary>
        private readonly IMemoryMapService _memoryMapService;
        private readonly IWirelessDeviceService _wirelessDeviceService;
        private readonly IBinarySerializeService _serializeService;
        /// <summary>
        /// The device that every Add method mutates in place; Build returns this same reference, so
        /// changes made after Build also show on the returned object.
        /// </summary>
        private readonly ICpxDevice _device;
        private readonly ISmartDeviceService _smartDeviceService;
        protected NLog.Logger _logger;
        /// <summary>
        /// Running numbers given to remote controllers and smart tags created by AddDevices. Both
        /// are reset to zero at the start of each AddDevices call, so the first remote in a call
        /// gets 0, the next 1, and so on.
        /// </summary>
        private uint _currentRemoteId;
        private uint _currentSmartTagId;

        #endregion Fields

        #region Constructors

        /// <summary>
        /// The two constructors store the same dependencies and differ only in parameter order:
        /// here the device comes last, in the other overload it comes fourth. The device reference
        /// is kept as given.
        /// </summary>
        public CpxDeviceBuilder(
            IMemoryMapService memoryMapService,
            IBinarySerializeService serializeService,
            IWirelessDeviceService wirelessDeviceService,
            ISmartDeviceService smartDeviceService,
            ICpxDevice blankDevice)
        {
            _memoryMapService = memoryMapService;
            _serializeService = serializeService;
            _wirelessDeviceService = wirelessDeviceService;
            _smartDeviceService = smartDeviceService;
            _device = blankDevice;
            _logger = NLog.LogManager.GetCurrentClassLogger();
        }

        public CpxDeviceBuilder(
            IMemoryMapService memoryMapService,
            IBinarySerializeService serializeService,
            IWirelessDeviceService wirelessDeviceService,
            ICpxDevice createdDevice,
            ISmartDeviceService smartDeviceService)
        {
            _memoryMapService = memoryMapService;
            _serializeService = serializeService;
            _wirelessDeviceService = wirelessDeviceService;
            _smartDeviceService = smartDeviceService;
            _device = createdDevice;
            _logger = NLog.LogManager.GetCurrentClassLogger();
        }

        #endregion Constructors

        #region Methods

        /// <summary>
        /// Returns the device held since construction without any validation, so it can be called
        /// at any point in the chain.
        /// </summary>
        public Domain.Device.IDevice Build()
        {
            return _device;
        }

        /// <summary>
        /// Ensures an administrator, meaning a user with Id 0, exists, then appends each incoming
        /// user. The check looks at both the incoming list and the users already on the device, so
        /// repeated calls never add a second factory administrator. With users = null only the
        /// administrator check runs.
        /// </summary>
        public CpxDeviceBuilder AddUsers(ICollection<User> users)
        {
            // The code length comes from _device.Config, so the config must already be set on the
            // device before this call; the read happens even when users is null.
            int userCodeLength = _memoryMapService.GetParam<CpxUserCodeLength>(_device.Config).Value;

            if (users == null)
            {
                users = new List<User>();
            }

            // The null-conditional lets null entries pass the check; they are still appended by
            // the loop below.
            bool hasAdmin = users.Any(u => u?.Id == 0);

            if (_device.Users == null)
            {
                _device.Users = new List<User>();
            }
            else
            {
                hasAdmin |= _device.Users.Any(e => e?.Id == 0);
            }

            if (!hasAdmin)
            {
                // The administrator is built with the device's partition count and is appended
                // before the incoming users. It is first in the list only when the device had no
                // users yet.
                _device.Users.Add(UserFactory.GetAdministrator(_device.Counts.Partitions, userCodeLength));
            }

            foreach (User user in users)
            {
                _device.Users.Add(user);
            }
            return this;
        }

        /// <summary>
        /// Turns each wireless detector into a WirelessInput whose settings come from the per-line
        /// parameters in config, keyed by the input's Id. A line number already taken by a wireless
        /// input, or on sirens-with-zones panels by a wireless output, stops the whole call with an
        /// exception. Inputs added earlier in the loop stay on the device.
        /// </summary>
        public CpxDeviceBuilder AddWirelessDevices(ICollection<WirelessDevice> wirelessDevices, Domain.MemoryMap.Config config)
        {
            if (wirelessDevices == null)
            {
                return this;
            }

            if (_device.WirelessInputs == null)
            {
                _device.WirelessInputs = new ObservableCollection<WirelessInput>();
            }

            foreach (var wirelessDevice in wirelessDevices)
            {
                if (CheckForLineInUsed(wirelessDevice.Number))
                {
                    throw new WirelessDeviceException(Resource.ThereIsAlreadyDeviceWithThisLineNumber);
                }

                var wirelessInput = InputFactory.GetWirelessInput(wirelessDevice);
                // The factory-assigned Id keys every config read below.
                var id = wirelessInput.Id;
                var inputOptions = _memoryMapService.GetParam<CpxInputOptions>(config, id);
                var inputMode = _memoryMapService.GetParam<CpxInputMode>(config, id);
                // A line is accepted as wireless when it lies past the wired range, is disabled,
                // or is configured in Wireless mode. For example, with 8 wired inputs, id 10 is
                // always taken, while id 3 is taken only if disabled or set to Wireless. Any other
                // line stays wired, and the wireless device is only logged.
                if (id >= _device.Counts.WiredInputs || inputOptions.IsDisabled || inputMode.Mode == InputMode.Wireless)
                {
                    wirelessInput.Name = _memoryMapService.GetParam<CpxInputName>(config, id).Value;
                    // Mode is forced to Wireless even when the config marks the line disabled or
                    // has it past the wired range with another mode.
                    wirelessInput.Mode = InputMode.Wireless;
                    wirelessInput.Delay = (uint)_memoryMapService.GetParam<CpxInputDelay>(config, id).Value.TenMilisecondsToSeconds();
                    wirelessInput.IsAlarmAfterTimeForExit = inputOptions.IsAlarmAfterTimeForExit;
                    wirelessInput.ResponseType = (InputResponseType)(int)_memoryMapService.GetParam<CpxInputResponseType>(config, id).Value;
                    wirelessInput.IsIgnoreDuringArming = inputOptions.IsIgnoreDuringArming;
                    wirelessInput.IsChime = inputOptions.IsChime;
                    byte interlocking = _memoryMapService.GetParam<CpxInputInterlockingDisruptions>(config, id).Value;
                    wirelessInput.InterlockingDisruptions = interlocking;
                    // Any non-zero disruption count marks the input as interlocking: 0 means off,
                    // and 3 means on with InterlockingDisruptions = 3.
                    wirelessInput.IsInterlocking = interlocking > 0;
                    wirelessInput.IsInterlockingPermanent = inputMode.IsInterlockingPermanent;
                    wirelessInput.IsInterlockingAfterTimeForExit = inputOptions.IsInterlockingAfterTimeForExit;
                    // Adds one entry per partition index from 0 to Counts.Partitions - 1, taken
                    // from the line's option bits.
                    for (byte i = 0; i < _device.Counts.Partitions; i++)
                    {
                        wirelessInput.Partitions.Add(i, inputOptions.GetPartition(i));
                    }
                    _device.WirelessInputs.Add(wirelessInput);
                }
                else
                {
                    _logger.Warn($"Wireless device assigned to line {id} is ignored - line is active as Wired");
                }
            }
            return this;
        }
        /// <summary>
        /// Appends the given smart devices unchanged; null means nothing to add, and no duplicate
        /// check is made.
        /// </summary>
        public CpxDeviceBuilder AddSmartDevices(ICollection<SmartDevice> smartDevices)
        {
            if (smartDevices == null)
            {
                return this;
            }

            if (_device.SmartDevices == null)
            {
                _device.SmartDevices = new ObservableCollection<SmartDevice>();
            }

            foreach (var smartDevice in smartDevices)
            {
                _device.SmartDevices.Add(smartDevice);
            }
            return this;
        }
        /// <summary>
        /// Builds a controller for each wireless device, using the device's Number as the index for
        /// the per-remote user and button parameters. Users must be added first, because the user
        /// is looked up by id in _device.Users.
        /// </summary>
        public CpxDeviceBuilder AddRemoteControllers(ICollection<WirelessDevice> wirelessDevices, Domain.MemoryMap.Config config)
        {
            if (wirelessDevices == null)
            {
                return this;
            }

            if (_device.RemoteControllers == null)
            {
                _device.RemoteControllers = new ObservableCollection<Domain.RemoteController.RemoteController>();
            }

            foreach (var wirelessDevice in wirelessDevices)
            {
                var remote = RemoteControllerFactory.GetRemoteController(wirelessDevice, _device.Type);
                var id = (int)wirelessDevice.Number;
                var userId = _memoryMapService.GetParam<CpxRemoteControllerUserNumber>(config, id).Value;

                // The unassigned id maps to the factory's placeholder user instead of a lookup.
                // Otherwise SingleOrDefault yields null when no user has the id and throws when
                // several do.
                remote.User = userId != UserFactory.UnassignedUserId ? _device.Users.SingleOrDefault(e => e.Id == userId) : UserFactory.GetUnassignedUser();
                if (wirelessDevice is Domain.WirelessDevices.RemoteControllers.RemoteController remoteController)
                {
                    // The button count comes from the model's default function list, not from
                    // config, and ButtonFunctions is sized to that count.
                    var buttons = remoteController.GetButtonsDefaultFunctions(_device.Type).Length;
                    remote.ButtonFunctions = new UniversalValue[buttons];

                    var remoteControllerButtons = _memoryMapService.GetParam<CpxRemoteControllerButtons>(config, id);
                    // Only the first MaxButtons slots are stored in the memory map. Each raw value
                    // is mapped through the button functions this device type offers.
                    for (var current = 0; current < buttons && current < CpxRemoteControllerButtons.MaxButtons; current++)
                    {
                        var value = remoteControllerButtons.GetValue(current);
                        remote.ButtonFunctions[current] = UniversalValuesList.FromValue(value, _device.Properties.RemoteControlButtonFunctionsAvailable);
                    }

                    if (wirelessDevice is IRemoteWithExtraButtons remoteWithExtraButtons)
                    {
                        // Slots past MaxButtons are filled by position from the remote's
                        // extra-button functions. When that array is shorter or null, the
                        // comparison is false and Nop is used. For example, with MaxButtons + 2
                        // buttons and one extra function, slot MaxButtons gets that function and
                        // slot MaxButtons + 1 gets Nop. The loop does not run when the model has
                        // MaxButtons buttons or fewer.
                        for (var current = 0; current < buttons - CpxRemoteControllerButtons.MaxButtons; current++)
                        {
                            var functionToAssign = current < remoteWithExtraButtons.ExtraButtonsFunctions?.Length
                                ? remoteWithExtraButtons.ExtraButtonsFunctions[current]
                                : ButtonFunction.Nop;

                            remote.ButtonFunctions[current + CpxRemoteControllerButtons.MaxButtons] = functionToAssign;
                        }
                    }
                }

                _device.RemoteControllers.Add(remote);
            }

            return this;
        }

        /// <summary>
        /// Replaces the device's smart home configuration when one is given; null keeps whatever is
        /// already set.
        /// </summary>
        internal CpxDeviceBuilder AddSmartHomeConfiguration(SmartHomeConfiguration smartHomeConfiguration)
        {
            if (smartHomeConfiguration == null)
            {
                return this;
            }

            _device.SmartHomeConfiguration = smartHomeConfiguration;
            return this;
        }
        /// <summary>
        /// Creates a smart tag for each wireless device and hands the factory a new list built from
        /// the device's users, so _device.Users must not be null.
        /// </summary>
        public CpxDeviceBuilder AddSmartTags(ICollection<WirelessDevice> wirelessDevices)
        {
            if (wirelessDevices == null)
            {
                return this;
            }

            if (_device.SmartTags == null)
            {
                _device.SmartTags = new ObservableCollection<SmartTag>();
            }

            if (wirelessDevices != null)
            {
                foreach (var wirelessDevice in wirelessDevices)
                {
                    var smartTag = SmartTagFactory.GetSmartTag(
                        _device.Users.OfType<IUser>().ToList(),
                        wirelessDevice);

                    _device.SmartTags.Add(smartTag);
                }
            }

            return this;
        }

        /// <summary>
        /// Converts wireless sirens or outputs into WirelessOutput entries. With
        /// WirelessSirenWithZones, the output Id comes from the device's KeeloqCounter.Resync and
        /// the device Number names an input line. Otherwise the factory's Id is kept and the device
        /// Number is recomputed from it with WirelessOutputIdToNumber.
        /// </summary>
        public CpxDeviceBuilder AddWirelessOutputs(ICollection<WirelessDevice> wirelessDevices, Domain.MemoryMap.Config config)
        {
            if (wirelessDevices == null)
            {
                return this;
            }

            if (_device.WirelessOutputs == null)
            {
                _device.WirelessOutputs = new ObservableCollection<WirelessOutput>();
            }

            foreach (var wirelessDevice in wirelessDevices)
            {
                // The input-line conflict is tested before any renumbering below changes the
                // device's Number.
                if (CheckForLineInUsed(wirelessDevice.Number))
                {
                    throw new WirelessDeviceException(Resource.ThereIsAlreadyDeviceWithThisLineNumber);
                }

                var wirelessOutput = OutputFactory.GetWirelessOutput(wirelessDevice);
                int id = 0;
                if (_device.Properties.Support.WirelessSirenWithZones)
                {
                    wirelessOutput.Id = wirelessDevice.KeeloqCounter.Resync;
                    id = wirelessOutput.Id;
                }
                else
                {
                    id = wirelessOutput.Id;

                    if (_device != null)
                    {
                        wirelessOutput.WirelessDevice.Number = (uint)_device.WirelessOutputIdToNumber(id);
                    }
                }

                // The output-number conflict is tested only for ids inside
                // 0..Counts.WirelessOutputs - 1; ids outside that range pass and are used for the
                // config reads as they are.
                if (id >= 0 && id < _device.Counts.WirelessOutputs && CheckForLineOutWirelessUsed(id))
                {
                    throw new WirelessDeviceException(Resource.ThereIsAlreadyDeviceWithThisOutputNumber);
                }

                if (_device.Properties.Support.WirelessSirenWithZones)
                {
                    // On these panels the siren's Number is an input line, so the name and
                    // partitions come from input parameters rather than output ones.
                    var inputId = (int)wirelessDevice.Number;
                    wirelessOutput.Name = _memoryMapService.GetParam<CpxInputName>(config, inputId).Value;
                    var inputOptions = _memoryMapService.GetParam<CpxInputOptions>(config, inputId);
                    for (short i = 0; i < _device.Counts.Partitions; i++)
                    {
                        wirelessOutput.Partitions.Add(i, inputOptions.GetPartition(i));
                    }
                }
                else
                {
                    wirelessOutput.Name = _memoryMapService.GetParam<CpxWirelessOutputName>(config, id).Value;
                    var wirelessOutputOptions = _memoryMapService.GetParam<CpxWirelessOutputOptions>(config, id);
                    for (short i = 0; i < _device.Counts.Partitions; i++)
                    {
                        wirelessOutput.Partitions.Add(i, wirelessOutputOptions.GetPartition(i));
                    }
                }

                // Duration and type fall back to CpxWirelessOutputDuration.Default and
                // OutputType.Alarm whenever reading or converting the parameter throws, so a
                // failing read does not abort this output.
                try
                {
                    wirelessOutput.Duration = (uint)_memoryMapService.GetParam<CpxWirelessOutputDuration>(config, id).Value.TenMilisecondsToSeconds();
                }
                catch (System.Exception)
                {
                    wirelessOutput.Duration = CpxWirelessOutputDuration.Default;
                }
                try
                {
                    wirelessOutput.Type = (OutputType)(int)_memoryMapService.GetParam<CpxWirelessOutputType>(config, id).Value;
                }
                catch (System.Exception)
                {
                    wirelessOutput.Type = OutputType.Alarm;
                }
                // Emergency flags are filled only on panels that support emergency buttons. A
                // siren that carries its own EmergencyButtons mask is decoded directly; any other
                // device reads the panel-wide bit parameters.
                if (_device.Properties.Support.EmergencyButtons)
                {
                    var siren = wirelessDevice as ISirenWithEmergencyButtons;
                    if (siren != null)
                    {
                        var emergency = new OutputEmergency() { Value = (OutputEmergency.EventButton)siren.EmergencyButtons };
                        wirelessOutput.IsEmergencyButtonFire = emergency.HasEmergency(OutputEmergency.EventButton.Fire);
                        wirelessOutput.IsEmergencyButtonHelp = emergency.HasEmergency(OutputEmergency.EventButton.Help);
                        wirelessOutput.IsEmergencyButtonPanic = emergency.HasEmergency(OutputEmergency.EventButton.Panic);
                    }
                    else
                    {
                        // Emergency bits are indexed over wired outputs first, then wireless ones,
                        // so with 2 wired outputs the wireless output with Id 1 reads
                        // GetButton(3).
                        var outId = _device.Counts.WiredOutputs + wirelessOutput.Id;

                        CpxEmergencyButtonFire emergencyFire = _memoryMapService.GetParam<CpxEmergencyButtonFire>(config);
                        CpxEmergencyButtonHelp emergencyHelp = _memoryMapService.GetParam<CpxEmergencyButtonHelp>(config);
                        CpxEmergencyButtonPanic emergencyPanic = _memoryMapService.GetParam<CpxEmergencyButtonPanic>(config);

                        // All three parameters are marked enabled and written back into config
                        // before the bits are read, so this call changes the config passed in, not
                        // just the device.
                        emergencyFire.IsEnabled = emergencyHelp.IsEnabled = emergencyPanic.IsEnabled = true;

                        _memoryMapService.SetParam(config, emergencyFire);
                        _memoryMapService.SetParam(config, emergencyHelp);
                        _memoryMapService.SetParam(config, emergencyPanic);

                        wirelessOutput.IsEmergencyButtonFire = emergencyFire.GetButton(outId);
                        wirelessOutput.IsEmergencyButtonHelp = emergencyHelp.GetButton(outId);
                        wirelessOutput.IsEmergencyButtonPanic = emergencyPanic.GetButton(outId);
                    }
                }

                _device.WirelessOutputs.Add(wirelessOutput);
            }
            return this;
        }
        /// <summary>
        /// Adds wireless keypads as wireless inputs. Permanent interlocking, response type,
        /// partitions and name are read from config for the keypad's Id, and the same line conflict
        /// check as for detectors applies.
        /// </summary>
        public CpxDeviceBuilder AddKeypads(ICollection<WirelessDevice> wirelessDevices, Domain.MemoryMap.Config config)
        {
            if (wirelessDevices == null)
            {
                return this;
            }

            if (_device.WirelessInputs == null)
            {
                _device.WirelessInputs = new ObservableCollection<WirelessInput>();
            }

            foreach (var wirelessDevice in wirelessDevices)
            {
                if (CheckForLineInUsed(wirelessDevice.Number))
                {
                    throw new WirelessDeviceException(Resource.ThereIsAlreadyDeviceWithThisLineNumber);
                }

                var wirelessKeypad = InputFactory.GetWirelessKeypad(wirelessDevice);
                var id = wirelessKeypad.Id;
                var inputMode = _memoryMapService.GetParam<CpxInputMode>(config, id);
                wirelessKeypad.IsInterlockingPermanent = inputMode.IsInterlockingPermanent;
                wirelessKeypad.ResponseType = (InputResponseType)(int)_memoryMapService.GetParam<CpxInputResponseType>(config, id).Value;
                var inputOptions = _memoryMapService.GetParam<CpxInputOptions>(config, id);
                for (byte i = 0; i < _device.Counts.Partitions; i++)
                {
                    wirelessKeypad.Partitions.Add(i, inputOptions.GetPartition(i));
                }

                // A keypad without multi-partition support keeps its partition map only when at
                // most one partition is set. With two or more set, every entry is cleared:
                // {0:true, 1:true} becomes all false, while {1:true} stays.
                if (!wirelessKeypad.SupportMultiPartitions)
                {
                    if (wirelessKeypad.Partitions.Values.Count(p => p) > 1)
                    {
                        for (int i = 0; i < wirelessKeypad.Partitions.Count; i++)
                        {
                            var key = wirelessKeypad.Partitions.Keys.ElementAt(i);
                            wirelessKeypad.Partitions[key] = false;
                        }
                    }
                }
                wirelessKeypad.Name = _memoryMapService.GetParam<CpxInputName>(config, id).Value;
                _device.WirelessInputs.Add(wirelessKeypad);
            }
            return this;
        }

        /// <summary>
        /// Builds devices from packet device records, and the sections of each record decide its
        /// path. A Z_WAVE_Serial section creates a smart device through the smart device service.
        /// Otherwise the serial number and an optional SyncNumber supervision interval look up a
        /// wireless device instance, and its type picks the private Add method. Records with no
        /// matching instance, or of unlisted types, are skipped without a message, and devices is
        /// enumerated directly, so it must not be null.
        /// </summary>
        public CpxDeviceBuilder AddDevices(ICollection<DeviceSnapL> devices, Domain.MemoryMap.Config config)
        {
            _currentRemoteId = 0;
            _currentSmartTagId = 0;

            foreach (DeviceSnapL device in devices)
            {
                uint serialNumber = device.SerialNumber;
                // Stays null when the record has no SyncNumber section.
                ushort? intervalSupervision = null;
                ICollection<SectionValue> sections = device.Sections;
                if (sections.Any(s => s.Type == SectionType.SyncNumber))
                {
                    intervalSupervision = (ushort)sections.GetValueOfType<int>(SectionType.SyncNumber);
                }
                if (sections.Any(s => s.Type == SectionType.Z_WAVE_Serial))
                {
                    var smartDevice = _smartDeviceService.CreateSmartDeviceFromSections(sections);
                    // _device.SmartDevices must already exist here, because this path does not
                    // create the collection the way AddSmartDevices does.
                    _device.SmartDevices.Add(smartDevice);
                }
                else
                {
                    var deviceInstance = _wirelessDeviceService.GetDeviceInstance(serialNumber, intervalSupervision);
                    if (deviceInstance != null)
                    {
                        try
                        {
                            switch (deviceInstance.Type)
                            {
                                case WirelessDeviceType.Detector:
                                case WirelessDeviceType.MotionDetector:
                                case WirelessDeviceType.MotionDetectorPircam:
                                case WirelessDeviceType.MagneticContact:
                                    AddDetector(sections, deviceInstance, config);
                                    break;

                                case WirelessDeviceType.SmartTag:
                                    AddSmartTag(sections, deviceInstance);
                                    break;

                                case WirelessDeviceType.Keypad:
                                    AddKeypad(sections, deviceInstance);
                                    break;

                                case WirelessDeviceType.RemoteController:
                                    AddRemoteController(sections, deviceInstance, config);
                                    break;

                                case WirelessDeviceType.Siren:
                                    AddSiren(sections, deviceInstance, config);
                                    break;

                                default: break;
                            }
                        }
                        catch
                        {
                            // A failure while building one device is logged with its type and
                            // serial number and rethrown unchanged. This ends the loop, and
                            // devices added before it stay on the device.
                            _logger.Error("Cannot build device " + deviceInstance.TypeAndSerialNumber + ".");
                            throw;
                        }
                    }
                }
            }

            return this;
        }
        /// <summary>
        /// Tests bit number of the mask. With mask 5 (binary 101), numbers 0 and 2 return true and
        /// number 1 returns false.
        /// </summary>
        private bool IsPartitionSet(int mask, int number)
        {
            return (mask & (1 << number)) != 0;
        }

        private void AddDetector(ICollection<SectionValue> sections, WirelessDevice wirelessDevice, Domain.MemoryMap.Config config)
        {
            int inputId = sections.GetValueOfType<int>(SectionType.Number, 1) - 1;
            wirelessDevice.Number = (uint)inputId;

            var wirelessInput = InputFactory.GetWirelessInput(wirelessDevice);
            // The line number is assigned to the device before the conflict check, and the check
            // runs before anything is added.
            if (CheckForLineInUsed(wirelessDevice.Number))
            {
                throw new WirelessDeviceException(Resource.ThereIsAlreadyDeviceWithThisLineNumber);
            }

            var inputOptions = _memoryMapService.GetParam<CpxInputOptions>(config, inputId);
            var inputMode = _memoryMapService.GetParam<CpxInputMode>(config, inputId);
            wirelessInput.Name = sections.GetValueOfType<string>(SectionType.Name);
            wirelessInput.Mode = inputMode.Mode;
            wirelessInput.Delay = (uint)_memoryMapService.GetParam<CpxInputDelay>(config, inputId).Value.TenMilisecondsToSeconds();
            wirelessInput.IsAlarmAfterTimeForExit = inputOptions.IsAlarmAfterTimeForExit;
            _ = _memoryMapService.GetParam<CpxInputResponseType>(config, inputId).Value;
            wirelessInput.ResponseType = (InputResponseType)(int)_memoryMapService.GetParam<CpxInputResponseType>(config, inputId).Value;
            wirelessInput.IsIgnoreDuringArming = inputOptions.IsIgnoreDuringArming;
            wirelessInput.IsChime = inputOptions.IsChime;
            // The LED and frequent-alarm flags are set only when their sections exist and are true
            // only for the value 1; otherwise the input keeps the factory's values.
            if (sections.Any(s => s.Type == SectionType.SignalLED))
            {
                wirelessInput.SignalAlarmWithLED = sections.GetValueOfType<int>(SectionType.SignalLED) == 1;
            }

            if (sections.Any(s => s.Type == SectionType.VeryFrequentAlarms))
            {
                wirelessInput.VeryFrequentAlarms = sections.GetValueOfType<int>(SectionType.VeryFrequentAlarms) == 1;
            }

            // The call gets -1 as its second argument. A negative result is kept as it is, while 0
            // or more is decremented, so 3 becomes 2 and 0 becomes -1.
            int wiredDetector = sections.GetValueIfAny(SectionType.Number, -1, 1, 1);
            if (wiredDetector >= 0) wiredDetector--;
            wirelessInput.ExternalWiredDetector = wiredDetector;

            byte interlocking = _memoryMapService.GetParam<CpxInputInterlockingDisruptions>(config, inputId).Value;
            wirelessInput.InterlockingDisruptions = interlocking;
            wirelessInput.IsInterlocking = interlocking > 0;
            wirelessInput.IsInterlockingPermanent = inputMode.IsInterlockingPermanent;
            wirelessInput.IsInterlockingAfterTimeForExit = inputOptions.IsInterlockingAfterTimeForExit;

            // Partitions come from a bit mask in the Partitions section, one bit per partition
            // index, tested with IsPartitionSet.
            int partitionMask = sections.GetValueIfAny<int>(SectionType.Partitions);
            for (byte i = 0; i < _device.Counts.Partitions; i++)
            {
                wirelessInput.Partitions.Add(i, IsPartitionSet(partitionMask, i));
            }

            _device.WirelessInputs.Add(wirelessInput);
        }
        /// <summary>
        /// Adds a siren from packet sections. The Number section minus one sets its input line, and
        /// the LineOut section, converted by WirelessOutputNumberToId, gives the output id used for
        /// config lookups. Both the line and the output id must be free, or an exception is thrown
        /// before anything is added.
        /// </summary>
        private void AddSiren(ICollection<SectionValue> sections, WirelessDevice wirelessDevice, Domain.MemoryMap.Config config)
        {
            int deviceNumber = sections.GetValueOfType<int>(SectionType.Number, 1) - 1;
            int id = _device.WirelessOutputNumberToId(sections.GetValueOfType<int>(SectionType.LineOut, 1));
            wirelessDevice.Number = (uint)deviceNumber;

            if (CheckForLineInUsed(wirelessDevice.Number))
            {
                throw new WirelessDeviceException(Resource.ThereIsAlreadyDeviceWithThisLineNumber);
            }

            if (CheckForLineOutWirelessUsed(id))
            {
                throw new WirelessDeviceException(Resource.ThereIsAlreadyDeviceWithThisOutputNumber);
            }

            var output = OutputFactory.GetWirelessOutput(wirelessDevice);
            // Overwrites the factory's Id with the id derived from LineOut, so the stored output
            // matches the id that the conflict check and config reads used.
            output.Id = (ushort)id;
            output.Name = sections.GetValueOfType<string>(SectionType.Name);
            // As in AddWirelessOutputs, duration and type fall back to the default duration and
            // Alarm when the read throws.
            try
            {
                output.Duration = (uint)_memoryMapService.GetParam<CpxWirelessOutputDuration>(config, id).Value.TenMilisecondsToSeconds();
            }
            catch
            {
                output.Duration = CpxWirelessOutputDuration.Default;
            }
            try
            {
                output.Type = (OutputType)(int)_memoryMapService.GetParam<CpxWirelessOutputType>(config, id).Value;
            }
            catch
            {
                output.Type = OutputType.Alarm;
            }

            if (_device.Properties.Support.EmergencyButtons)
            {
                // The emergency flags are decoded from the OutputData_EmergencyButtons section as
                // an OutputEmergency bit mask, without touching the config.
                int buttonsStatus = sections.GetValueIfAny<int>(SectionType.OutputData_EmergencyButtons);
                var panelEmergency = new OutputEmergency() { Value = (OutputEmergency.EventButton)buttonsStatus };
                output.IsEmergencyButtonFire = panelEmergency.HasEmergency(OutputEmergency.EventButton.Fire);
                output.IsEmergencyButtonHelp = panelEmergency.HasEmergency(OutputEmergency.EventButton.Help);
                output.IsEmergencyButtonPanic = panelEmergency.HasEmergency(OutputEmergency.EventButton.Panic);
            }

            int partitionMask = sections.GetValueIfAny<int>(SectionType.Partitions);
            for (byte i = 0; i < _device.Counts.Partitions; i++)
            {
                output.Partitions.Add(i, IsPartitionSet(partitionMask, i));
            }
            _device.WirelessOutputs.Add(output);
        }
        /// <summary>
        /// Adds a remote from packet sections and numbers it with the running _currentRemoteId. The
        /// user defaults to the unassigned placeholder unless a UserNumber section names another
        /// id, which is then looked up in _device.Users.
        /// </summary>
        private void AddRemoteController(ICollection<SectionValue> sections, WirelessDevice wirelessDevice, Domain.MemoryMap.Config config)
        {
            wirelessDevice.Number = _currentRemoteId++;

            var remote = RemoteControllerFactory.GetRemoteController(wirelessDevice, config.DeviceType);
            remote.User = UserFactory.GetUnassignedUser();
            if (sections.Any(s => s.Type == SectionType.UserNumber))
            {
                int userId = sections.GetValueOfType<int>(SectionType.UserNumber);
                remote.User = userId != UserFactory.UnassignedUserId ? _device.Users.SingleOrDefault(e => e.Id == userId) : UserFactory.GetUnassignedUser();
            }

            foreach (var section in sections.Where(s => s.Type == SectionType.RemoteFunction))
            {
                // RemoteFunction sections with other than two values are ignored. The first value
                // is the button, decremented by one, and the second is the raw function.
                if (section.Values.Count == 2)
                {
                    int buttonId = (int)section.Values[0] - 1;
                    int function = (int)section.Values[1];

                    int currentAmountButtons = remote.ButtonFunctions.Length;
                    // The array grows when a button lies past its end. With 2 slots and a button
                    // value of 4, buttonId is 3, a 4-slot array is made, the 2 old entries are
                    // copied and slot 3 is set, leaving slot 2 at its default.
                    if (buttonId + 1 > currentAmountButtons)
                    {
                        UniversalValue[] functions = new UniversalValue[buttonId + 1];
                        remote.ButtonFunctions.CopyTo(functions, 0);
                        functions[buttonId] = UniversalValuesList.FromValue(function, _device.Properties.RemoteControlButtonFunctionsAvailable);
                        remote.ButtonFunctions = functions;
                    }
                    else
                    {
                        remote.ButtonFunctions[buttonId] = UniversalValuesList.FromValue(function, _device.Properties.RemoteControlButtonFunctionsAvailable);
                    }
                }
            }

            _device.RemoteControllers.Add(remote);
        }
        /// <summary>
        /// Adds a smart tag numbered by the running _currentSmartTagId. Its user is replaced only
        /// when a UserNumber section exists; otherwise the factory's value stays.
        /// </summary>
        private void AddSmartTag(ICollection<SectionValue> sections, WirelessDevice wirelessDevice)
        {
            wirelessDevice.Number = _currentSmartTagId++;
            var tag = SmartTagFactory.GetSmartTag(wirelessDevice);


            if (sections.Any(s => s.Type == SectionType.UserNumber))
            {
                int userId = sections.GetValueOfType<int>(SectionType.UserNumber);
                tag.User = userId != UserFactory.UnassignedUserId ? _device.Users.SingleOrDefault(e => e.Id == userId) : UserFactory.GetUnassignedUser();
            }

            _device.SmartTags.Add(tag);
        }
        /// <summary>
        /// Adds a keypad from packet sections. The Number section minus one gives its line and the
        /// Name section its name, and the mere presence of a VeryFrequentAlarms section sets
        /// IsInterlockingPermanent.
        /// </summary>
        private void AddKeypad(ICollection<SectionValue> sections, WirelessDevice wirelessDevice)
        {
            int inputId = sections.GetValueOfType<int>(SectionType.Number, 1) - 1;
            wirelessDevice.Number = (uint)inputId;

            var wirelessKeypad = InputFactory.GetWirelessKeypad(wirelessDevice);
            wirelessKeypad.Name = sections.GetValueOfType<string>(SectionType.Name);
            var IsInterlockingPermanent = sections.Any(s => s.Type == SectionType.VeryFrequentAlarms);
            wirelessKeypad.IsInterlockingPermanent = IsInterlockingPermanent;

            // The keypad is created and named before this conflict check, but nothing reaches the
            // device when the check throws.
            if (CheckForLineInUsed(wirelessDevice.Number))
            {
                throw new WirelessDeviceException(Resource.ThereIsAlreadyDeviceWithThisLineNumber);
            }

            int partitionMask = sections.GetValueIfAny<int>(SectionType.Partitions);
            // Only masks with exactly one of the four lowest bits set are kept, so a keypad ends
            // up in at most one partition. For example, 4 selects partition 2, while 3 or 16
            // become 0 and select none.
            if (!new int[] { 1, 2, 4, 8 }.Contains(partitionMask)) partitionMask = 0;

            for (byte i = 0; i < _device.Counts.Partitions; i++)
            {
                wirelessKeypad.Partitions.Add(i, IsPartitionSet(partitionMask, i));
            }

            _device.WirelessInputs.Add(wirelessKeypad);
        }

        /// <summary>
        /// Stores the config on the device and derives everything that comes from config alone, in
        /// a fixed order: monitoring events, partitions, wired inputs, wired outputs, then
        /// communication channels. The device collections are appended to and not cleared, so a
        /// second call adds a second set of entries.
        /// </summary>
        public CpxDeviceBuilder AddConfig(Domain.MemoryMap.Config config)
        {
            _device.Config = config;
            AddMonitoringEvents(_device, config);
            AddPartitions(config);
            AddWiredInputs(config, _device.Properties.Support);
            AddWiredOutputs(config, _device.Properties.Support);
            SetSelectedChannels(config, _device.Properties.Support);
            return this;
        }

        /// <summary>
        /// True when the input line already belongs to a wireless input or, on panels with wireless
        /// sirens with zones, to a wireless output's device. WirelessInputs must exist, and on
        /// those panels WirelessOutputs as well.
        /// </summary>
        private bool CheckForLineInUsed(uint id)
        {
            return _device.WirelessInputs.Any(d => d.WirelessDevice.Number == id) ||
                (_device.Properties.Support.WirelessSirenWithZones &&
                _device.WirelessOutputs.Any(d => d.WirelessDevice.Number == id));
        }

        /// <summary>
        /// True when any wireless output or any wired output carries the given id.
        /// </summary>
        private bool CheckForLineOutUsed(int id)
        {
            return _device != null && _device.WirelessOutputs.Any(d => d.Id == id) ||
                _device.WiredOutputs.Any(d => d.Id == id);
        }

        /// <summary>
        /// Checks only wireless outputs, so a wireless id equal to a wired output's id is not a
        /// conflict here.
        /// </summary>
        private bool CheckForLineOutWirelessUsed(int id)
        {
            return _device.WirelessOutputs.Any(d => d.Id == id);
        }

        /// <summary>
        /// Deserializes monitoring events from the data of the first DTA parameter; ElementAt(0)
        /// throws when DtaParams is empty. If the result is null or its Events list has zero items,
        /// an error is logged and the data is deserialized again with its bytes in reverse order. A
        /// null Events list does not trigger this, because the null-conditional comparison is then
        /// false.
        /// </summary>
        private void AddMonitoringEvents(Domain.Device.IDevice device, Domain.MemoryMap.Config config)
        {
            var dtaParam = config.DtaParams.ElementAt(0);
            if (dtaParam != null)
            {
                _device.MonitoringEvents = _serializeService.Deserialize<CpxMonitoringEvents>(dtaParam.GetValue().Data);
            }

            if (dtaParam != null && (_device.MonitoringEvents == null || _device.MonitoringEvents.Events?.Count == 0))
            {
                _logger.Error("Reversed DTA Param");
                _device.MonitoringEvents = _serializeService.Deserialize<CpxMonitoringEvents>(dtaParam.GetValue().Data.Reverse().ToArray());
            }
        }
        /// <summary>
        /// Adds a partition for each index below Counts.Partitions whose options are not marked
        /// disabled, so indexes can have gaps. On a four-partition panel with partition 1 disabled,
        /// the list holds 0, 2 and 3.
        /// </summary>
        private void AddPartitions(Domain.MemoryMap.Config config)
        {
            for (short i = 0; i < _device.Counts.Partitions; i++)
            {
                if (_memoryMapService.GetParam<CpxPartitionOptions>(config, i).IsDisable)
                {
                    continue;
                }
                var partition = PartitionFactory.GetPartition(i);
                partition.Name = _memoryMapService.GetParam<CpxPartitionName>(config, i).Value;
                var PartitionOptions = _memoryMapService.GetParam<CpxPartitionOptions>(config, i);
                // Config stores "not signalling" flags, so they are negated into the partition's
                // positive flags.
                partition.IsSoundSignallingOfTimeForEntry = !PartitionOptions.IsNotSoundSignalingOfTimeForEntry;
                partition.IsSoundSignallingOfTimeForExit = !PartitionOptions.IsNotSoundSignalingOfTimeForExit;
                partition.IsDefault = PartitionOptions.IsDefault;
                partition.TimeForExit = (short)_memoryMapService.GetParam<CpxPartitionTimeForExit>(config, i).Value.TenMilisecondsToSeconds();
                partition.AlarmTime = (short)_memoryMapService.GetParam<CpxPartitionAlarmTime>(config, i).Value.TenMilisecondsToSeconds();

                // Auto-arming and auto-disarming timers are read only when the panel supports
                // them; otherwise the partition keeps the factory's values.
                if (_device.Properties.Support.PartitionAutoArming)
                {
                    var autoArmingTimer = _memoryMapService.GetParam<CpxPartitionAutoArmimgTimer>(config, i);
                    partition.AutoArmingTime = autoArmingTimer.Time;
                    partition.IsAutoArmingTime = autoArmingTimer.IsEnable;
                    var autoDisarmingTimer = _memoryMapService.GetParam<CpxPartitionAutoDisarmingTimer>(config, i);
                    partition.AutoDisarmingTime = autoDisarmingTimer.Time;
                    partition.IsAutoDisarmingTime = autoDisarmingTimer.IsEnable;
                }
                _device.Partitions.Add(partition);
            }
        }

        /// <summary>
        /// Adds a wired input for each line id from 0 upward, skipping disabled lines and lines in
        /// Wireless mode. On TEOL panels the range is extended by Constants.AddToTEOLInput extra
        /// ids. Such an extra id is used only when the line AddToTEOLInput below it was already
        /// added in Sensor mode, which works because ids are visited in ascending order within this
        /// same loop.
        /// </summary>
        private void AddWiredInputs(Domain.MemoryMap.Config config, DeviceSupportedProperties support)
        {
            var tamperInputs = new List<CpxWiredInput>();

            int wiredInputsCount = support.TEOL ? _device.Counts.WiredInputs + Constants.AddToTEOLInput : _device.Counts.WiredInputs;
            for (short id = 0; id < wiredInputsCount; id++)
            {
                var inputOptions = _memoryMapService.GetParam<CpxInputOptions>(config, id);
                if (inputOptions.IsDisabled)
                {
                    continue;
                }
                var wiredInput = InputFactory.GetCpxWiredInput(id);
                var inputMode = _memoryMapService.GetParam<CpxInputMode>(config, id);

                if (inputMode.Mode == InputMode.Wireless)
                {
                    continue;
                }

                if (id >= _device.Counts.WiredInputs)
                {
                    // Searches inputs already on the device, including those added earlier in this
                    // loop; SingleOrDefault throws if two inputs share the id.
                    var sensorInput = _device.WiredInputs.SingleOrDefault(wiredInput => wiredInput.Id == id - Constants.AddToTEOLInput);
                    if (sensorInput?.Mode != InputMode.Sensor)
                    {
                        continue;
                    }
                }

                wiredInput.Mode = inputMode.Mode;
                wiredInput.IsInterlockingPermanent = inputMode.IsInterlockingPermanent;
                wiredInput.Name = _memoryMapService.GetParam<CpxInputName>(config, id).Value;
                wiredInput.Delay = (uint)_memoryMapService.GetParam<CpxInputDelay>(config, id).Value.TenMilisecondsToSeconds();

                // Sensitivity is read only for real wired lines, not for the extra TEOL ids.
                if (id < _device.Counts.WiredInputs)
                {
                    wiredInput.Sensitivity = _memoryMapService.GetParam<CpxInputSensitivity>(config, id).Value.TenMilisecondsToMiliseconds();
                }
                wiredInput.IsInterlockingAfterTimeForExit = inputOptions.IsInterlockingAfterTimeForExit;
                wiredInput.IsAlarmAfterTimeForExit = inputOptions.IsAlarmAfterTimeForExit;
                wiredInput.IsIgnoreDuringArming = inputOptions.IsIgnoreDuringArming;
                wiredInput.IsChime = inputOptions.IsChime;
                wiredInput.ResponseType = (InputResponseType)(int)_memoryMapService.GetParam<CpxInputResponseType>(config, id).Value;

                var interlocking = _memoryMapService.GetParam<CpxInputInterlockingDisruptions>(config, id).Value;
                wiredInput.InterlockingDisruptions = interlocking;
                wiredInput.IsInterlocking = interlocking > 0;

                for (byte i = 0; i < _device.Counts.Partitions; i++)
                {
                    wiredInput.Partitions.Add(i, inputOptions.GetPartition(i));
                }

                if (wiredInput.Mode == InputMode.Sensor && wiredInput.Id < _device.Counts.WiredInputs)
                {
                    tamperInputs.Add(wiredInput);
                }

                _device.WiredInputs.Add(wiredInput);
            }
        }

        /// <summary>
        /// Adds each enabled wired output with its name, duration, type, partitions and emergency
        /// button flags. The three emergency parameters, plus the silent-alarm one on panels with
        /// the new wireless keypad, are read panel-wide, set enabled and written back to config on
        /// every iteration, then read at the output's index i.
        /// </summary>
        private void AddWiredOutputs(Domain.MemoryMap.Config config, DeviceSupportedProperties support)
        {
            for (ushort i = 0; i < _device.Counts.WiredOutputs; i++)
            {
                var outputOptions = _memoryMapService.GetParam<CpxOutputOptions>(config, i);
                if (outputOptions.IsDisabled)
                {
                    continue;
                }

                var wiredOutput = OutputFactory.GetCpxWiredOutput(i);
                wiredOutput.Name = _memoryMapService.GetParam<CpxOutputName>(config, i).Value;
                wiredOutput.Duration = (uint)_memoryMapService.GetParam<CpxOutputDuration>(config, i).Value.TenMilisecondsToSeconds();
                wiredOutput.Type = (OutputType)(int)_memoryMapService.GetParam<CpxOutputType>(config, i).Value;

                CpxEmergencyButtonFire emergencyFire = _memoryMapService.GetParam<CpxEmergencyButtonFire>(config);
                CpxEmergencyButtonHelp emergencyHelp = _memoryMapService.GetParam<CpxEmergencyButtonHelp>(config);
                CpxEmergencyButtonPanic emergencyPanic = _memoryMapService.GetParam<CpxEmergencyButtonPanic>(config);

                emergencyFire.IsEnabled = emergencyHelp.IsEnabled = emergencyPanic.IsEnabled = true;

                _memoryMapService.SetParam(config, emergencyFire);
                _memoryMapService.SetParam(config, emergencyHelp);
                _memoryMapService.SetParam(config, emergencyPanic);

                wiredOutput.IsEmergencyButtonFire = emergencyFire.GetButton(i);
                wiredOutput.IsEmergencyButtonHelp = emergencyHelp.GetButton(i);
                wiredOutput.IsEmergencyButtonPanic = emergencyPanic.GetButton(i);

                if (support.NewWirelessKeypad)
                {
                    CpxEmergencyButtonSilentAlarm emergencySilentAlarm = _memoryMapService.GetParam<CpxEmergencyButtonSilentAlarm>(config);
                    emergencySilentAlarm.IsEnabled = true;
                    _memoryMapService.SetParam(config, emergencySilentAlarm);
                    wiredOutput.IsEmergencyButtonSilentAlarm = emergencySilentAlarm.GetButton(i);
                }

                for (short j = 0; j < _device.Counts.Partitions; j++)
                {
                    wiredOutput.Partitions.Add(j, outputOptions.GetPartition(j));
                }

                _device.WiredOutputs.Add(wiredOutput);
            }
        }
        /// <summary>
        /// Adds a channel entry for each supported transport (cellular, SMS, Wi-Fi, Ethernet) that
        /// is active. With ChannelPriorities support, the priority comes from config and a channel
        /// is active only when that priority is above zero. Without it, the fixed priorities 1 to 4
        /// are used and a channel is active only when its primary server address and port are both
        /// set, or its phone number for SMS. For example, without priorities, a Wi-Fi address with
        /// an empty port adds no Wi-Fi channel.
        /// </summary>
        private void SetSelectedChannels(Domain.MemoryMap.Config config, DeviceSupportedProperties support)
        {
            const byte gprsPriority = 1;
            const byte smsPriority = 2;
            const byte wifiPriority = 3;
            const byte ethernetPriority = 4;

            if (support.CellularNetwork)
            {
                string serverAddress = _memoryMapService.GetParam<CpxCellularNetworkPrimaryServerAddress>(config).Value;
                string serverPort = _memoryMapService.GetParam<CpxCellularNetworkPrimaryServerPortNumber>(config).Value;
                byte priority;
                bool isActive;
                // With priorities, the address and port are still copied but do not decide
                // activity, so a priority of 2 with an empty address yields an active channel with
                // empty server fields.
                if (support.ChannelPriorities)
                {
                    priority = _memoryMapService.GetParam<CpxCellularNetworkPriority>(config).Value;
                    isActive = priority > 0;
                }
                else
                {
                    priority = gprsPriority;
                    isActive = !string.IsNullOrEmpty(serverAddress) && !string.IsNullOrEmpty(serverPort);
                }

                if (isActive)
                {
                    // The backup server is marked active only when its address is non-empty, and
                    // its port is read either way.
                    string addressBackup = _memoryMapService.GetParam<CpxGprsServerBackupAddress>(config).Value;
                    _device.ChannelTypes.Add(new CellularNetworkChannel
                    {
                        Priority = priority,
                        PrimaryServer = new ServerBaseInfo
                        {
                            IsActive = true,
                            Address = serverAddress,
                            Port = serverPort,
                        },
                        BackupServer = new ServerBaseInfo
                        {
                            IsActive = !string.IsNullOrEmpty(addressBackup),
                            Address = addressBackup,
                            Port = _memoryMapService.GetParam<CpxGprsServerBackupPortNumber>(config).Value,
                        }
                    });
                }
            }
            if (support.SmsMode)
            {
                string serverPhoneNumber = _memoryMapService.GetParam<CpxPrimaryServerPhoneNumber>(config).Value;
                byte priority;
                bool isActive;
                if (support.ChannelPriorities)
                {
                    priority = _memoryMapService.GetParam<CpxSmsPriority>(config).Value;
                    isActive = priority > 0;
                }
                else
                {
                    priority = smsPriority;
                    isActive = !string.IsNullOrEmpty(serverPhoneNumber);
                }

                if (isActive)
                {
                    // SMS entries carry only phone numbers, and the backup number is copied even
                    // when it is empty.
                    _device.ChannelTypes.Add(new SmsModeChannel
                    {
                        Priority = priority,
                        PrimaryServer = new SmsModeServerBaseInfo
                        {
                            PhoneNumber = serverPhoneNumber,
                        },
                        BackupServer = new SmsModeServerBaseInfo
                        {
                            PhoneNumber = _memoryMapService.GetParam<CpxBackupServerPhoneNumber>(config).Value,
                        }
                    });
                }
            }
            if (support.Wifi)
            {
                string serverAddress = _memoryMapService.GetParam<CpxWiFiPrimaryServerAddress>(config).Value;
                string serverPort = _memoryMapService.GetParam<CpxWiFiPrimaryServerPortNumber>(config).Value;
                byte priority;
                bool isActive;
                if (support.ChannelPriorities)
                {
                    priority = _memoryMapService.GetParam<CpxWifiPriority>(config).Value;
                    isActive = priority > 0;
                }
                else
                {
                    priority = wifiPriority;
                    isActive = !string.IsNullOrEmpty(serverAddress) && !string.IsNullOrEmpty(serverPort);
                }

                if (isActive)
                {
                    string addressBackup = _memoryMapService.GetParam<CpxWiFiBackupServerAddress>(config).Value;
                    _device.ChannelTypes.Add(new WifiChannel
                    {
                        Priority = priority,
                        PrimaryServer = new ServerBaseInfo
                        {
                            IsActive = true,
                            Address = serverAddress,
                            Port = serverPort,
                        },
                        BackupServer = new ServerBaseInfo
                        {
                            IsActive = !string.IsNullOrEmpty(addressBackup),
                            Address = addressBackup,
                            Port = _memoryMapService.GetParam<CpxWiFiBackupServerPortNumber>(config).Value,
                        }
                    });
                }
            }
            if (support.Ethernet)
            {
                string serverAddress = _memoryMapService.GetParam<CpxEthernetPrimaryServerAddress>(config).Value;
                string serverPort = _memoryMapService.GetParam<CpxEthernetPrimaryServerPortNumber>(config).Value;
                byte priority;
                bool isActive;
                if (support.ChannelPriorities)
                {
                    priority = _memoryMapService.GetParam<CpxEthernetPriority>(config).Value;
                    isActive = priority > 0;
                }
                else
                {
                    priority = ethernetPriority;
                    isActive = !string.IsNullOrEmpty(serverAddress) && !string.IsNullOrEmpty(serverPort);
                }

                if (isActive)
                {
                    string addressBackup = _memoryMapService.GetParam<CpxEthernetBackupServerAddress>(config).Value;
                    _device.ChannelTypes.Add(new EthernetChannel
                    {
                        Priority = priority,
                        PrimaryServer = new ServerBaseInfo
                        {
                            IsActive = true,
                            Address = serverAddress,
                            Port = serverPort,
                        },
                        BackupServer = new ServerBaseInfo
                        {
                            IsActive = !string.IsNullOrEmpty(addressBackup),
                            Address = addressBackup,
                            Port = _memoryMapService.GetParam<CpxEthernetBackupServerPortNumber>(config).Value,
                        }
                    });
                }
            }
        }

        #endregion Methods
    }
}
