namespace GaltaLio.Services
{
    using GaltaLio.Domain.Connection;
    using GaltaLio.Domain.Device;
    using GaltaLio.Domain.History;
    using GaltaLio.Domain.MemoryMap;
    using GaltaLio.Domain.MemoryMap.Params;
    using GaltaLio.Domain.Modules;
    using GaltaLio.Domain.SmartDevices;
    using GaltaLio.Domain.Snap;
    using GaltaLio.Domain.Snap.Packets;
    using GaltaLio.Domain.SmartTag;
    using GaltaLio.Domain.Users;
    using GaltaLio.Domain.WirelessDevices;
    using GaltaLio.Exceptions;
    using GaltaLio.Factories;
    using GaltaLio.Interfaces;
    using GaltaLio.Models;
    using GaltaLio.Models.Interfaces;
    using GaltaLio.Resources;
    using GaltaLio.Tcl;
    using GaltaLio.Tcl.Domain.Configuration;
    using GaltaLio.Tcl.Domain.MultiData;
    using GaltaLio.Utils;
    using GaltaLio.Utils.BinaryReadersWriters;
    using NLog;
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Threading;
    using System.Threading.Tasks;
    using WiredIO = GaltaLio.Domain.Inputs;
    using WiredOutputs = GaltaLio.Domain.Outputs;

    /// <summary>
    /// Every public operation runs on the calling thread and blocks on async feedback prompts with
    /// .Result; the few Task.Run calls are for polling loops and a bounded close, and each is
    /// waited for with Task.WaitAll before the method goes on.
    /// </summary>
    public class SnapConnectionService : IConnectionService
    {
        private readonly ISnapService _snapService;
        private readonly ISerialPortAdapter _serialPortAdapter;
        private readonly IDeviceService _deviceService;
        private readonly IWirelessDeviceService _wirelessDeviceService;
        private readonly IFirmwareService _firmwareService;
        private readonly IBinarySerializeService _binarySerializeService;
        private readonly ITclService _tclService;
        private readonly IAppConfigurationService _appConfiguration;
        private readonly ICrcService _crcService;
        private readonly IMemoryMapService _memoryMapService;
        /// <summary>
        /// Step reporter taken from the current operation's feedback model. ReadDevicesSnapK,
        /// WriteConfigurationSnapK, WriteConfigurationSnapL and WritePairUnpairSmart call it
        /// without assigning it, relying on an earlier assignment by their caller or by SwitchMode.
        /// </summary>
        private Action<UniversalValue> _updateConnectionStep;
        /// <summary>
        /// Only ReadConfiguration assigns and calls this, passing the newly created device of the
        /// detected type before the code prompt and the reads.
        /// </summary>
        private Action<IDevice> _updateDeviceSteps;
        private readonly Logger _logger;
        /// <summary>
        /// Shared progress counter: each phase resets it to 0 and pre-increments it per item before
        /// calling ChangePercentProgress with snapProgressMax.
        /// </summary>
        private double snapProgress;
        /// <summary>
        /// Progress denominator, reassigned by each phase to its item count; being a double, the
        /// division in ChangePercentProgress is done in floating point before truncation.
        /// </summary>
        private double snapProgressMax = 100;
        /// <summary>
        /// Receiver of progress values in ChangePercentProgress and ReadSmartHomeConfiguration; it
        /// holds whatever feedback model the latest operation assigned and is null until one does.
        /// </summary>
        private ConnectionFeedbackModel _feedbackModel;
        private ISmartDeviceService _smartDeviceService;

        /// <summary>
        /// Only stores the injected services; no connection is opened until an operation calls
        /// StartConnection.
        /// </summary>
        public SnapConnectionService(
            IMemoryMapService memoryMapService,
            ISnapService snapService,
            IDeviceService deviceService,
            ISerialPortAdapter serialPortAdapter,
            IWirelessDeviceService wirelessDeviceService,
            IAppConfigurationService appConfiguration,
            ICrcService crcService,
            ISmartDeviceService smartDeviceService,
            IFirmwareService firmwareService,
            IBinarySerializeService binarySerializeService,
            ITclService tclService
            )
        {            
            _serialPortAdapter = serialPortAdapter;
            _snapService = snapService;
            _deviceService = deviceService;
            _wirelessDeviceService = wirelessDeviceService;
            _appConfiguration = appConfiguration;
            _crcService = crcService;
            _smartDeviceService = smartDeviceService;
            _firmwareService = firmwareService;
            _binarySerializeService = binarySerializeService;
            _tclService = tclService;
            _memoryMapService = memoryMapService;
            _logger = LogManager.GetCurrentClassLogger();
        }

        /// <summary>
        /// Returns the panel seen on the serial link, or null if any step fails, because the inner
        /// catch swallows every exception after ending the connection. TryDoingAction then ends the
        /// connection again on its own path, so EndConnection can run twice.
        /// </summary>
        public IDevice GetConnectedDevice()
        {
            var isMiniProg = _appConfiguration.GetConnectionType() == ConnectionType.MiniProg;
            IDevice resultDevice = null;
            // There is no caller feedback here, so a feedback model with a do-nothing
            // ReceivedMessageFromDevice handler is built for StartConnection.
            ConnectionFeedbackModel feedback = new ConnectionFeedbackModel(){ ReceivedMessageFromDevice = () => { } };
            TryDoingAction(() => 
            {
                try
                {
                    // allowUnsupported is true, so an unsupported panel is still returned instead
                    // of raising NotSupportedDeviceException; the port is closed before opening
                    // only when the link is not MiniProg.
                    StartConnection(default, feedback, !isMiniProg, true);
                    resultDevice = _snapService.GetDevice();
                }
                catch 
                {
                    // For MiniProg this passes true and requests diagnostic mode; otherwise false
                    // is passed, and EndConnection would skip the mode request anyway because it
                    // also checks for MiniProg.
                    EndConnection(isMiniProg);
                }
            }, !isMiniProg, isMiniProg);
            
            return resultDevice;
        }

        /// <summary>
        /// No connection is opened; the step list for the Snap channel is built by the shared
        /// helper from the task type and the optional device.
        /// </summary>
        public ConnectionSteps GetConnectionSteps(ConnectionTaskType taskType, IDevice? device = null)
        {
            return ConnectionService.ConnectionStepsHelper.GetConnectionSteps(ConnectionService.ConnectionStepsHelper.ConnectionChannel.Snap, taskType, device);
        }

        /// <summary>
        /// Uses TryDoingAction's defaults, so its MiniProg branch is never taken and
        /// EndConnection(true) runs in its finally. StartConnection always closes the port first
        /// here and refuses unsupported panels.
        /// </summary>
        public void RegisterWirelessDevice(ConnectionInputModel inputModel, WirelessDeviceBase wirelessDeviceBase)
        {
            TryDoingAction(() =>
            {
                StartConnection(inputModel.Token, inputModel.ConnectionFeedback, true, false);
                _snapService.AddWirelessDevice(wirelessDeviceBase);
            });
        }

        /// <summary>
        /// Waits for a wireless device to be heard and returns its frame, or null when the wait
        /// ends through a swallowed cancellation. The listen loop runs on a Task started with the
        /// input token; Task.WaitAll wraps anything it throws in an AggregateException, which the
        /// filters below unwrap.
        /// </summary>
        public KeeloqFrameSBase GetWirelessDeviceSerialNumber(ConnectionInputModel inputModel)
        {
            KeeloqFrameSBase wirelessDevice = null;
            var customReturnCode = -1;
            // Assigned here because this method does not go through the usual TryDoingAction setup
            // and the task below reports DetectingDevice through it.
            _updateConnectionStep = inputModel.ConnectionFeedback.UpdateStepNumber;

            try {
                _updateConnectionStep(ConnectionStep.Connecting);
                var t1 = Task.Run(() =>
                {
                    StartConnection(inputModel.Token, inputModel.ConnectionFeedback, true, false);
                    _snapService.StartListening();
                    _updateConnectionStep(ConnectionStep.DetectingDevice);
                    // Polls once per second; the loop ends only when ListenWirelessDevice returns
                    // a frame or throws.
                    while(wirelessDevice == null)
                    {
                        Thread.Sleep(1000);
                        wirelessDevice = _snapService.ListenWirelessDevice();
                    }
                }, inputModel.Token);

                try
                {
                    // Task.WaitAll wraps the task's exception, so the filters test InnerException
                    // and rethrow the unwrapped exception to the caller.
                    Task.WaitAll(t1);
                }
                catch (Exception e) when (e.InnerException is NotSupportedDeviceException)
                {
                    // A return code is recorded before rethrowing; the cancellation code set in
                    // the finally applies only while this is still -1.
                    customReturnCode = -250;
                    throw e.InnerException;
                }                
                catch (Exception e) when (e.InnerException is TimeoutException)
                {
                    customReturnCode = 1000;
                    throw e.InnerException;
                }
            }
            catch (OperationCanceledException)
            {
                // Only an OperationCanceledException thrown directly, not wrapped by Task.WaitAll,
                // reaches here; it is logged and swallowed, leaving wirelessDevice null.
                _logger.Error(Resource.OperationWasCancelled);
            }
            finally
            {
                // Runs on every exit path, including the rethrows above. The token is then
                // replaced with default, a token that is never cancelled, so later use of the same
                // input model does not start out cancelled.
                if (inputModel.Token.IsCancellationRequested && customReturnCode == -1)
                {
                    customReturnCode = 4000;
                }
                inputModel.Token = default;

                try
                {
                    // StopListening has its own try so that the inner finally closes the
                    // connection even when stopping the listener throws.
                    _snapService.StopListening();
                }
                finally
                {
                    var cancellationTokenSource = new CancellationTokenSource();
                    cancellationTokenSource = new CancellationTokenSource();
                    // EndConnection(true) runs on a pool thread and is waited for at most 2000 ms;
                    // if it takes longer, this method returns while the close goes on in the
                    // background. The cancellation after 2250 ms only keeps the task from starting
                    // if it has not begun by then.
                    var t2 = Task.Run(() => { EndConnection(true); }, cancellationTokenSource.Token);
                    cancellationTokenSource.CancelAfter(2250);
                    Task.WaitAll(new[] { t2 }, 2000);
                }
               
            }

            return wirelessDevice;
        }

        /// <summary>
        /// Writes the model's configuration after checking, in order, the panel type, the firmware
        /// version, the dual-SIM setting and the code's authorization; a failed check throws before
        /// any write command is sent. The detected Support flags then choose between the SnapL
        /// section-packet path and the SnapK per-class path.
        /// </summary>
        public void WriteConfiguration(WriteMemoryInputModel inputModel, DateTime? dateTime = null)
        {
            // The step reporter and feedback model are set before TryDoingAction so that
            // Connecting is reported before the connection attempt.
            _updateConnectionStep = inputModel.ConnectionFeedback.UpdateStepNumber;
            var isMiniProg = _appConfiguration.GetConnectionType() == ConnectionType.MiniProg;
            _feedbackModel = inputModel.ConnectionFeedback;

            _updateConnectionStep(ConnectionStep.Connecting);

            TryDoingAction(() =>
            {
                StartConnection(inputModel.Token, inputModel.ConnectionFeedback, !isMiniProg);
                var device = _snapService.GetDeviceType();
                // The panel reports its serial number and product ID as hex strings; both become
                // uint, and the serial number keys the code prompt and any authorization
                // exception.
                var serialNumber = Converters.HexToUInt(_snapService.GetDeviceInfo(DeviceInfo.ScmdIdSerial));
                var productIdBits = Converters.HexToUInt(_snapService.GetDeviceInfo(DeviceInfo.ScmdIdProdId));
                // .Result blocks this thread until the feedback model's GetSnapCode prompt
                // completes.
                var code = GetCode(serialNumber, device, inputModel.ConnectionFeedback.GetSnapCode).Result;

                if (device != inputModel.Device.Type)
                {
                    throw new WrongDeviceTypeException
                    {
                        CorrectType = inputModel.Device.Type,
                        WrongType = device
                    };
                }

                // A fresh device of the detected type is created only for its Properties, whose
                // Support flags decide the write path and whether a firmware check applies.
                var currentDevice = _deviceService.CreateNewDevice(device);
                var support = currentDevice.Properties.Support;

                // The version check applies only when the detected type defines a minimum
                // recommended firmware; the panel's version string and the device go to the
                // feedback model, and a false answer aborts with FirmwareIncompatibleException.
                if(!string.IsNullOrEmpty(currentDevice.Properties.MinimumRecommendedFirmwareVersion))
                {
                    var firmwareVersion = _snapService.GetDeviceInfo(DeviceInfo.FirmwareVersion);
                    if(!inputModel.ConnectionFeedback.CheckFirmwareVersion(firmwareVersion, currentDevice).Result)
                    {
                        throw new FirmwareIncompatibleException();
                    }
                }

                // For any type but LX20 this passes at once. The NotSupportedException is not
                // caught by TryDoingAction, which handles only OperationCanceledException, so it
                // reaches the caller.
                if(!CheckDualSimAsync(inputModel, device, productIdBits).Result)
                {
                    throw new NotSupportedException(Resource.DeviceCompatibility_LX20_NODUALSIM, new OperationCanceledException());
                }
                
                // CheckCode turns the code into an authorization level; only Admin and Installer
                // may write.
                var authorizationType = _snapService.CheckCode(code);
                CheckAutorizationType(authorizationType, serialNumber, new List<AuthorizationType> { AuthorizationType.Admin, AuthorizationType.Installer });

                // SnapL panels receive one section packet per device; other panels use remove-all
                // and add commands per device class.
                if (support.SnapL)
                {
                    WriteConfigurationSnapL(inputModel, support, code, dateTime);
                }
                else
                {
                    WriteConfigurationSnapK(inputModel, currentDevice, code, dateTime);

                }

            }, !isMiniProg, isMiniProg);
        }

        /// <summary>
        /// Sends one caller-built packet and returns the typed reply. The connect-and-authenticate
        /// sequence runs only when the serial port is closed; when it is open, the existing session
        /// is reused. The connection is never closed here, so it stays open after the call.
        /// </summary>
        public T SendAnyPacket<T>(ConnectionInputModel inputModel, T packet) where T : SnapPacketBase
        {
            var isMiniProg = _appConfiguration.GetConnectionType() == ConnectionType.MiniProg;
            _feedbackModel = inputModel.ConnectionFeedback;
            
            if (!_serialPortAdapter.IsOpen)
            {
                StartConnection(inputModel.Token, inputModel.ConnectionFeedback, !isMiniProg);
                var device = _snapService.GetDeviceType();
                var serialNumber = Converters.HexToUInt(_snapService.GetDeviceInfo(DeviceInfo.ScmdIdSerial));
                var code = GetCode(serialNumber, device, inputModel.ConnectionFeedback.GetSnapCode).Result;
                var authorizationType = _snapService.CheckCode(code);
                CheckAutorizationType(authorizationType, serialNumber, new List<AuthorizationType> { AuthorizationType.Admin, AuthorizationType.Installer, AuthorizationType.Installer });
            }

            return _snapService.SendAndRecievePacket(packet);
        }

        /// <summary>
        /// Reads what the panel supports into a new device: configuration, extension modules,
        /// wireless or SnapL devices, users and smart-home rules, in that order, each phase gated
        /// by a Support flag of the detected type. Returns null when the action is cancelled, since
        /// resultDevice is assigned only at the end.
        /// </summary>
        public IDevice ReadConfiguration(ReadMemoryInputModel inputModel)
        {
            IDevice? resultDevice = null;
            var isMiniProg = _appConfiguration.GetConnectionType() == ConnectionType.MiniProg;
            TryDoingAction(() =>
            {
                _updateConnectionStep = inputModel.ConnectionFeedback.UpdateStepNumber;
                _updateDeviceSteps = inputModel.ConnectionFeedback.UpdateDeviceSteps;
                _feedbackModel = inputModel.ConnectionFeedback;

                _updateConnectionStep(ConnectionStep.Connecting);
                StartConnection(inputModel.Token, inputModel.ConnectionFeedback, !isMiniProg);

                var deviceType = _snapService.GetDeviceType();
                var newDevice = _deviceService.CreateNewDevice(deviceType);
                var support = newDevice.Properties.Support;

                // The new device goes to the caller's UpdateDeviceSteps before the code prompt and
                // any reads.
                _updateDeviceSteps(newDevice);

                var serialNumber = Converters.HexToUInt(_snapService.GetDeviceInfo(DeviceInfo.ScmdIdSerial));
                var code = GetCode(serialNumber, deviceType, inputModel.ConnectionFeedback.GetSnapCode).Result;

                var authorizationType = _snapService.CheckCode(code);
                
                // Unlike the other checks, this passes deviceType, so WrongCodeException and
                // DeviceTemporarilyBlockedException carry the type as well as the serial number.
                CheckAutorizationType(authorizationType, serialNumber, new List<AuthorizationType> { AuthorizationType.Admin, AuthorizationType.Installer }, deviceType);

                var firmwareVer = Converters.HexToUInt(_snapService.GetDeviceInfo(DeviceInfo.FirmwareVersion));
                // The hardware value stored in the new device is the product ID read from the
                // panel.
                var hardwareVer = Converters.HexToUInt(_snapService.GetDeviceInfo(DeviceInfo.ScmdIdProdId));

                _updateConnectionStep(ConnectionStep.ReadingConfiguration);

                var config = ReadConfig(code, deviceType);

                // SnapK device lists, users and smart-home data are added to this same object by
                // the phases below; SnapL device data is kept apart in rawData.
                var createNewDeviceInput = new CreateNewDeviceInputData()
                {
                    DeviceType = deviceType,
                    Config = config,
                    SerialNumber = serialNumber,
                    Firmware = firmwareVer,
                    Hardware = hardwareVer,
                    AuthorizationType = authorizationType
                };

                // Modules are read only when extension modules are supported; otherwise a new,
                // empty DeviceModules is passed to the SnapL device read and never attached to the
                // result.
                var modules = support.ExtensionModules ? _snapService.GetDeviceModules() : new DeviceModules();

                // Stays empty unless a SnapL panel supports wireless devices; only the SnapL
                // CreateNewDevice overload receives it.
                ICollection<DeviceSnapL> rawData = new List<DeviceSnapL>();

                if (support.AnyWirelessDevices)
                {
                    if (support.SnapL)
                    {
                        rawData = ReadDevicesSnapL(inputModel, support, modules, createNewDeviceInput, code);
                    }
                    else
                    {
                        ReadDevicesSnapK(inputModel, support, createNewDeviceInput, code);
                    }

                }

                // Resets the counter between phases; snapProgressMax is left as is here and is set
                // again by GetUsersNewCommands or ReadSmartHomeConfiguration.
                snapProgress = 0;

                if (support.Users)
                {
                    _updateConnectionStep(ConnectionStep.ReadingUsers);
                    // Panels flagged UserNewSnapCommands are read one user at a time with the
                    // code; others return one blob of BasicUser records parsed by GetUsers.
                    var users = support.UserNewSnapCommands
                    ? GetUsersNewCommands(code)
                    : GetUsers();

                    createNewDeviceInput.Users =  users;
                }

                snapProgress = 0;

                if (support.SmartHomeConfiguration)
                {
                    _updateConnectionStep(ConnectionStep.ReadingSmartHomeConfiguration);
                    // The sector count comes from the freshly created device's Counts, not from
                    // the panel.
                    var smartHomeConfiguration = ReadSmartHomeConfiguration(newDevice.Counts.SmartHomeSectors);
                    createNewDeviceInput.SmartHomeConfiguration = smartHomeConfiguration;
                }

                resultDevice = support.SnapL
                ? _deviceService.CreateNewDevice(createNewDeviceInput, rawData)
                : _deviceService.CreateNewDevice(createNewDeviceInput);

                // Modules are attached after creation because the input data passed to
                // CreateNewDevice does not carry them.
                if (support.ExtensionModules)
                {
                    resultDevice.Modules = modules; 
                }

            }, !isMiniProg, isMiniProg);     

            return resultDevice;
        }

        /// <summary>
        /// Uploads firmware, has the panel swap to it, resets the panel and waits until it reports
        /// whether the image was accepted. A cancelled run makes TryDoingAction return false, which
        /// is turned into FirmwareUpdateException, so this method never returns normally after
        /// cancellation.
        /// </summary>
        public void UpdateFirmware(FirmwareUpdateInputModel inputModel)
        {
            _updateConnectionStep = inputModel.ConnectionFeedback.UpdateStepNumber;
            var isMiniProg = _appConfiguration.GetConnectionType() == ConnectionType.MiniProg;

            if (!TryDoingAction(() =>
            {
                _updateConnectionStep(ConnectionStep.Connecting);
                StartConnection(inputModel.Token, inputModel.ConnectionFeedback, !isMiniProg);

                var firmwareFileBytes = inputModel.FirmwareData;

                // Without a firmware pack, the supplied bytes are sent as they are; their version
                // is checked only when the panel type is known and defines a minimum recommended
                // firmware.
                if(inputModel.FirmwarePack == null)
                {
                    var deviceType = _snapService.GetDeviceType();
                    if (deviceType != DeviceType.None)
                    {
                        var device = _deviceService.CreateNewDevice(deviceType);
                        var support = device.Properties.Support;

                        if(!string.IsNullOrEmpty(device.Properties.MinimumRecommendedFirmwareVersion))
                        {
                            var currentFirmwareFileVersion = _firmwareService.GetFirmwareVersion(firmwareFileBytes);
                            if(!inputModel.ConnectionFeedback.CheckFirmwareVersion(currentFirmwareFileVersion, device).Result)
                            {
                                throw new FirmwareIncompatibleException();
                            }
                        }
                    }
                }
                else
                {
                    // With a pack, the panel's firmware reference key selects the file from the
                    // pack in place of FirmwareData; when no file matches, the update aborts
                    // before anything is sent.
                    var deviceReferenceKey = _snapService.GetFirmwareReferenceKey();
                    firmwareFileBytes = inputModel.FirmwarePack.FirmwareFileDataByReferenceKey(deviceReferenceKey) ?? throw new FirmwareUpdateException(false, true);
                }
                
                // The firmware code is checked after the image is chosen and before the upload
                // starts.
                if (!_snapService.CheckFirmwareCode(inputModel.FirmwareCode))
                {
                    throw new FirmwareUpdateException(true, false);
                }

                _updateConnectionStep(ConnectionStep.SendingFirmware);
                // SendFirmware and SwapFirmware report failure by returning false, which is turned
                // into an exception here.
                if (!SendFirmware(firmwareFileBytes))
                {
                    throw new FirmwareUpdateException();
                }

                _updateConnectionStep(ConnectionStep.SwappingFirmware);

                if (!SwapFirmware())
                {
                    throw new FirmwareUpdateException();
                }

                // CheckResponseAfterReset blocks until the restarted panel answers, and throws if
                // it rejects the image.
                ResetDevice();

                CheckResponseAfterReset();

            }, !isMiniProg, isMiniProg))
            {
                throw new FirmwareUpdateException();
            };
        }
        
        /// <summary>
        /// Sends the model's configuration with the defaults flag set. The first attempt needs no
        /// code; only when the panel answers with DefaultsRestoralLockException is a code requested
        /// and checked, and the whole method called again, which opens a new connection and retries
        /// the same send.
        /// </summary>
        public void RestoreDefaults(WriteMemoryInputModel inputModel)
        {
            _updateConnectionStep = inputModel.ConnectionFeedback.UpdateStepNumber;
            var isMiniProg = _appConfiguration.GetConnectionType() == ConnectionType.MiniProg;

            TryDoingAction(() =>
            {
                _updateConnectionStep(ConnectionStep.Connecting);
                // allowUnsupported is true, so defaults can be restored on a panel that
                // StartConnection would otherwise refuse.
                StartConnection(inputModel.Token, inputModel.ConnectionFeedback, !isMiniProg, true);
                var serialNumber = Converters.HexToUInt(_snapService.GetDeviceInfo(DeviceInfo.ScmdIdSerial));
                var device = _snapService.GetDeviceType();

                if (device != inputModel.Device.Type)
                {
                    throw new WrongDeviceTypeException
                    {
                        CorrectType = inputModel.Device.Type,
                        WrongType = device
                    };
                }

                _updateConnectionStep(ConnectionStep.WritingConfiguration);

                try
                {
                    _snapService.SendConfig(inputModel.Device.Config, inputModel.Device.Properties, true);
                }
                catch (DefaultsRestoralLockException)
                {
                    // A null code ends the action quietly: nothing is written and TryDoingAction
                    // still closes the connection.
                    var code = GetCode(serialNumber, device, inputModel.ConnectionFeedback.GetSnapCode).Result;
                    if (code == null)
                    {
                        return;
                    }
                    var authorizationType = _snapService.CheckCode(code);
                    CheckAutorizationType(authorizationType, serialNumber, new List<AuthorizationType> { AuthorizationType.Admin, AuthorizationType.Installer });
                    // The nested call runs its own TryDoingAction, so its EndConnection runs first
                    // and the outer one follows when this catch returns. If the retried send
                    // raises the lock exception again, another code is requested and the method
                    // recurses once more.
                    RestoreDefaults(inputModel);
                }
            }, !isMiniProg, isMiniProg);
        }

        /// <summary>
        /// Authenticates, hands the panel's basic info to the input model's callback, then calls
        /// ReadHistoryPages with the code, the type and the input model.
        /// </summary>
        public void ReadEventsHistory(ReadHistoryInputModel inputModel)
        {
            DeviceType devType = DeviceType.None;
            var historyLogicalSectors = new List<HistoryLogicalSector>();
            _updateConnectionStep = inputModel.ConnectionFeedback.UpdateStepNumber;
            var isMiniProg = _appConfiguration.GetConnectionType() == ConnectionType.MiniProg;

            TryDoingAction(() =>
        {
            _updateConnectionStep(ConnectionStep.Connecting);
            StartConnection(inputModel.Token, inputModel.ConnectionFeedback, !isMiniProg);
            var type = _snapService.GetDeviceType();
            var serialNumber = Converters.HexToUInt(_snapService.GetDeviceInfo(DeviceInfo.ScmdIdSerial));
            var code = GetCode(serialNumber, type, inputModel.ConnectionFeedback.GetSnapCode).Result;
            var authorizationType = _snapService.CheckCode(code);
            
            CheckAutorizationType(authorizationType, serialNumber, new List<AuthorizationType> { AuthorizationType.Admin, AuthorizationType.Installer });

            if (authorizationType != AuthorizationType.None)
            {
                inputModel.OnDeviceBasicInfoReceived(_snapService.GetDeviceBasicInfo());
                _updateConnectionStep(ConnectionStep.ReadingEventHistory);
                    devType = _snapService.GetDeviceType();

                    _snapService.ReadHistoryPages(code, devType, inputModel);
                }

        }, !isMiniProg, isMiniProg);            
        }

        /// <summary>
        /// Turns an item count into a whole percent for the feedback model: 3 of 8 gives 37.5,
        /// truncated to 37. A zero size reports 0 instead of dividing by zero, Math.Min caps the
        /// result at 100 and a negative one is raised to 0.
        /// </summary>
        private void ChangePercentProgress(double data, double dataSize)
        {
            if (dataSize == 0)
            {
                _feedbackModel.ChangeProgressValue(0);
                return;
            }
            int percent = (int)Math.Min(data * 100 / dataSize, 100);

            if (percent < 0)
            {
                percent = 0;
            }

            if (percent > 100)
            {
                percent = 100;
            }

            _feedbackModel.ChangeProgressValue(percent);
        }

        /// <summary>
        /// Callers block on the returned task with .Result; the code can come back null, which some
        /// callers test before CheckCode.
        /// </summary>
        private async Task<string> GetCode(uint serialNumber, DeviceType type, Func<uint, DeviceType, Task<string>> codeFunc)
        {
            return await codeFunc(serialNumber, type);
        }

        /// <summary>
        /// Clears every user on the panel first, then adds each given user, so the panel holds
        /// exactly these users when all calls succeed. Each item must be a User because of the
        /// cast, and each advances the shared progress counter.
        /// </summary>
        private void WriteUsersNewCommands(string code, IEnumerable<IUser> users)
        {
            _snapService.RemoveAllUsers(code);

            foreach (var u in users)
            {
                _snapService.AddUser(code, (User)u);
                ChangePercentProgress(++snapProgress, snapProgressMax);
            }
        }

        private void WriteUsersOldCommands(IEnumerable<IUser> users, IDevice device)
        {
            // Users are reduced to BasicUser records; one inactive placeholder with Id 255 and an
            // empty code fills every slot that has no user.
            var baseUsers = users.Select(u => UserFactory.GetBasicUser(u)).ToArray();
            var deactiveUser = new BasicUser(false) { Id = byte.MaxValue, Code = string.Empty };

            byte[] outputBuffer;
            using (var destinationStream = new MemoryStream())
            {
                using (var writer = new BinaryWriterString(destinationStream, false))
                {
                    // One record is written per slot from 0 to Counts.Users − 1, matched by Id:
                    // with 4 slots and users 0 and 2, the stream holds user 0, placeholder, user
                    // 2, placeholder. Users whose Id lies outside that range are not written.
                    for (var userId = 0; userId < device.Counts.Users; userId++)
                    {
                        var user = baseUsers.FirstOrDefault(x => x.Id == userId) ?? deactiveUser;
                        // SupportsName is set from the panel's UserName support on every record
                        // before Serialize, including the shared placeholder.
                        user.SupportsName = device.Properties.Support.UserName;
                        user.Serialize(writer);
                    }
                }
                outputBuffer = destinationStream.ToArray();
            }

            // The whole table goes out in one AddUsers call, with no progress reports.
            _snapService.AddUsers(outputBuffer);
        }

        private ICollection<User> GetUsersNewCommands(string code)
        {
            // The id list is requested once for the maximum and again for the loop; with no ids
            // the loop reports no progress.
            snapProgressMax = _snapService.GetUserIds().Count;
            var users = new List<User>();

            foreach (var i in _snapService.GetUserIds())
            {
                var user = _snapService.GetUser(code, i);
                users.Add(user);
                ChangePercentProgress(++snapProgress, snapProgressMax);
            }

            return users;

        }

        private ICollection<User> GetUsers()
        {
            // Parses the blob record by record until Deserialize throws, which ends the loop at
            // the end of the stream and on any malformed record alike; users parsed so far are
            // kept and only active ones are returned.
            var usersData = _snapService.GetUsersData().ToArray();
            ICollection<User> users = new List<User>();
            using (var reader = new BinaryReader(new MemoryStream(usersData)))
            {
                while (true)
                {
                    try
                    {
                        var user = new BasicUser(false);
                        user.Deserialize(reader);
                        if (user.IsActive)
                        {
                            users.Add(user);
                        }
                    }
                    catch
                    {
                        break;
                    }
                }

            }
            // Sets the counter without reporting it; ReadConfiguration resets it to 0 right
            // afterwards.
            snapProgress = 100;
            return users;
        }

        /// <summary>
        /// Runs an operation and returns true only if it finished without an exception. An
        /// OperationCanceledException is logged and gives false; any other exception propagates.
        /// </summary>
        private bool TryDoingAction(Action action, bool isSetDiagnosticModeRequest = true, bool asMiniProg = false)
        {
            var isSucceed = false;
            // MiniProg branch: EndConnection with its default true runs after success or
            // cancellation, so the panel is asked to return to diagnostic mode;
            // isSetDiagnosticModeRequest is not used here, and any other exception leaves without
            // EndConnection being called in this method.
            if (asMiniProg)
            {
                try
                {
                    action();
                    isSucceed = true;
                    EndConnection();
                }
                catch (OperationCanceledException)
                {
                    _logger.Error(Resource.OperationWasCancelled);
                    EndConnection();
                }
                return isSucceed;
            }

            // Other links: the finally ends the connection on every outcome, passing
            // isSetDiagnosticModeRequest, which EndConnection acts on only for MiniProg.
            try
            {
                action();
                isSucceed = true;
            }
            catch (OperationCanceledException)
            {
                _logger.Error(Resource.OperationWasCancelled);
            }
            finally
            {
                EndConnection(isSetDiagnosticModeRequest);
            }

            return isSucceed;
        }

        private bool SwapFirmware()
        {
            return _snapService.SwapFirmware();
        }

        /// <summary>
        /// Polls until the panel gives an answer: while no answer has been read, any exception is
        /// swallowed and the call is retried at once, with no delay. A false answer throws
        /// FirmwareUpdateException, and because response is then not null the filter lets it out.
        /// </summary>
        private void CheckResponseAfterReset()
        {
            bool? response = null;
            while (response == null)
            {
                try
                {
                    response = _snapService.CheckFirmwareWasAccepted();
                    if (!(bool)response)
                    {
                        throw new FirmwareUpdateException();
                    }
                }
                catch (Exception) when (response == null)
                {
                }
            }
        }

        private void ResetDevice()
        {
            _snapService.ResetDevice();
        }

        private bool SendFirmware(byte[] firmwareData)
        {
            return _snapService.SendFirmware(firmwareData);
        }

        private void WriteConfig(Config deviceConfig, DeviceProperties deviceProperties)
        {
            _snapService.SendConfig(deviceConfig, deviceProperties);
        }

        /// <summary>
        /// Opens the link, puts a MiniProg-connected panel into programming mode and requires the
        /// panel to identify itself. The connection stays open on return; callers close it through
        /// EndConnection.
        /// </summary>
        private void StartConnection(CancellationToken token, ConnectionFeedbackModel feedback, bool closePortBeforeOpen = true, bool allowUnsupported = false)
        {
            try
            {
                _snapService.OpenConnection(_serialPortAdapter, token, feedback, closePortBeforeOpen);
                if (_appConfiguration.GetConnectionType() == ConnectionType.MiniProg)
                {
                    _snapService.SetProgrammingModeRequest();
                }
                IDevice? resultDevice = _snapService.GetDevice();

                // A panel that does not identify itself raises ConnectionException; that type is
                // not in the rethrow list below, so it is logged and replaced by a new
                // ConnectionException.
                if (resultDevice == null)
                    throw new ConnectionException();

                // Unsupported panels are refused unless the caller allows them; the exception
                // passes the first catch unchanged.
                if (!resultDevice.Supported && !allowUnsupported)
                    throw new NotSupportedDeviceException(resultDevice.Type);
            }
            catch (Exception e) when (e is SerialPortException
                                    || e is NotSupportedDeviceException
                                    || e is UnauthorizedAccessException
                                    || e is OperationCanceledException
                                    || e is TimeoutException
                                    || e is WrongCodeException)
            {
                // These exception types reach the caller unchanged, with their stack; every other
                // failure is logged and becomes a plain ConnectionException.
                throw;
            }
            catch (Exception e)
            {
                _logger.Error($"Cannot start connection {e}");
                throw new ConnectionException();
            }
        }

        private Config ReadConfig(string code, DeviceType deviceType)
        {
            return _snapService.GetConfig(code, deviceType);
        }

        /// <summary>
        /// Closes the serial connection, first asking a MiniProg-connected panel to go to
        /// diagnostic mode when requested.
        /// </summary>
        public void EndConnection(bool isSetDiagnosticModeRequest = true)
        {
            if ( isSetDiagnosticModeRequest && _appConfiguration.GetConnectionType() == ConnectionType.MiniProg)
            {
                try
                {
                    // The cancellation token is reset before the mode request so a cancelled
                    // operation can still send it; any failure of the request is ignored so
                    // CloseConnection still runs.
                    _snapService.ResetCancellationToken();
                    _logger.Info(Resource.ChangeDeviceInDiagnosticMode);
                    _snapService.SetDiagnosticModeRequest();
                }
                catch (Exception) { }
            }

            _logger.Info(Resource.CloseConnectionWithDevice);

            _snapService.CloseConnection();
        }

        /// <summary>
        /// Maps the level from CheckCode to an outcome: None raises WrongCodeException,
        /// DeviceTemporarilyBlocked raises DeviceTemporarilyBlockedException, and any other level
        /// outside the allowed list also raises WrongCodeException. deviceType is None unless the
        /// caller passes it.
        /// </summary>
        private void CheckAutorizationType(AuthorizationType authorizationType, uint serialNumber, ICollection<AuthorizationType> correctAuthorizaitonTypes, DeviceType deviceType = DeviceType.None)
        {
            switch (authorizationType)
            {
                case AuthorizationType.None:
                    throw new WrongCodeException { SerialNumber = serialNumber, DeviceType = deviceType };
                case AuthorizationType.DeviceTemporarilyBlocked:
                    throw new DeviceTemporarilyBlockedException { SerialNumber = serialNumber, DeviceType = deviceType };
                default:
                    if(!correctAuthorizaitonTypes.Contains(authorizationType))
                    {
                        throw new WrongCodeException { SerialNumber = serialNumber, DeviceType = deviceType };
                    }
                    break;
            }
        }

        /// <summary>
        /// Returns true unless an LX20 configuration asks for dual SIM, the panel lacks it and the
        /// user declines to write anyway.
        /// </summary>
        private async Task<bool> CheckDualSimAsync(WriteMemoryInputModel inputModel, DeviceType device, uint productID)
        {
            if(device != DeviceType.LX20)
            {
                return true;
            }

            var transmitterOptions = _memoryMapService.GetParam<TransmitterGlobalOptions>(inputModel.Device.Config);
            var isDualSimChecked = transmitterOptions.IsDualSim;
            // Bit 11 (0x800) of the product ID marks a dual-SIM panel: 0x0805 & 0x0800 gives
            // 0x0800, true; 0x0405 gives 0, false.
            var isDualSim = (productID & ((uint)1 << 11)) != 0;

            // Short-circuit evaluation means the user is asked only when both earlier tests fail.
            return !isDualSimChecked || isDualSim
                || await inputModel.ConnectionFeedback.AskDualSimWriteForSingleSim();
        }       

        /// <summary>
        /// Fills the input data's lists for each wireless class the SnapK panel supports; nothing
        /// is read when WirelessDevice support is absent, not even sirens, tags or remotes.
        /// </summary>
        private void ReadDevicesSnapK(ReadMemoryInputModel inputModel, DeviceSupportedProperties support, CreateNewDeviceInputData inputData, string code)
        {
            _updateConnectionStep(ConnectionStep.ReadingDevices);
            if (support.WirelessDevice)
            {
                snapProgress = 0;
                // The maximum is the sum of the id counts of every supported class, so one
                // percentage spans all four reads: 5 devices, 1 siren, 2 tags and 0 remotes give
                // 8. Each getter requests its ids again for its own loop.
                snapProgressMax = (support.WirelessDevice ? _snapService.GetWirelessDevicesIds().Count : 0) + (support.WirelessSiren ? _snapService.GetSirenIds().Count : 0)
                    + (support.AvaKey ? _snapService.GetSmartTagIds().Count : 0) + (support.RemoteController ? _snapService.GetRemoteDeviceIds().Count : 0);

                if (support.WirelessDevice)
                {
                    inputData.WirelessDevices = GetWirelessDevices();
                }

                if(support.WirelessSiren)
                {
                    inputData.Sirens = GetSirens();
                }

                if(support.AvaKey)
                {
                    inputData.SmartTags = GetSmartTags();
                }

                if(support.RemoteController)
                {
                    inputData.RemoteControllers = GetRemoteControllers();
                }
            }

        }

        /// <summary>
        /// SnapK write: optional date and time, then settings, wireless devices and sirens, then
        /// users, remotes and smart tags, and finally the full configuration. Each group runs only
        /// when its Write flag is set and, for devices and users, only when the model is a CPX
        /// device.
        /// </summary>
        private void WriteConfigurationSnapK(WriteMemoryInputModel inputModel, IDevice device, string code, DateTime? dateTime = null)
        {
            if (inputModel.WriteDateTime && dateTime != null)
            {
                _updateConnectionStep(ConnectionStep.WritingDateTime);
                _snapService.SetTime((DateTime)dateTime);
            }

            var config = inputModel.Device.Config;

            // When some groups are not being written and re-reading is not skipped, the panel's
            // current configuration is read into config, which UpdateConfigPart receives together
            // with the model's config for each group that is written.
            if (!inputModel.ConfigurationReReadSkip && (!inputModel.WriteConfig || !inputModel.WriteDevices || !inputModel.WriteUserRelated))
            {
                _updateConnectionStep(ConnectionStep.ReadingConfiguration);
                config = ReadConfig(code, inputModel.Device.Type);
            }

            var cpxDevice = inputModel.Device as Domain.Device.CpxDevice.ICpxDevice;

            if (inputModel.WriteConfig)
            {                
                _snapService.UpdateConfigPart(config, ParamGroup.Settings, inputModel.Device.Config);
            }

            // IsWritingConfiguration brackets the device and user writes; the closing false call
            // is reached only when nothing before it throws.
            inputModel.ConnectionFeedback.IsWritingConfiguration(true);

            if (cpxDevice != null && inputModel.WriteDevices)
            {
                // Only wireless inputs that are detectors or keypads are written as wireless
                // devices; every wireless output is written as a siren.
                var wiredInputs = cpxDevice.WirelessInputs.Where(e =>
                _wirelessDeviceService.IsDetector(e.WirelessDevice) || _wirelessDeviceService.IsKeypad(e.WirelessDevice )). Select(e => e.WirelessDevice);
                var wiredOutputs = cpxDevice.WirelessOutputs.Select(e => e.WirelessDevice);

                _updateConnectionStep(ConnectionStep.WritingDevices);
                snapProgress = 0;
                // Count() enumerates the filtered sequences here, and the write helpers enumerate
                // them again.
                snapProgressMax = wiredInputs.Count() + wiredOutputs.Count();

                if (device.Properties.Support.WirelessDevice)
                {
                    WriteWirelessDevice(wiredInputs);
                }

                if (device.Properties.Support.WirelessSiren)
                {
                    WriteSirens(wiredOutputs);
                }

                // The zone-related config group is updated after the device lists have been
                // rewritten.
                _snapService.UpdateConfigPart(config, ParamGroup.DevicesWithZone, inputModel.Device.Config);
            }

            if (cpxDevice != null && inputModel.WriteUserRelated)
            {
                var rcs = cpxDevice.RemoteControllers.Select(e => e.WirelessDevice);
                var sts = cpxDevice.SmartTags.Select(e => e.WirelessDevice);
                // Inactive users are left out, both from the progress total and from the write.
                var users = cpxDevice.Users.Where(e => e.IsActive);

                snapProgress = 0;
                snapProgressMax = rcs.Count() + sts.Count() + users.Count();

                _updateConnectionStep(ConnectionStep.WritingUserRelated);

                // Users go first, then remotes and smart tags, all counted against one progress
                // total.
                if (device.Properties.Support.UserNewSnapCommands)
                {
                    WriteUsersNewCommands(code, users);
                }
                else
                {
                    WriteUsersOldCommands(users, device);
                }

                if (device.Properties.Support.RemoteController)
                {
                    WriteRemoteControllers(rcs);
                }

                if (device.Properties.Support.AvaKey)
                {
                    WriteSmartTags(sts);
                }

                _snapService.UpdateConfigPart(config, ParamGroup.Users, inputModel.Device.Config);
            }

            if (inputModel.WriteConfig || inputModel.WriteDevices || inputModel.WriteUserRelated)
            {
                _updateConnectionStep(ConnectionStep.WritingConfiguration);
                // The full configuration is sent whenever any group was selected; this path sends
                // the model's own Config.
                WriteConfig(inputModel.Device.Config, inputModel.Device.Properties);
            }

            inputModel.ConnectionFeedback.IsWritingConfiguration(false);

        }

        /// <summary>
        /// Builds a WirelessDevice per id from its serial number and Keeloq sync and resync
        /// counters and numbers it with that id.
        /// </summary>
        private ICollection<WirelessDevice> GetWirelessDevices()
        {
            var devices = new List<WirelessDevice>();

            foreach (var i in _snapService.GetWirelessDevicesIds())
            {
                var basicData = _snapService.GetWirelessDevice(i);
                var device = _wirelessDeviceService.GetDeviceInstance(basicData.SerialNumber, basicData.KeeloqCounter.Sync, basicData.KeeloqCounter.Resync);
                device.Number = i;
                devices.Add(device);
                ChangePercentProgress(++snapProgress, snapProgressMax);
            }

            return devices;
        }

        /// <summary>
        /// Same pattern as GetWirelessDevices, but ids for which GetDeviceInstance returns null are
        /// skipped; they still advance the progress counter.
        /// </summary>
        private ICollection<WirelessDevice> GetSmartTags()
        {
            var devices = new List<WirelessDevice>();

            foreach (var i in _snapService.GetSmartTagIds())
            {
                var basicData = _snapService.GetSmartTag(i);
                var device = _wirelessDeviceService.GetDeviceInstance(basicData.SerialNumber, basicData.KeeloqCounter.Sync, basicData.KeeloqCounter.Resync);
                if (device != null)
                {
                    device.Number = i;
                    devices.Add(device);
                }
                ChangePercentProgress(++snapProgress, snapProgressMax);
            }

            return devices;
        }

        /// <summary>
        /// After building the instance, the resync counter is copied from the panel's data again;
        /// null instances are skipped but counted in progress.
        /// </summary>
        private ICollection<WirelessDevice> GetSirens()
        {
            var devices = new List<WirelessDevice>();

            foreach (var i in _snapService.GetSirenIds())
            {
                var basicData = _snapService.GetSiren(i);
                var device = _wirelessDeviceService.GetDeviceInstance(basicData.SerialNumber, basicData.KeeloqCounter.Sync, basicData.KeeloqCounter.Resync);
                if (device != null)
                {
                    device.Number = (uint)i;
                    device.KeeloqCounter.Resync = basicData.KeeloqCounter.Resync;
                    devices.Add(device);
                }
                ChangePercentProgress(++snapProgress, snapProgressMax);
            }

            return devices;
        }

        /// <summary>
        /// Remotes follow the siren pattern: resync copied after creation, null instances skipped
        /// but counted.
        /// </summary>
        private ICollection<WirelessDevice> GetRemoteControllers()
        {
            var devices = new List<WirelessDevice>();

            foreach (var i in _snapService.GetRemoteDeviceIds())
            {
                var basicData = _snapService.GetRemoteDevice(i);
                var device = _wirelessDeviceService.GetDeviceInstance(basicData.SerialNumber, basicData.KeeloqCounter.Sync, basicData.KeeloqCounter.Resync);
                if (device != null)
                {
                    device.Number = (uint)i;
                    device.KeeloqCounter.Resync = basicData.KeeloqCounter.Resync;
                    devices.Add(device);
                }
                ChangePercentProgress(++snapProgress, snapProgressMax);
            }

            return devices;
        }

        /// <summary>
        /// Every Write* helper clears its class on the panel before adding, so the panel's list
        /// ends up holding the given sequence, added in order.
        /// </summary>
        private void WriteWirelessDevice(IEnumerable<WirelessDevice> wirelessDevices)
        {
            _snapService.RemoveAllWirelessDevices();

            foreach (var device in wirelessDevices)
            {
                _snapService.AddWirelessDevice(device);
                ChangePercentProgress(++snapProgress, snapProgressMax);
            }
        }

        private void WriteSmartTags(IEnumerable<WirelessDevice> wirelessDevices)
        {
            _snapService.RemoveAllSmartTags();

            foreach (var device in wirelessDevices)
            {
                _snapService.AddSmartTag(device);
                ChangePercentProgress(++snapProgress, snapProgressMax);
            }
        }

        private void WriteSirens(IEnumerable<WirelessDevice> wirelessDevices)
        {
            _snapService.RemoveAllSirens();

            foreach (var device in wirelessDevices)
            {
                _snapService.AddSiren(device);
                ChangePercentProgress(++snapProgress, snapProgressMax);
            }
        }

        private void WriteRemoteControllers(IEnumerable<WirelessDevice> wirelessDevices)
        {
            _snapService.RemoveAllRemoteDevices();

            foreach (var device in wirelessDevices)
            {
                _snapService.AddRemoteDevice(device);
                ChangePercentProgress(++snapProgress, snapProgressMax);
            }
        }

        /// <summary>
        /// SnapL write: every wireless input, output, smart tag and remote is sent as a section
        /// packet built by GetWritePacketFromSections. The panel's modules are read first and
        /// stored on the model.
        /// </summary>
        private void WriteConfigurationSnapL(WriteMemoryInputModel inputModel, DeviceSupportedProperties support, string code, DateTime? dateTime = null)
        {
            DeviceModules modules = _snapService.GetDeviceModules();
            inputModel.Device.Modules = modules;

            if (inputModel.WriteDateTime && dateTime != null)
            {
                _updateConnectionStep(ConnectionStep.WritingDateTime);
                _snapService.SetTime((DateTime)dateTime);
            }

            var config = inputModel.Device.Config;

            // Same re-read rule as the SnapK path.
            if(!inputModel.ConfigurationReReadSkip && (!inputModel.WriteConfig || !inputModel.WriteDevices || !inputModel.WriteUserRelated))
            {
                _updateConnectionStep(ConnectionStep.ReadingConfiguration);
                config = ReadConfig(code, inputModel.Device.Type);
            }

            if (inputModel.WriteConfig)
            {
                _snapService.UpdateConfigPart(config, ParamGroup.Settings, inputModel.Device.Config);
            }

            inputModel.ConnectionFeedback.IsWritingConfiguration(true);

            // When both devices and user-related items are rewritten, one RemoveDevices(DEVICE_A)
            // clears the panel up front; otherwise only the class being written is cleared,
            // DEVICE_R before devices and DEVICE_U before user items.
            var overwriteDevices = false;
            if (inputModel.WriteDevices && inputModel.WriteUserRelated)
            {
                _snapService.RemoveDevices(SnapL_DeviceType.DEVICE_A);
                overwriteDevices = true;
            }

            // readIndex numbers every packet of this write from 1 and keeps counting across both
            // phases: with 2 wireless inputs, 1 wireless output and no wired items, the output
            // gets 3 and the first smart tag 4.
            var readIndex = 1;

            var cpxDevice = inputModel.Device as Domain.Device.CpxDevice.ICpxDevice;

            if (cpxDevice != null && inputModel.WriteDevices)
            {
                snapProgress = 0;
                // The total includes wired inputs and outputs with the wireless ones, since the
                // loops below advance the counter for each of them.
                snapProgressMax = cpxDevice.WirelessInputs.Count + cpxDevice.WirelessOutputs.Count + inputModel.Device.WiredInputs.Count + inputModel.Device.WiredOutputs.Count;
                _updateConnectionStep(ConnectionStep.WritingDevices);
                // A 0% report is sent before the first packet.
                ChangePercentProgress(snapProgress, snapProgressMax);
                if(!overwriteDevices)
                {
                    _snapService.RemoveDevices(SnapL_DeviceType.DEVICE_R);
                }
                foreach (var input in cpxDevice.WirelessInputs)
                {
                    var packet = _snapService.GetWritePacketFromSections(input.SnapLSections, readIndex: readIndex++);
                    _snapService.WriteDeviceSnapL(packet);
                    ChangePercentProgress(++snapProgress, snapProgressMax);
                }

                foreach (var output in cpxDevice.WirelessOutputs)
                {
                    var packet = _snapService.GetWritePacketFromSections(output.SnapLSections, readIndex: readIndex++);
                    _snapService.WriteDeviceSnapL(packet);
                    ChangePercentProgress(++snapProgress, snapProgressMax);
                }

                foreach (var input in inputModel.Device.WiredInputs)
                {
                    var wiredInput = input as WiredIO.ICpxInput;
                    var packet = _snapService.GetWritePacketFromSections(wiredInput.SnapLSections, readIndex: readIndex++);
                    ChangePercentProgress(++snapProgress, snapProgressMax);
                }

                foreach (var output in inputModel.Device.WiredOutputs)
                {
                    var wiredOutput = output as WiredOutputs.ICpxOutput;
                    var packet = _snapService.GetWritePacketFromSections(wiredOutput.SnapLSections, readIndex: readIndex++);
                    ChangePercentProgress(++snapProgress, snapProgressMax);
                }

                _snapService.UpdateConfigPart(config, ParamGroup.DevicesWithZone, inputModel.Device.Config);
            }

            if (cpxDevice != null && inputModel.WriteUserRelated)
            {
                var users = cpxDevice.Users.Where(e => e.IsActive);

                snapProgress = 0;
                // The total covers smart tags, remotes and active users; WriteUsersNewCommands
                // carries on with the same counter.
                snapProgressMax = cpxDevice.SmartTags.Count + cpxDevice.RemoteControllers.Count + users.Count();

                _updateConnectionStep(ConnectionStep.WritingUserRelated);
                ChangePercentProgress(snapProgress, snapProgressMax);
                if (!overwriteDevices)
                {
                    _snapService.RemoveDevices(SnapL_DeviceType.DEVICE_U);
                }
                foreach (var user in cpxDevice.SmartTags)
                {
                    var packet = _snapService.GetWritePacketFromSections(user.SnapLSections, readIndex: readIndex++);
                    _snapService.WriteDeviceSnapL(packet);
                    ChangePercentProgress(++snapProgress, snapProgressMax);
                }

                foreach (var user in cpxDevice.RemoteControllers)
                {
                    var packet = _snapService.GetWritePacketFromSections(user.SnapLSections, readIndex: readIndex++);
                    _snapService.WriteDeviceSnapL(packet);
                    ChangePercentProgress(++snapProgress, snapProgressMax);
                }

                // SnapL panels always use the per-user commands, which first remove every user.
                WriteUsersNewCommands(code, users);

                _snapService.UpdateConfigPart(config, ParamGroup.Users, inputModel.Device.Config);
            }

            if (cpxDevice != null && inputModel.WriteSmartHomeConfiguration)
            {
                _updateConnectionStep(ConnectionStep.WritingSmartHomeConfiguration);
                // Labels of scenes or rules whose sectors failed to write go to AddWarnings when
                // the feedback provides it.
                var warning = WriteSmartHomeConfiguation(cpxDevice.SmartHomeConfiguration);
                inputModel.ConnectionFeedback.AddWarnings?.Invoke(warning);
            }

            if (inputModel.WriteConfig || inputModel.WriteDevices || inputModel.WriteUserRelated)
            {
                _updateConnectionStep(ConnectionStep.WritingConfiguration);
                // Here the possibly re-read and updated config is sent, not the model's own
                // Config.
                WriteConfig(config, inputModel.Device.Properties);
            }

            inputModel.ConnectionFeedback.IsWritingConfiguration(false);
        }

        /// <summary>
        /// Returns raw section data for SnapL devices; ReadConfiguration hands it to the SnapL
        /// CreateNewDevice overload.
        /// </summary>
        private ICollection<DeviceSnapL> ReadDevicesSnapL(ReadMemoryInputModel inputModel, DeviceSupportedProperties support, DeviceModules modules, CreateNewDeviceInputData inputData, string code)
        {
            // Odczyt urz¹dzeñ LX LCD
            snapProgress = 0;
            // Device ids are fetched with SendAndRecievePacket passed as the transport delegate.
            ICollection<uint> deviceIds = _snapService.GetDevicesIds(SnapL_DeviceType.DEVICE_o, _snapService.SendAndRecievePacket);
            snapProgressMax = deviceIds.Count;

            // Odczyt urz¹dzeñ LX Smart (jeœli jest)
            if (support.SmartDevices && modules.Contains(DeviceModule.SMART_HOME))
            {
                // SmartDevices support alone is not enough: the SMART_HOME module must also be
                // present, and its ids are appended after the first list.
                ICollection<uint> smDeviceIds = _snapService.GetDevicesIds(SnapL_DeviceType.DEVICE_Z, _snapService.SendAndRecievePacket);
                deviceIds = deviceIds.Concat(smDeviceIds).ToList();
                snapProgressMax += smDeviceIds.Count;
            }

            _updateConnectionStep(ConnectionStep.ReadingDevices);
            ChangePercentProgress(snapProgress, snapProgressMax);

            // Zwracamy dane LX LCD wraz LX Smart (jeœli jest)
            var data = new List<DeviceSnapL>();
            foreach (var id in deviceIds)
            {
                // GetDeviceData also returns the device's type through the out parameter; type and
                // sections are kept together as a DeviceSnapL.
                var sections = _snapService.GetDeviceData(id, out var type);
                data.Add(new DeviceSnapL(type, sections));
                ChangePercentProgress(++snapProgress, snapProgressMax);
            }
            return data;
        }

        /// <summary>
        /// Reads the DEVICE_Z devices as SmartDevice objects built from their sections. With
        /// updateProgressMax true, their count is added to the current total and each device
        /// advances the counter; with false, no progress is reported.
        /// </summary>
        private ICollection<SmartDevice> GetSmartDevices(bool updateProgressMax=false)
        {
            ICollection<uint> deviceIds = _snapService.GetDevicesIds(SnapL_DeviceType.DEVICE_Z, _snapService.SendAndRecievePacket);

            List<SmartDevice> data = new List<SmartDevice>();

            if (updateProgressMax)
                snapProgressMax += deviceIds.Count;

            foreach (var id in deviceIds)
            {
                var sections = _snapService.GetDeviceData(id, out uint type);
                var deviceNew = _smartDeviceService.CreateSmartDeviceFromSections(sections);
                data.Add(deviceNew);
                if (updateProgressMax)
                    ChangePercentProgress(++snapProgress, snapProgressMax);
            }
            return data;
        }

        /// <summary>
        /// Reads one device's sections by id under Admin or Installer authorization. A non-null
        /// advancedParams selects the advanced-data read for those parameters; otherwise the full
        /// data is read in inputModel.Mode. Returns an empty list if the action is cancelled.
        /// </summary>
        public ICollection<SectionValue> ReadSmartDeviceData(ReadMemoryInputModel inputModel, uint id, ICollection<int> advancedParams)
        {
            List<SectionValue> result = new List<SectionValue>();
            var isMiniProg = _appConfiguration.GetConnectionType() == ConnectionType.MiniProg;

            TryDoingAction(() =>
            {
                _updateConnectionStep = inputModel.ConnectionFeedback.UpdateStepNumber;
                _feedbackModel = inputModel.ConnectionFeedback;
                _updateConnectionStep(ConnectionStep.Connecting);
                StartConnection(inputModel.Token, inputModel.ConnectionFeedback, !isMiniProg);
                var type = _snapService.GetDeviceType();
                var serialNumber = Converters.HexToUInt(_snapService.GetDeviceInfo(DeviceInfo.ScmdIdSerial));
                var code = GetCode(serialNumber, type, inputModel.ConnectionFeedback.GetSnapCode).Result;
                var authorizationType = _snapService.CheckCode(code);
                CheckAutorizationType(authorizationType, serialNumber, new List<AuthorizationType> { AuthorizationType.Admin, AuthorizationType.Installer });
                _updateConnectionStep(ConnectionStep.ReadingSmartDevice);

                snapProgress = 0;
                snapProgressMax = 1;

                var data = advancedParams != null ? _snapService.GetDeviceSmartAdvancedData(id, advancedParams, out _) : _snapService.GetDeviceData(id, out _, inputModel.Mode);
                ChangePercentProgress(++snapProgress, snapProgressMax);
                result = data.ToList();
            }, !isMiniProg, isMiniProg);

            return result;
        }

        /// <summary>
        /// Writes one smart device built from the given sections. A null code is refused before
        /// CheckCode is called.
        /// </summary>
        public void WriteSmartDeviceData(WriteMemoryInputModel inputModel, ICollection<SectionValue> deviceSections)
        {
            var isMiniProg = _appConfiguration.GetConnectionType() == ConnectionType.MiniProg;
            TryDoingAction(() =>
            {
                _updateConnectionStep = inputModel.ConnectionFeedback.UpdateStepNumber;
                _feedbackModel = inputModel.ConnectionFeedback;
                _updateConnectionStep(ConnectionStep.Connecting);
                StartConnection(inputModel.Token, inputModel.ConnectionFeedback, !isMiniProg);
                var type = _snapService.GetDeviceType();
                var serialNumber = Converters.HexToUInt(_snapService.GetDeviceInfo(DeviceInfo.ScmdIdSerial));
                var code = GetCode(serialNumber, type, inputModel.ConnectionFeedback.GetSnapCode).Result;
                if (code == null) 
                    throw new WrongCodeException() { SerialNumber = serialNumber };
                var authorizationType = _snapService.CheckCode(code);
                CheckAutorizationType(authorizationType, serialNumber, new List<AuthorizationType> { AuthorizationType.Admin, AuthorizationType.Installer });

                _updateConnectionStep(ConnectionStep.WritingSmartDevice);

                snapProgress = 0;
                snapProgressMax = 1;

                var packet = _snapService.GetWritePacketForSmartDevice(deviceSections);
                _snapService.WriteDeviceSnapL(packet);

                ChangePercentProgress(++snapProgress, snapProgressMax);
            }, !isMiniProg, isMiniProg);
        }

        /// <summary>
        /// Switches the panel mode and closes the connection. false is passed as
        /// isSetDiagnosticModeRequest, so EndConnection only closes and sends no diagnostic
        /// request; returns false if cancelled.
        /// </summary>
        public bool WriteSwitchMode(WriteMemoryInputModel inputModel, SnapL_ControlPanelMode newMode, SnapL_DeviceType deviceType)
        {
            return TryDoingAction(() =>
            {
                SwitchMode(inputModel, newMode, deviceType);

            }, false);
        }

        /// <summary>
        /// Switches the panel into the given mode for smart devices, waits for a detection packet,
        /// then re-reads the smart device list. The connection is closed in the finally, and the
        /// packet's data is parsed into sections afterwards.
        /// </summary>
        public SmartDevicesDetectModel WritePairUnpairSmart(WriteMemoryInputModel inputModel, SnapL_ControlPanelMode newMode)
        {
            ICollection<SmartDevice> returnedDevices = null;
            SnapPacket_Lr resultPacket = null;
            try
            {
                SwitchMode(inputModel, newMode, SnapL_DeviceType.DEVICE_Z);

                _updateConnectionStep(ConnectionStep.DetectingDevice);

                var t1 = Task.Run(() =>
                {
                   // A packet counts as a detection only when its Data is neither empty nor "0";
                   // the loop polls once per second and otherwise ends only through an exception.
                   while (resultPacket == null || string.IsNullOrEmpty(resultPacket.Data) || resultPacket.Data == "0")
                   {
                        Thread.Sleep(1000);
                        resultPacket = _snapService.DetectSmartDevice();
                   }
                }, inputModel.Token);

                Task.WaitAll(t1);

                _updateConnectionStep(ConnectionStep.SynchronizingData);

                // The list is read without progress reports.
                returnedDevices = GetSmartDevices(false);

                // The mode is reset to normal here only when the detection packet reports success.
                if (resultPacket.Result == true)
                {
                    ResetModeToNormal();
                }

            }
            catch (Exception e) when (e is OperationCanceledException || e.InnerException is OperationCanceledException)
            {
                // Both a direct cancellation and one wrapped by Task.WaitAll land here; the mode
                // is reset and the method goes on through the finally to the parse below.
                _logger.Error(Resource.OperationWasCancelled);
                ResetModeToNormal();
            }
            catch (Exception e) when (e.InnerException is TimeoutException)
            {
                // Timeouts are rethrown unwrapped from the AggregateException.
                throw e.InnerException;
            }
            finally
            {
                // On cancellation the reset is sent a second time here, after the one in the
                // catch.
                if (inputModel.Token.IsCancellationRequested)
                {
                    ResetModeToNormal();
                }

                EndConnection(true);
            }

            // Parsing uses only the packet already received, so it runs after the connection is
            // closed.
            var sections = _snapService.GetSectionsFromReadPacket(new SnapPacket_LR(resultPacket.Data), 10000, out var _);

            return new SmartDevicesDetectModel()
            {
                PacketData = sections,
                ReturnedDevices = returnedDevices
            };
        }

        /// <summary>
        /// Shared by WriteSwitchMode and WritePairUnpairSmart: connects with default arguments,
        /// requires a code, then issues the switch. It leaves the connection open for its caller.
        /// </summary>
        private void SwitchMode(WriteMemoryInputModel inputModel, SnapL_ControlPanelMode newMode, SnapL_DeviceType deviceType)
        {
            _updateConnectionStep = inputModel.ConnectionFeedback.UpdateStepNumber;
            _feedbackModel = inputModel.ConnectionFeedback;
            _updateConnectionStep(ConnectionStep.Connecting);
            StartConnection(inputModel.Token, inputModel.ConnectionFeedback);
            var type = _snapService.GetDeviceType();
            var serialNumber = Converters.HexToUInt(_snapService.GetDeviceInfo(DeviceInfo.ScmdIdSerial));
            var code = GetCode(serialNumber, type, inputModel.ConnectionFeedback.GetSnapCode).Result;
            if (code == null)
                throw new WrongCodeException() { SerialNumber = serialNumber };
            var authorizationType = _snapService.CheckCode(code);
            CheckAutorizationType(authorizationType, serialNumber, new List<AuthorizationType> { AuthorizationType.Admin, AuthorizationType.Installer });

            _updateConnectionStep(ConnectionStep.SwitchingPanelMode);

            snapProgress = 0;
            snapProgressMax = 1;

            _snapService.SwitchMode(newMode, deviceType);

            ChangePercentProgress(++snapProgress, snapProgressMax);
        }

        /// <summary>
        /// Sends an Ln packet after resetting the cancellation token, so it can go out even after
        /// cancellation; any error is logged and not rethrown, so catch and finally blocks can call
        /// this without raising.
        /// </summary>
        private void ResetModeToNormal()
        {
            try
            {
                var packet = new SnapPacket_Ln();
                _snapService.ResetCancellationToken();
                _snapService.SendAndRecievePacket(packet);
            }
            catch(Exception e)
            {
                _logger.Error(e);
            }
        }

        /// <summary>
        /// Re-reads the smart device list without TryDoingAction, with cancellation and timeout
        /// handling like WritePairUnpairSmart. The total starts at 1 and GetSmartDevices raises it
        /// by the device count: with 3 devices it is 4, the devices report 25, 50 and 75%, and the
        /// final step 100%. Returns null when cancelled.
        /// </summary>
        public ICollection<SmartDevice> RefreshSmartDevices(WriteMemoryInputModel inputModel)
        {
            ICollection<SmartDevice> returnedDevices = null;
            var isMiniProg = _appConfiguration.GetConnectionType() == ConnectionType.MiniProg;
            try
            {
                _updateConnectionStep = inputModel.ConnectionFeedback.UpdateStepNumber;
                _feedbackModel = inputModel.ConnectionFeedback;
                _updateConnectionStep(ConnectionStep.Connecting);
                StartConnection(inputModel.Token, inputModel.ConnectionFeedback, !isMiniProg);
                var type = _snapService.GetDeviceType();
                var serialNumber = Converters.HexToUInt(_snapService.GetDeviceInfo(DeviceInfo.ScmdIdSerial));
                var code = GetCode(serialNumber, type, inputModel.ConnectionFeedback.GetSnapCode).Result;
                if (code == null)
                    throw new WrongCodeException() { SerialNumber = serialNumber };
                var authorizationType = _snapService.CheckCode(code);
                CheckAutorizationType(authorizationType, serialNumber, new List<AuthorizationType> { AuthorizationType.Admin, AuthorizationType.Installer });

                _updateConnectionStep(ConnectionStep.ReadingDevices);

                snapProgress = 0;
                snapProgressMax = 1;

                returnedDevices = GetSmartDevices(true);

                ChangePercentProgress(++snapProgress, snapProgressMax);
            }
            catch (Exception e) when (e is OperationCanceledException || e.InnerException is OperationCanceledException)
            {
                _logger.Error(Resource.OperationWasCancelled);
                ResetModeToNormal();
            }
            catch (Exception e) when (e.InnerException is TimeoutException)
            {
                throw e.InnerException;
            }
            finally
            {
                if (inputModel.Token.IsCancellationRequested)
                {
                    ResetModeToNormal();
                }

                EndConnection(true);
            }

            return returnedDevices;
        }

        /// <summary>
        /// Removes devices either by class, when deviceIds is null, or by the listed ids through an
        /// LD packet. For DEVICE_Z the smart device list is read back and returned and the mode
        /// reset; for other classes null is returned.
        /// </summary>
        public object RemoveDevices(WriteMemoryInputModel inputModel, ICollection<int> deviceIds, SnapL_DeviceType deviceTypes)
        {
            object resultData = null;
            var isMiniProg = _appConfiguration.GetConnectionType() == ConnectionType.MiniProg;
            TryDoingAction(() =>
            {
                _updateConnectionStep = inputModel.ConnectionFeedback.UpdateStepNumber;
                _feedbackModel = inputModel.ConnectionFeedback;
                _updateConnectionStep(ConnectionStep.Connecting);
                StartConnection(inputModel.Token, inputModel.ConnectionFeedback, !isMiniProg);
                var type = _snapService.GetDeviceType();
                var serialNumber = Converters.HexToUInt(_snapService.GetDeviceInfo(DeviceInfo.ScmdIdSerial));
                var code = GetCode(serialNumber, type, inputModel.ConnectionFeedback.GetSnapCode).Result;
                if (code == null)
                    throw new WrongCodeException() { SerialNumber = serialNumber };
                var authorizationType = _snapService.CheckCode(code);
                CheckAutorizationType(authorizationType, serialNumber, new List<AuthorizationType> { AuthorizationType.Admin, AuthorizationType.Installer });

                _updateConnectionStep(ConnectionStep.RemovingDevices);

                snapProgress = 0;
                snapProgressMax = 1;

                if (deviceIds == null)
                {
                    try
                    {
                        _snapService.RemoveDevices(deviceTypes);
                    }
                    catch (WirelessDeviceException e)
                    {
                        // A WirelessDeviceException with error code 'H' resets the panel mode
                        // before being rethrown; other codes are rethrown without a reset.
                        if (e.ErrorCode == 'H')
                        {
                            ResetModeToNormal();
                        }

                        throw;
                    }

                }
                else
                {
                    var packet = new SnapPacket_LD() { DevicesToRemoveIds = deviceIds.ToArray() };
                    _snapService.SendAndRecievePacket(packet);
                }

                if (deviceTypes == SnapL_DeviceType.DEVICE_Z)
                {
                    // Same progress pattern as RefreshSmartDevices: the total grows by the device
                    // count.
                    resultData = GetSmartDevices(true);
                    ResetModeToNormal();
                }

                ChangePercentProgress(++snapProgress, snapProgressMax);
            }, !isMiniProg, isMiniProg);

            return resultData;
        }
        /// <summary>
        /// Replaces the panel's smart-home scripts: the configuration is converted to MultiData
        /// items with CRC-32 as hash function, all sectors are cleared, and each item is
        /// serialized, patched by UpdateMultiDataCrc and written to its own sector index. A failed
        /// sector write does not stop the loop but adds a warning, and the warnings are returned.
        /// </summary>
        public ICollection<string> WriteSmartHomeConfiguation(SmartHomeConfiguration configuration)
        {
            var config = new SmartHomeConfigurationInputModel
            {
                Configuration = configuration,
                HashFunction = _crcService.GetCrc32
            };

            var warningList = new List<string>();
            var multiData = _tclService.Convert(config);
            snapProgress = 0;
            // The extra step is the sector clear: with 4 items the total is 5, the clear reports
            // 20% and each item 20% more.
            snapProgressMax = multiData.Count() + 1;

            _snapService.ClearAllSectors();
            ChangePercentProgress(++snapProgress, snapProgressMax);

            foreach (var data in multiData)
            {
                var content = _binarySerializeService.Serialize(data);
                UpdateMultiDataCrc(content);

                if (!_snapService.WriteSector(data.Header.SectorIndex, content))
                {
                    // An item whose TCL text contains "SCENE-RUN-" is labelled a scene in the
                    // warning, any other a rule.
                    var isScene = data.Tcl.Contains("SCENE-RUN-");
                    warningList.Add($"{(isScene ? Resource.Scene : Resource.Rule)} \"{data.Options.Label}\"");
                }

                ChangePercentProgress(++snapProgress, snapProgressMax);
            }

            return warningList;
        }

        /// <summary>
        /// Uploads a single scene built from the given actions under a test name and runs it on the
        /// panel. Unlike WriteSmartHomeConfiguation, only that scene's sector is cleared and
        /// rewritten, and every failure raises an exception that TryDoingAction passes on.
        /// </summary>
        public void TestSmartHomeScene(ConnectionInputModel inputModel, string sceneName, IEnumerable<Tcl.Domain.Actions.TclAction> actions)
        {
            var isMiniProg = _appConfiguration.GetConnectionType() == ConnectionType.MiniProg;
            TryDoingAction(() =>
            {
                _updateConnectionStep = inputModel.ConnectionFeedback.UpdateStepNumber;
                _feedbackModel = inputModel.ConnectionFeedback;
                _updateConnectionStep(ConnectionStep.Connecting);
                StartConnection(inputModel.Token, inputModel.ConnectionFeedback, !isMiniProg);
                var serialNumber = Converters.HexToUInt(_snapService.GetDeviceInfo(DeviceInfo.ScmdIdSerial));
                var type = _snapService.GetDeviceType();
                var code = GetCode(serialNumber, type, inputModel.ConnectionFeedback.GetSnapCode).Result;
                if (code == null)
                    throw new WrongCodeException() { SerialNumber = serialNumber };
                var authorizationType = _snapService.CheckCode(code);
                CheckAutorizationType(authorizationType, serialNumber, new List<AuthorizationType> { AuthorizationType.Admin, AuthorizationType.Installer });

                _updateConnectionStep(ConnectionStep.WritingSmartHomeScene);

                snapProgress = 0;
                // Three steps, conversion, sector clear and sector write, give 33, 66 and 100%,
                // since 200/3 is truncated to 66.
                snapProgressMax = 3;
               
                // The prefix is added before shortening, so the 31-byte limit applies to the whole
                // test name, which is also the name used to run the scene.
                var testSceneName = $"TEST_{sceneName}".ShortenStringToByteSize(31);

                var config = new SmartHomeConfigurationInputModel
                {
                    Configuration = new SmartHomeConfiguration
                    {
                        Scenes = new List<Tcl.Domain.Scenes.ITclScene>
                        {
                            new Tcl.Domain.Scenes.TclScene
                            {
                                Name = testSceneName,
                                Actions = actions
                            }
                        }
                    },
                    HashFunction = _crcService.GetCrc32
                };

                // A null result means the test scene could not be converted, and is reported as
                // FormatException.
                var multiData = _tclService.ConvertTestConfiguration(config);
                if (multiData == null)
                {
                    throw new FormatException();
                }

                ChangePercentProgress(++snapProgress, snapProgressMax);

                if (!_snapService.ClearSector(multiData.Header.SectorIndex))
                {
                    throw new InvalidOperationException();
                }

                ChangePercentProgress(++snapProgress, snapProgressMax);

                var content = _binarySerializeService.Serialize(multiData);
                UpdateMultiDataCrc(content);

                if (!_snapService.WriteSector(multiData.Header.SectorIndex, content))
                {
                    throw new InvalidOperationException();
                }

                ChangePercentProgress(++snapProgress, snapProgressMax);

                _updateConnectionStep(ConnectionStep.RunningSmartHomeScene);

                if(!_snapService.RunScene(testSceneName))
                {
                    throw new InvalidOperationException();
                }
            }, !isMiniProg, isMiniProg);
        }

        /// <summary>
        /// Patches a serialized MultiData in place: the CRC-32 is computed first, from the content
        /// as serialized, then the data length and the CRC are written at their fixed indexes. The
        /// length is the content length minus MultiDataHeader.SizeWithoutPartsDesc, cast to ushort,
        /// which keeps only the low 16 bits: 70000 would be stored as 4464. It must run after
        /// serialization and before the bytes are written to a sector.
        /// </summary>
        private void UpdateMultiDataCrc(byte[] content)
        {
            var crc = _crcService.GetCrc32(content, MultiDataHeader.SizeWithoutPartsDesc);
            var dataLength = content.Length - MultiDataHeader.SizeWithoutPartsDesc;
            Functions.Replace(content, MultiData.DataLengthIndex, ((ushort)dataLength).ToBytes());
            Functions.Replace(content, MultiData.CrcIndex, crc.ToBytes());
        }

        /// <summary>
        /// Reads sectors 1 to the given count and collects the rules of each valid one; scenes in
        /// the stored data are not copied. Progress is reported before each sector is examined: 4
        /// sectors give 25, 50, 75 and 100%, then a final 100% after the loop.
        /// </summary>
        public SmartHomeConfiguration ReadSmartHomeConfiguration(int smartHomeSectorsCount)
        {
            snapProgressMax = smartHomeSectorsCount;
            var configuration = new SmartHomeConfiguration();
            var info = _snapService.GetSectorsInfo();

            for (byte i = 1; i <= smartHomeSectorsCount; i++)
            {
                ChangePercentProgress(i, smartHomeSectorsCount);
                // Sectors that the sector info marks as holding no valid script, and sectors whose
                // read returns null, are skipped.
                if (!info.IsScriptValid(i))
                {
                    continue;
                }

                var content = _snapService.ReadSector(i);
                if (content == null)
                {
                    continue;
                }

                // Binary deserialization is outside the try, so an exception from it propagates;
                // only JSON errors below are logged and the sector skipped.
                var multiData = _binarySerializeService.Deserialize<MultiData>(content);

                try
                {
                    // ApplicationData holds the configuration as JSON, and StringEnumConverter
                    // lets enums be given by name.
                    var deserializedConfig = Newtonsoft.Json.JsonConvert.DeserializeObject<SmartHomeConfiguration>(multiData.ApplicationData, new Newtonsoft.Json.JsonSerializerSettings
                    {
                        TypeNameAssemblyFormatHandling = Newtonsoft.Json.TypeNameAssemblyFormatHandling.Simple,
                        Converters = new List<Newtonsoft.Json.JsonConverter>
                        {
                            new Newtonsoft.Json.Converters.StringEnumConverter()
                        }
                    });

                    // Entries stored with SmartHomeConfiguration.DebugVersion are skipped and
                    // contribute no rules.
                    if (deserializedConfig.Version == SmartHomeConfiguration.DebugVersion)
                    {
                        continue;
                    }

                    foreach (var scene in deserializedConfig.Rules)
                    {
                        configuration.Rules.Add(scene);
                    }
                }
                catch (Exception e)
                {
                    _logger.Error($"Cannot deserialize rule {i}: {e}");
                }
            }

            // Reports completion through _feedbackModel, which the calling operation must have
            // set.
            _feedbackModel.ChangeProgressValue(100);

            return configuration;
        }
    }
    
}
