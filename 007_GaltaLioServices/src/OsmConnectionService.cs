/*
 * Runs each OSM-channel operation (configuration read and write, event history, firmware update,
 * smart-device read, write and refresh) by filling an OsmClientActions set of callbacks, starting
 * an OsmCommandClient task and blocking the caller in a 100 ms polling loop. The loop ends when
 * the Finished callback clears a local wait flag or when _stepTimeout is set. The callbacks run on
 * the client's side and write into locals captured by the lambdas. After the loop a captured
 * exception is rethrown first, and a cancellation is turned into OperationCanceledException.
 * _stepTimer, _stepTimeout and _osmCommandClient are instance fields that every operation replaces
 * or resets, and Alive callbacks restart the timer.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;
using System.Timers;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Exceptions;
using GaltaLio.Interfaces;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services.ConnectionService;
using GaltaLio.Services.OsmCommandClient;
using GaltaLio.Tcl.Domain.Actions;
using Resx = GaltaLio.Resources.Resource;
using GaltaLio.Services.SerializationServices;
using GaltaLio.Tcl.Domain.Configuration;
using GaltaLio.Utils;
using NLog;
using System.Collections;
using System.Linq;
using GaltaLio.Core.Network;
using GaltaLio.Domain.Snap;
using GaltaLio.Domain.Device.CpxDevice;
using Timer = System.Timers.Timer;

namespace GaltaLio.Services
{
    /// <summary>
    /// Implements IConnectionService for the OSM channel. Read, write, history, firmware and
    /// smart-device read, write and refresh operations are implemented; every other interface
    /// member throws NotSupportedException.
    /// </summary>
    public class OsmConnectionService : IConnectionService
    {
        #region Properties

        private readonly IDeviceService _deviceService;
        private readonly IMemoryMapService _memoryMapService;
        private readonly IUserService _userService;
        private readonly IAppConfigurationService _appSettings;
        private readonly ISnapService _snapService;
        private readonly ISmartDeviceService _smartDeviceService;
        private readonly IWirelessDeviceService _wirelessDeviceService;
        private readonly IFirmwareService _firmwareService;
        private readonly Logger _logger;

        #endregion


        #region Constructors

        /// <summary>
        /// cryptographyService is accepted but not stored. The initial timer uses TimeoutStep and
        /// is wired to TimeoutOccured, so _stepTimer is not null before any operation runs; each
        /// operation then assigns its own Timer before calling RestartTimer.
        /// </summary>
        public OsmConnectionService(IDeviceService deviceService, IMemoryMapService memoryMapService,
            IWirelessDeviceService wirelessDeviceService, IUserService userService,
            ICryptographyService cryptographyService, IAppConfigurationService appSettings, ISnapService snapService, ISmartDeviceService smartDeviceService,
            IFirmwareService firmwareService)
        {
            _deviceService = deviceService;
            _memoryMapService = memoryMapService;
            _userService = userService;
            _appSettings = appSettings;
            _snapService = snapService;
            _smartDeviceService = smartDeviceService;
            _wirelessDeviceService = wirelessDeviceService;
            _firmwareService = firmwareService;
            _logger = LogManager.GetCurrentClassLogger();


            _stepTimer = new Timer(TimeoutStep);
            _stepTimer.Elapsed += new ElapsedEventHandler(TimeoutOccured);
        }

        #endregion


        #region Public methods

        /// <summary>
        /// Reads the panel's configuration, users, wired and wireless devices and hardware modules
        /// through one client session, then builds an IDevice from the pieces the callbacks
        /// collected. Exceptions and cancellation are rethrown only after TryDoingAction has ended
        /// the connection.
        /// </summary>
        public IDevice ReadConfiguration(ReadMemoryInputModel inputModel)
        {
            // Stays null and is returned as null if the loop ends by timeout without Finished
            // having reported an error or a cancellation.
            IDevice device = null;

            DeviceAttributesSet deviceAttributes = null;
            bool isCancelled = false;
            Exception exception = null;

            TryDoingAction(() =>
            {
                // An empty serial number is replaced by "0", so the client is never given an empty
                // serial string. The same defaulting appears in every operation.
                var osmParams = _appSettings.GetOsmConnectionParams();
                if (String.IsNullOrEmpty(osmParams.SerialNumber))
                    osmParams.SerialNumber = "0";

                Config config = new Config();
                // This default survives only until OnDeviceAttributes runs; after that it holds
                // the type of the resolved device.
                DeviceType deviceType = DeviceType.CPX; //Try to assure the deviceType is CpxType wich is the best option for the 99% of cases

                DeviceModules deviceModules = new DeviceModules();

                ICollection<User> users = new List<User>();

                DevicesSet devices = new DevicesSet();
                ICollection<WirelessDevice> wirelessInputs = new List<WirelessDevice>();
                ICollection<WirelessDevice> remoteControllers = new List<WirelessDevice>();
                ICollection<WirelessDevice> wirelessOutputs = new List<WirelessDevice>();

                // Cleared only by the Finished callback; together with _stepTimeout it controls
                // the polling loop below.
                bool wait = true;

                IDevice connectedDevice = null;
                
                OsmClientActions actions = new OsmClientActions();
                actions.UpdateStep = inputModel.ConnectionFeedback.UpdateStepNumber;
                actions.ChangeProgressValue = inputModel.ConnectionFeedback.ChangeProgressValue;

                // The client calls this with the panel's attribute set. The callback stores the
                // set for later callbacks, resolves the matching IDevice through GetDevice,
                // switches deviceType, updates the UI step list for that device and hands the
                // device back to the client.
                actions.OnDeviceAttributes = (attributes) =>
                {
                    deviceAttributes = attributes;
                    connectedDevice = GetDevice(attributes);
                    deviceType = connectedDevice.Type;
                    inputModel.ConnectionFeedback.UpdateDeviceSteps(connectedDevice);
                    return connectedDevice;
                };
                
                actions.OnGetOsmData = (ex) =>
                {
                    // .Result blocks the thread that invokes this callback until the UI-side
                    // feedback task returns the OSM data.
                    return GetOsmData(ex, inputModel.ConnectionFeedback.GetOsmData).Result;
                };

                actions.OnGetOsmPassword = () =>
                {
                    return GetOsmPassword(inputModel.ConnectionFeedback.GetOsmPassword).Result;
                };

                // The lambda reads deviceType when it runs, not when it is created, so the
                // attributes callback must come first for the right type to be used. When
                // cancelled is true, config stays the empty Config created above.
                actions.OnConfigRead = (configData, cancelled) =>
                {
                    if (!cancelled)
                    {
                        // Configuration data is deserialized with the deviceType the attributes
                        // report.
                        config = _memoryMapService.Deserialize(configData, false, deviceType);
                    }
                };

                actions.OnGetDevices = (info) =>
                {
                    devices = info;
                };

                actions.OnGetWirelessDevices = (info) =>
                {
                    var wirelessDevices = _wirelessDeviceService.ConvertToWirelessDevices(info);
                    // Each converted device is tested separately for input and output. A device
                    // for which both tests pass lands in both lists, and one that passes neither
                    // is dropped. Example: three devices, with only the second an output, give two
                    // inputs and one output.
                    wirelessInputs = wirelessDevices.Where((w) => _wirelessDeviceService.IsInput(w)).ToList();
                    wirelessOutputs = wirelessDevices.Where((w => _wirelessDeviceService.IsOutput(w))).ToList();
                };

                actions.OnGetKeyfobs = (info) =>
                {
                    remoteControllers = _wirelessDeviceService.ConvertToWirelessDevices(info);
                };

                actions.OnGetHWModules = (modules) =>
                {
                    // A null module list leaves the empty DeviceModules created above, so
                    // device.Modules is never assigned null here.
                    if (modules is not null)
                        deviceModules = modules;
                };

                // Uses deviceAttributes, so it depends on OnDeviceAttributes having run before. If
                // nvTableData is null, users stays the empty list. The "as" cast passes null when
                // the resolved device is not an ICpxDevice.
                actions.OnGetUsers = (nvTableData) =>
                {
                    // The panel serial read here is the key the user table is decoded with.
                    var serialNumber = deviceAttributes.Value(DeviceInfo.ScmdIdSerial);

                    if (nvTableData != null)
                    {
                        users = _userService.DeserializeUsersFromNVTable(nvTableData, deviceAttributes.Value(DeviceInfo.NvNumUsers), serialNumber, connectedDevice as ICpxDevice);
                        _logger.Info("Deserialized users: " + users.Count);
                    }
                };

                actions.CancelToken = inputModel.Token;

                // The only place that ends the wait normally. It records whether the session was
                // cancelled and any error the client reports.
                actions.Finished = (cancelled, ex) =>
                {
                    isCancelled = cancelled;
                    exception = ex;
                    wait = false;
                };

                actions.OnGetServiceCode = () => inputModel.ServiceCode;

                // Each alive signal from the client restarts the step timer, so only a silence
                // longer than the timer interval counts as a timeout.
                actions.Alive = () =>
                {
                    RestartTimer();
                };

                // A fresh 60-second auto-reset timer is created for this session and started by
                // RestartTimer, which also clears a stale _stepTimeout from an earlier session.
                _stepTimer = new Timer(60000.0);
                _stepTimer.AutoReset = true;
                RestartTimer();

                // Read mode needs neither write parameters nor a target device, so both are null.
                CreateOSMClientThread(actions, OsmClientWorkingMode.Read, osmParams, null, null);
                // Set on the new client after its task has been started, overriding the default
                // false passed in by CreateOSMClientThread.
                _osmCommandClient.AskForOsmData = inputModel.IsFirstTryConnection;

                // Polls every 100 ms instead of awaiting, so the calling thread stays blocked for
                // the whole session.
                while (wait && !_stepTimeout)
                {
                    Thread.Sleep(100);
                }

                // The device is built only for a session that ended without error and without
                // cancellation.
                if (!isCancelled && exception is null)
                {
                    try
                    {
                        // Panels that support SnapL get their device list passed straight from
                        // devices.Items, and the wireless lists are not used. Other panels get the
                        // separate wireless input, keyfob and siren lists instead.
                        if (connectedDevice.Properties.Support.SnapL)
                        {
                            device = _deviceService.CreateNewDevice(new CreateNewDeviceInputData()
                            {
                                DeviceType = deviceType,
                                AuthorizationType = AuthorizationType.Admin,
                                SerialNumber = deviceAttributes.Value(DeviceInfo.ScmdIdSerial),
                                Firmware = deviceAttributes.Value(DeviceInfo.FirmwareVersion),
                                Hardware = deviceAttributes.Value(DeviceInfo.ScmdIdProdId),
                                Config = config,
                                Users = users,
                            }, devices.Items);
                        }
                        else
                        {
                            device = _deviceService.CreateNewDevice(new CreateNewDeviceInputData()
                            {
                                DeviceType = deviceType,
                                AuthorizationType = AuthorizationType.Admin,
                                SerialNumber = deviceAttributes.Value(DeviceInfo.ScmdIdSerial),
                                Firmware = deviceAttributes.Value(DeviceInfo.FirmwareVersion),
                                Hardware = deviceAttributes.Value(DeviceInfo.ScmdIdProdId),
                                Config = config,
                                WirelessDevices = wirelessInputs,
                                RemoteControllers = remoteControllers,
                                Sirens = wirelessOutputs,
                                Users = users,
                            });
                        }

                        // Modules are attached after creation because the creation input data
                        // carries no module field.
                        device.Modules = deviceModules;
                    }
                    catch (Exception ex)
                    {
                        // Captured so it is rethrown outside TryDoingAction, after the connection
                        // has ended.
                        exception = ex;
                    }
                }
            });

            // An error takes precedence over cancellation, so a cancelled session that also
            // reported an exception surfaces as that exception.
            if (exception is not null)
                throw exception;

            if (isCancelled)
                throw new OperationCanceledException();


            return device;
        }

        /// <summary>
        /// Lets the synchronous callbacks block on an async UI function. The callers take .Result,
        /// which waits on the calling thread.
        /// </summary>
        private async Task<OsmDataModel> GetOsmData(Exception ex, Func<Exception, Task<OsmDataModel>> dataFunc)
        {
            return await dataFunc(ex);
        }

        private async Task<string> GetOsmPassword(Func<Task<string>> passwordFunc)
        {
            return await passwordFunc();
        }

        /// <summary>
        /// Method to get the Device Basic Info of OSM using the communication aproach with old DevicesSet and Config
        /// </summary>
        /// <param name="attributes"></param>
        /// <returns></returns>
        private DeviceBasicInfo GetDeviceBasicInfo(DeviceAttributesSet attributes)
        {
            // Firmware and product id come from the attribute set as hex strings and are converted
            // to unsigned integers before being looked up in the firmware service.
            uint fwVersion = Converters.HexToUInt(attributes.GetStr(DeviceInfo.FirmwareVersion));
            uint hwVersion = Converters.HexToUInt(attributes.GetStr(DeviceInfo.ScmdIdProdId));
            string serialNumber = attributes.GetStr(DeviceInfo.ScmdIdSerial);
            // Int32.Parse expects a plain decimal string, so a missing or non-numeric FIFO
            // attribute throws a FormatException from inside the attributes callback.
            int fifoVersion = Int32.Parse(attributes.GetStr(DeviceInfo.ScmdIdEfifoVersion)); //FifoNumber from the connected device is needed

            // The serial is converted from hex to a number and back to a decimal string. The
            // version numbers go through GetFirmware and then ParseVersionNumber.
            return new DeviceBasicInfo()
            {
                SerialNumber = Converters.HexToUInt(serialNumber).ToString(),
                HardwareVersion = _firmwareService.ParseVersionNumber(_firmwareService.GetFirmware(hwVersion)),
                FirmwareVersion = _firmwareService.ParseVersionNumber(_firmwareService.GetFirmware(fwVersion)),
                FifoVersion = fifoVersion
            };
        }

        /// <summary>
        /// Writes the selected parts of inputModel.Device to the panel, after checking the panel's
        /// firmware against the device's minimum recommended version.
        /// </summary>
        public void WriteConfiguration(WriteMemoryInputModel inputModel, DateTime? dateTime = null)
        {
            DeviceAttributesSet deviceAttributes = null;
            bool isCancelled = false;
            Exception exception = null;

            TryDoingAction(() =>
            {
                var osmParams = _appSettings.GetOsmConnectionParams();
                if (String.IsNullOrEmpty(osmParams.SerialNumber))
                    osmParams.SerialNumber = "0";

                bool wait = true;

                OsmClientActions actions = new OsmClientActions();
                actions.UpdateStep = inputModel.ConnectionFeedback.UpdateStepNumber;
                actions.ChangeProgressValue = inputModel.ConnectionFeedback.ChangeProgressValue;
                // Unlike the read path, this operation also gives the client the UI's
                // writing-configuration notification.
                actions.IsWritingConfiguration = inputModel.ConnectionFeedback.IsWritingConfiguration;

                actions.OnDeviceAttributes = (attributes) =>
                {
                    deviceAttributes = attributes;
                    IDevice device = GetDevice(attributes);
                    // The firmware check runs only when the resolved device declares a minimum
                    // recommended version. CheckFirmwareVersion is awaited synchronously through
                    // .Result.
                    if (!string.IsNullOrEmpty(device.Properties.MinimumRecommendedFirmwareVersion))
                    {
                        string firmwareVersion = attributes.GetStr(DeviceInfo.FirmwareVersion);
                        bool isFirmwareVersionSupported = inputModel.ConnectionFeedback.CheckFirmwareVersion(firmwareVersion, device).Result;
                        if (!isFirmwareVersionSupported)
                        {
                            // The exception is thrown from within the callback the client invokes,
                            // not on the thread that is polling.
                            throw new FirmwareIncompatibleException();
                        }
                    }

                    return device;
                };
                actions.OnGetOsmData = (ex) =>
                {
                    return GetOsmData(ex, inputModel.ConnectionFeedback.GetOsmData).Result;
                };

                actions.OnGetOsmPassword = () =>
                {
                    return GetOsmPassword(inputModel.ConnectionFeedback.GetOsmPassword).Result;
                };

                // Received modules are stored directly on the device being written, so the
                // caller's device object is changed by this operation.
                actions.OnGetHWModules = (modules) =>
                {
                    if (modules is not null)
                        inputModel.Device.Modules = modules;
                };

                actions.OnGetServiceCode = () => inputModel.ServiceCode;

                actions.CancelToken = inputModel.Token;

                actions.Finished = (cancelled, ex) =>
                {
                    isCancelled = cancelled;
                    exception = ex;
                    wait = false;
                };

                actions.Alive = () =>
                {
                    RestartTimer();
                };

                // The PIN and serial come from the stored OSM parameters. Date and time writing is
                // disabled, and the users, devices, configuration and re-read flags are copied
                // from the input model.
                DeviceWriteParams writeParams = new DeviceWriteParams()
                {
                    operation = ReadWriteOperation.Write,
                    strPIN = osmParams.AccessCode,
                    strSerialNumberOrPhone = osmParams.SerialNumber,
                    // Datetime
                    dateTimeValue = null,
                    writeDateTime = false,
                    // Attributes
                    writeUsers = inputModel.WriteUserRelated,
                    writeWirelessDevices = inputModel.WriteDevices,
                    writeConfiguration = inputModel.WriteConfig,
                    configurationReReadSkip = inputModel.ConfigurationReReadSkip
                };

                _stepTimer = new Timer(60000.0);
                _stepTimer.AutoReset = true;
                RestartTimer();

                // Write mode is the only mode that receives both write parameters and the device
                // whose data is sent.
                CreateOSMClientThread(actions, OsmClientWorkingMode.Write, osmParams, writeParams, inputModel.Device);
                _osmCommandClient.AskForOsmData = inputModel.IsFirstTryConnection;
                while (wait && !_stepTimeout)
                {
                    Thread.Sleep(100);
                }
            });

            if (exception is not null)
            {
                throw exception;
            }

            if (isCancelled)
            {
                throw new OperationCanceledException();
            }
        }

        /// <summary>
        /// Streams event history from the panel. Sectors and history info are passed straight to
        /// the input model's callbacks, and basic device info is reported as soon as the attributes
        /// arrive.
        /// </summary>
        public void ReadEventsHistory(ReadHistoryInputModel inputModel)
        {
            IDevice connectedDevice = null;
            DeviceAttributesSet deviceAttributes = null;

            bool isCancelled = false;
            Exception exception = null;

            TryDoingAction(() =>
            {
                var osmParams = _appSettings.GetOsmConnectionParams();
                if (String.IsNullOrEmpty(osmParams.SerialNumber))
                    osmParams.SerialNumber = "0";

                bool wait = true;

                OsmClientActions actions = new OsmClientActions();
                actions.UpdateStep = inputModel.ConnectionFeedback.UpdateStepNumber;
                actions.ChangeProgressValue = inputModel.ConnectionFeedback.ChangeProgressValue;
                actions.OnDeviceAttributes = (attributes) =>
                {
                    deviceAttributes = attributes;
                    connectedDevice = GetDevice(attributes);

                    // The basic info is parsed from the raw attributes, and its Type is then taken
                    // from the resolved device, because the attributes alone do not set it.
                    var deviceBasicInfo = GetDeviceBasicInfo(attributes);
                    deviceBasicInfo.Type = connectedDevice.Type;

                    // The null-conditional call makes this notification optional for callers.
                    inputModel.OnDeviceBasicInfoReceived?.Invoke(deviceBasicInfo);

                    return connectedDevice;
                };
                actions.OnGetOsmData = (ex) =>
                {
                    return GetOsmData(ex, inputModel.ConnectionFeedback.GetOsmData).Result;
                };
                actions.OnGetOsmPassword = () =>
                {
                    return GetOsmPassword(inputModel.ConnectionFeedback.GetOsmPassword).Result;
                };
                // The client supplies its OSM version, which is cast to int before the device
                // service looks up the page size.
                actions.GetEfifoSyslogPageSize = (osmVersion) => _deviceService.GetEfifoSyslogPageSize((int)osmVersion);
                actions.OnHistorySectorReceived = inputModel.OnHistorySectorReceived;
                actions.OnHistoryInfoReceived = inputModel.OnHistoryInfoReceived;

                actions.Finished = (cancelled, ex) =>
                {
                    isCancelled = cancelled;
                    exception = ex;
                    wait = false;
                };

                actions.CancelToken = inputModel.Token;
                actions.Alive = () =>
                {
                    RestartTimer();
                };

                // History uses a single 180-second timer that does not repeat. Alive signals
                // restart it, so the session times out only after three minutes of silence.
                _stepTimer = new Timer(180000.0);
                _stepTimer.AutoReset = false;
                RestartTimer();

                // Unlike the other operations, the first-try flag is passed into the client's
                // constructor here rather than being set after the task starts.
                CreateOSMClientThread(actions, OsmClientWorkingMode.History, osmParams, null, null, null, inputModel.IsFirstTryConnection);

                while (wait && !_stepTimeout)
                {
                    Thread.Sleep(100);
                }
            });

            if (exception is not null)
            {
                throw exception;
            }

            if (isCancelled)
            {
                throw new OperationCanceledException();
            }
        }

        /// <summary>
        /// Sends firmware to the panel from either a single firmware file or a firmware pack,
        /// choosing the image once the panel's attributes are known.
        /// </summary>
        public void UpdateFirmware(FirmwareUpdateInputModel inputModel)
        {
            DeviceAttributesSet deviceAttributes = null;
            bool isCancelled = false;
            Exception exception = null;

            TryDoingAction(() =>
            {
                var osmParams = _appSettings.GetOsmConnectionParams();
                if (String.IsNullOrEmpty(osmParams.SerialNumber))
                    osmParams.SerialNumber = "0";

                bool wait = true;
                // Starts as the raw firmware file; in the pack case the attributes callback
                // replaces it with the image matching the panel.
                byte[] dataFileData = inputModel.FirmwareData;

                OsmClientActions actions = new OsmClientActions();
                actions.UpdateStep = inputModel.ConnectionFeedback.UpdateStepNumber;
                actions.ChangeProgressValue = inputModel.ConnectionFeedback.ChangeProgressValue;

                actions.OnDeviceAttributes = (attributes) =>
                {
                    deviceAttributes = attributes;
                    IDevice device = GetDevice(attributes);
                    // Without a pack, the version embedded in the file is checked against the
                    // device's minimum recommended version. With a pack, the image is chosen by
                    // the panel's FwCode attribute.
                    if (inputModel.FirmwarePack is null) //Case of using a firmwareFile
                    {
                        if (device != null && !string.IsNullOrEmpty(device.Properties.MinimumRecommendedFirmwareVersion))
                        {
                            var hexFwVersion = _firmwareService.GetFirmwareVersion(dataFileData);
                            bool isFirmwareVersionSupported = inputModel.ConnectionFeedback.CheckFirmwareVersion(hexFwVersion, device).Result;

                            if (!isFirmwareVersionSupported)
                            {
                                throw new FirmwareIncompatibleException();
                            }
                        }
                    }
                    else //Case of using a firmwarePack
                    {
                        var updateCodeHex = attributes.GetStr(DeviceInfo.FwCode);

                        // If the pack holds no image for the panel's code, the null-coalescing
                        // throw raises FirmwareUpdateException and the update stops inside the
                        // callback.
                        var firmwareFileDataObtained = inputModel.FirmwarePack.FirmwareFileDataByReferenceKey(updateCodeHex);
                        dataFileData = firmwareFileDataObtained ?? throw new FirmwareUpdateException(false, true);
                    }

                    return device;
                };

                // The lambda returns the captured variable when it is called, so it returns the
                // pack image chosen in the attributes callback, not the value passed at
                // construction.
                actions.OnGetFirmwareUpdateData = () => dataFileData;

                actions.OnGetOsmData = (ex) =>
                {
                    return GetOsmData(ex, inputModel.ConnectionFeedback.GetOsmData).Result;
                };

                actions.OnGetOsmPassword = () =>
                {
                    return GetOsmPassword(inputModel.ConnectionFeedback.GetOsmPassword).Result;
                };

                actions.Finished = (cancelled, ex) =>
                {
                    isCancelled = cancelled;
                    exception = ex;
                    wait = false;
                };

                actions.CancelToken = inputModel.Token;
                actions.Alive = () =>
                {
                    RestartTimer();
                };

                actions.OnGetFirmwareUpdateCode = () => inputModel.FirmwareCode;

                _stepTimer = new Timer(60000.0)
                {
                    AutoReset = true
                };

                RestartTimer();
                // firmwareData receives the value dataFileData holds at this moment, which is the
                // file data or null before the attributes callback runs. The pack image reaches
                // the client only through OnGetFirmwareUpdateData.
                CreateOSMClientThread(actions, OsmClientWorkingMode.Firmware, osmParams, null, device: inputModel.Device, firmwareData: dataFileData);
                _osmCommandClient.AskForOsmData = inputModel.IsFirstTryConnection;

                while (wait && !_stepTimeout)
                {
                    Thread.Sleep(100);
                }
            });

            if (exception is not null)
                throw exception;

            if (isCancelled)
                throw new OperationCanceledException();
        }

        /// <summary>
        /// This member and the other interface members that throw NotSupportedException have no OSM
        /// implementation in this class.
        /// </summary>
        public void RestoreDefaults(WriteMemoryInputModel inputModel)
        {
            throw new NotSupportedException();
        }

        public KeeloqFrameSBase GetWirelessDeviceSerialNumber(ConnectionInputModel inputModel)
        {
            throw new NotSupportedException();
        }

        public void RegisterWirelessDevice(ConnectionInputModel inputModel, WirelessDeviceBase wirelessDeviceBase)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Stores the connection parameters that every operation later reads back through
        /// GetOsmConnectionParams.
        /// </summary>
        public void SetOsmParams(OsmDeviceConnection osmDeviceConnection)
        {
            _appSettings.SetOsmConnectionParams(osmDeviceConnection);
        }

        #endregion


        #region Private methods

        #region Communication flow

        /// <summary>
        /// Runs the action, logs any exception and rethrows all but cancellation, and always calls EndConnection; the
        /// callers report failure through their captured exception and isCancelled variables, not
        /// through the return value.
        /// </summary>
        private bool TryDoingAction(Action action)
        {
            bool retValue = false;
            try
            {
                // The action contains the whole session, including the polling loop, so this call
                // returns only after the session has finished or timed out.
                action();

                retValue = true;
            }
            catch (OperationCanceledException)
            {
                // A cancellation thrown by the action is logged and not rethrown; callers report
                // cancellation through their isCancelled flag instead.
                _logger.Error(Resx.OperationWasCancelled);
            }
            catch (Exception ex)
            {
                _logger.Error(ex.Message);
                throw;
            }
            finally
            {
                // Runs whether the action succeeded, was cancelled or threw.
                EndConnection();
            }

            return retValue;
        }

        /// <summary>
        /// This is the parameterless overload. C# prefers it over the public EndConnection(bool)
        /// with its default argument, so TryDoingAction never reaches the public method that throws
        /// NotSupportedException.
        /// </summary>
        private void EndConnection()
        {
        }

        /// <summary>
        /// Shared by all operations; each operation assigns a new Timer before restarting it.
        /// </summary>
        private Timer _stepTimer;
        /// <summary>
        /// Written by TimeoutOccured and by RestartTimer, and read by every polling loop as its
        /// second exit condition.
        /// </summary>
        private bool _stepTimeout;
        private const int TimeoutStep = 60000;//60s
        private const int TimeoutHistory = 180000;//3 min
        private Thread _osmClientThread;
        private OsmCommandClient.OsmCommandClient _osmCommandClient;
        /// <summary>
        /// Replaced with a new source each time a client task is created.
        /// </summary>
        private CancellationTokenSource _threadAnswerToken = new CancellationTokenSource();

        /// <summary>
        /// Marks the session as timed out, then stops and disposes the timer that fired.
        /// </summary>
        void TimeoutOccured(object obj, ElapsedEventArgs e)
        {
            _stepTimeout = true;
            _stepTimer.Stop();
            _stepTimer.Dispose();
        }

        /// <summary>
        /// Clears the timeout flag and then restarts the countdown from its full interval. Stopping
        /// first resets the time already elapsed.
        /// </summary>
        void RestartTimer()
        {
            _stepTimeout = false;
            _stepTimer.Stop();
            _stepTimer.Start();
        }

        /// <summary>
        /// Shuts down any previous client before building the new one with the given callbacks,
        /// mode, parameters, optional device and firmware data. It then runs the client's
        /// ThreadTask on a new Task.
        /// </summary>
        private void CreateOSMClientThread(OsmClientActions actions, OsmClientWorkingMode threadWorkingMode, OsmDeviceConnection gprs, DeviceWriteParams writeParams, IDevice device, byte[] firmwareData = null, bool isFirstTryConnection = false)
        {
            // The null-conditional calls skip shutdown on the first session, when no client exists
            // yet.
            _osmCommandClient?.Terminate();
            _osmCommandClient?.ThreadTaskStop();

            _osmCommandClient = new OsmCommandClient.OsmCommandClient(actions, gprs, writeParams, device, firmwareData, threadWorkingMode, _snapService, _memoryMapService, _threadAnswerToken);
            _osmCommandClient.AskForOsmData = isFirstTryConnection;
            _threadAnswerToken = new CancellationTokenSource();
            // The Task is created unstarted and begins only at Start. Its token can stop it from
            // starting if the token is cancelled before Start runs.
            Task task = new(_osmCommandClient.ThreadTask, _threadAnswerToken.Token);
            task.Start();
        }

        /// <summary>
        /// Method to get the already used device or creates one using the inputs needed from the OSM
        /// </summary>
        /// <param name="attributes"></param>
        /// <returns></returns>
        private IDevice GetDevice(DeviceAttributesSet attributes)
        {
            // Four attribute strings are read in order and passed to GetDeviceUsingBasicInfo under
            // these names, with true as the last argument.
            var vendor = attributes.GetStr(DeviceInfo.ScmdIdProdId);
            var product = attributes.GetStr(DeviceInfo.ScmdIdProdVer);
            var boardVersion = attributes.GetStr(DeviceInfo.ScmdIdSnapSoftModules);
            var applicationVersion = attributes.GetStr(DeviceInfo.ScmdIdFlashSize);

            return _deviceService.GetDeviceUsingBasicInfo(vendor, product, boardVersion, applicationVersion, true);
        }

        #endregion Communication flow

        #region Connection Steps

        public ConnectionSteps GetConnectionSteps(ConnectionTaskType taskType, IDevice device = null)
        {
            // Step lists come from the shared helper with the OSM channel, so the UI shows the
            // steps that match this connection type.
            var steps = ConnectionStepsHelper.GetConnectionSteps(ConnectionStepsHelper.ConnectionChannel.OSM, taskType, device);

            return steps;
        }

        #endregion

        #region Smart device

        /// <summary>
        /// Reads one smart device's sections, chosen by id, and returns them. advancedParams is not
        /// passed to the client.
        /// </summary>
        public ICollection<SectionValue> ReadSmartDeviceData(ReadMemoryInputModel inputModel, uint id, ICollection<int> advancedParams)
        {
            bool isCancelled = false;
            Exception exception = null;

            // Declared outside the action, unlike in the configuration operations; it is still
            // cleared only by Finished.
            bool wait = true;

            // Stays an empty list if OnGetSmartDevice never runs before the loop ends.
            ICollection<SectionValue> result = new List<SectionValue>();

            TryDoingAction(() =>
            {
                var osmParams = _appSettings.GetOsmConnectionParams();
                if (String.IsNullOrEmpty(osmParams.SerialNumber))
                    osmParams.SerialNumber = "0";

                OsmClientActions actions = new OsmClientActions();
                actions.UpdateStep = inputModel.ConnectionFeedback.UpdateStepNumber;
                actions.ChangeProgressValue = inputModel.ConnectionFeedback.ChangeProgressValue;
                actions.CancelToken = inputModel.Token;
                actions.OnDeviceAttributes = (attributes) =>
                {
                    var device = GetDevice(attributes);
                    return device;
                };
                actions.OnGetSmartDevice = (sections) =>
                {
                    result = sections;
                };
                actions.OnGetOsmData = (ex) =>
                {
                    return GetOsmData(ex, inputModel.ConnectionFeedback.GetOsmData).Result;
                };
                actions.OnGetOsmPassword = () =>
                {
                    return GetOsmPassword(inputModel.ConnectionFeedback.GetOsmPassword).Result;
                };
                actions.Finished = (cancelled, ex) =>
                {
                    isCancelled = cancelled;
                    exception = ex;
                    wait = false;
                };

                actions.Alive = () =>
                {
                    RestartTimer();
                };

                _stepTimer = new Timer(60000.0);
                _stepTimer.AutoReset = true;
                RestartTimer();
                CreateOSMClientThread(actions, OsmClientWorkingMode.SmartRead, osmParams, null, null);
                // The target id and mode are set on the client after its task has started.
                _osmCommandClient.SmartDeviceSingleRead = id;
                _osmCommandClient.Mode = inputModel.Mode;
                _osmCommandClient.AskForOsmData = inputModel.IsFirstTryConnection;

                while (wait && !_stepTimeout)
                {
                    Thread.Sleep(100);
                }
            });

            if (exception is not null)
                throw exception;

            if (isCancelled)
                throw new OperationCanceledException();

            return result;
        }
        
        /// <summary>
        /// Writes the given sections to a smart device. Hardware modules received during the
        /// session are stored on inputModel.Device.
        /// </summary>
        public void WriteSmartDeviceData(WriteMemoryInputModel inputModel, ICollection<SectionValue> deviceSections)
        {
            bool isCancelled = false;
            Exception exception = null;

            bool wait = true;

            TryDoingAction(() =>
            {
                var osmParams = _appSettings.GetOsmConnectionParams();
                if (String.IsNullOrEmpty(osmParams.SerialNumber))
                    osmParams.SerialNumber = "0";

                OsmClientActions actions = new OsmClientActions();

                actions.UpdateStep = inputModel.ConnectionFeedback.UpdateStepNumber;
                actions.ChangeProgressValue = inputModel.ConnectionFeedback.ChangeProgressValue;

                actions.CancelToken = inputModel.Token;
                actions.OnDeviceAttributes = (attributes) =>
                {
                    var device = GetDevice(attributes);
                    return device;
                };

                actions.OnGetHWModules = (modules) =>
                {
                    if (modules is not null)
                        inputModel.Device.Modules = modules;
                };

                actions.OnGetOsmData = (ex) =>
                {
                    return GetOsmData(ex, inputModel.ConnectionFeedback.GetOsmData).Result;
                };

                actions.OnGetOsmPassword = () =>
                {
                    return GetOsmPassword(inputModel.ConnectionFeedback.GetOsmPassword).Result;
                };

                actions.Finished = (cancelled, ex) =>
                {
                    isCancelled = cancelled;
                    exception = ex;
                    wait = false;
                };

                actions.Alive = () =>
                {
                    RestartTimer();
                };

                _stepTimer = new Timer(60000.0);
                _stepTimer.AutoReset = true;
                RestartTimer();

                CreateOSMClientThread(actions, OsmClientWorkingMode.SmartWrite, osmParams, null, null);
                // The sections to write are handed to the client after its task has been started.
                _osmCommandClient.SmartDeviceSingleWrite = deviceSections;
                _osmCommandClient.AskForOsmData = inputModel.IsFirstTryConnection;
                while (wait && !_stepTimeout)
                {
                    Thread.Sleep(100);
                }
            });

            if (exception is not null)
            {
                throw exception;
            }

            if (isCancelled)
            {
                throw new OperationCanceledException();
            }
        }

        #endregion Smart device

        public object RemoveDevices(WriteMemoryInputModel inputModel, ICollection<int> deviceIds, SnapL_DeviceType deviceTypes)
        {
            throw new NotSupportedException();
        }

        public bool WriteSwitchMode(WriteMemoryInputModel inputModel, SnapL_ControlPanelMode newMode, SnapL_DeviceType deviceType)
        {
            throw new NotSupportedException();
        }

        public SmartDevicesDetectModel WritePairUnpairSmart(WriteMemoryInputModel inputModel, SnapL_ControlPanelMode newMode)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Public overload required by the interface. Calls without an argument inside this class
        /// bind to the private parameterless overload instead.
        /// </summary>
        public void EndConnection(bool isSetDiagnosticModeRequest = true)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Refreshes the panel's device list over the OSM channel and converts each received
        /// device's sections into a SmartDevice.
        /// </summary>
        public ICollection<SmartDevice> RefreshSmartDevices(WriteMemoryInputModel inputModel)
        {
            bool isCancelled = false;
            Exception exception = null;
            bool wait = true;
            // If OnGetDevices never runs, the result is built from this initially created set.
            DevicesSet devices = new DevicesSet();

            TryDoingAction(() =>
            {
                var osmParams = _appSettings.GetOsmConnectionParams();
                if (String.IsNullOrEmpty(osmParams.SerialNumber))
                    osmParams.SerialNumber = "0";

                OsmClientActions actions = new OsmClientActions();

                actions.UpdateStep = inputModel.ConnectionFeedback.UpdateStepNumber;
                actions.ChangeProgressValue = inputModel.ConnectionFeedback.ChangeProgressValue;

                actions.CancelToken = inputModel.Token;
                actions.OnDeviceAttributes = (attributes) =>
                {
                    var device = GetDevice(attributes);
                    return device;
                };
                actions.OnGetHWModules = (modules) =>
                {
                    if (modules is not null)
                        inputModel.Device.Modules = modules;
                };
                actions.OnGetOsmData = (ex) =>
                {
                    return GetOsmData(ex, inputModel.ConnectionFeedback.GetOsmData).Result;
                };
                actions.OnGetDevices = (info) =>
                {
                    devices = info;
                };
                actions.OnGetOsmPassword = () =>
                {
                    return GetOsmPassword(inputModel.ConnectionFeedback.GetOsmPassword).Result;
                };

                actions.Finished = (cancelled, ex) =>
                {
                    isCancelled = cancelled;
                    exception = ex;
                    wait = false;
                };

                actions.Alive = () =>
                {
                    RestartTimer();
                };

                _stepTimer = new Timer(60000.0);
                _stepTimer.AutoReset = true;
                RestartTimer();

                CreateOSMClientThread(actions, OsmClientWorkingMode.SmartRefresh, osmParams, null, null);
                _osmCommandClient.AskForOsmData = inputModel.IsFirstTryConnection;

                while (wait && !_stepTimeout)
                {
                    Thread.Sleep(100);
                }
            });

            if (exception is not null)
                throw exception;

            if (isCancelled)
                throw new OperationCanceledException();

            // Runs only after a session that ended without error or cancellation. Each device's
            // sections are converted separately, so the result keeps the panel's device order.
            List<SmartDevice> result = new List<SmartDevice>();
            foreach (var device in devices.Items)
            {
                var smartDevice = _smartDeviceService.CreateSmartDeviceFromSections(device.Sections);
                result.Add(smartDevice);
            }

            return result;
        }

        public T SendAnyPacket<T>(ConnectionInputModel inputModel, T packet) where T : SnapPacketBase
        {
            throw new NotSupportedException();
        }

        public ICollection<string> WriteSmartHomeConfiguation(SmartHomeConfiguration configuration)
        {
            throw new NotSupportedException();
        }

        public void TestSmartHomeScene(ConnectionInputModel inputModel, string sceneName, IEnumerable<TclAction> actions)
        {
            throw new NotSupportedException();
        }

        #endregion
    }
}
