/*
 * Runs configuration read, configuration write, firmware upload and firmware unlock against a
 * device through one shared OcsClient, chaining OCS step objects. Each public method first sets
 * the client's token provider and then runs a step that reads the device attributes, except
 * UnlockDevice, which goes straight to its unlock step. It then runs the operation step and, for
 * writes, sends a RESET command. Config and firmware operations register the connection id in the
 * service context's active task sets and always remove it in a finally block. Every failure is
 * logged and rethrown unchanged.
 */
using System;
using GaltaLio.Domain;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Exceptions;
using GaltaLio.Models;
using GaltaLio.Services.ConnectionService.OcsConnectionService;
using GaltaLio.Services.ConnectionService.OcsConnectionService.Steps;
using GaltaLio.Services.OsmCommandClient;
using NLog;

namespace GaltaLio.Services
{
    public class OcsConnectionService : IOcsConnectionService
    {
        public const int ReadMultiPackets = 8;
        private readonly IDeviceService _deviceService;
        private readonly IMemoryMapService _memoryMapService;
        private readonly ICrcService _crcService;
        private readonly ICryptographyService _cryptographyService;
        private readonly IServiceContext _serviceContext;
        private readonly ILogger _logger;

        /// <summary>
        /// A single client is shared by all calls on this service, and each public method replaces
        /// its token provider before use.
        /// </summary>
        private readonly OcsClient _ocsClient;
        public OcsConnectionService(IDeviceService deviceService, IMemoryMapService memoryMapService, ICrcService crcService, ICryptographyService cryptographyService, IServiceContext serviceContext)
        {
            _deviceService = deviceService;
            _memoryMapService = memoryMapService;
            _crcService = crcService;
            _cryptographyService = cryptographyService;
            _serviceContext = serviceContext;
            _logger = LogManager.GetCurrentClassLogger();
            _ocsClient = new OcsClient();
        }

        /// <summary>
        /// Reads the device attributes and checks that the device is a supported LX or CP model. It
        /// then downloads the memory map and builds a fresh installer-level device from the decoded
        /// config and from the serial, firmware and product attributes.
        /// </summary>
        public IDevice ReadConfiguration(OsmDeviceBasicInfo osmDevice, Func<string> getToken, Guid connectionId)
        {
            DeviceAttributesSet deviceAttributes = null;
            IDevice newDevice = null;
            IDevice loadedDevice = null;

            try
            {
                // The connection id is registered before any work begins, and the finally block
                // removes it again whether the read succeeds or throws.
                _serviceContext.ActiveConfigTasks.Add(connectionId);
                _ocsClient.SetToken(getToken);
                OcsStepGetAttribute getAttribute = new OcsStepGetAttribute(_ocsClient, OsmClientWorkingMode.Read, osmDevice, _serviceContext, connectionId);
                deviceAttributes = getAttribute.Run();

                newDevice = GetDevice(deviceAttributes);
                // Because | binds tighter than ||, this reads as "null, or (unsupported or family
                // not LX/CP)", and the short-circuit || keeps the property accesses off a null
                // device.
                if ((newDevice == null) || !newDevice.Supported | ((newDevice.Properties.FamilyType != FamilyType.LX) & (newDevice.Properties.FamilyType != FamilyType.CP)))
                {
                    throw new NotSupportedDeviceException(newDevice?.Type ?? DeviceType.None);
                }

                Config config = new Config();
                DeviceType deviceType = newDevice.Type;
                // If OnDeviceAttributes is invoked, it replaces the captured attributes and device
                // type, and the CreateNewDevice call below then uses those newer values.
                OsmClientActions actions = new OsmClientActions()
                {
                    OnDeviceAttributes = (DeviceAttributesSet attributes) =>
                    {
                        deviceAttributes = attributes;
                        loadedDevice = GetDevice(attributes);
                        deviceType = loadedDevice.Type;
                        return loadedDevice;
                    },

                    OnConfigRead = (byte[] configData, bool cancelled) =>
                    {
                        if (!cancelled)
                        {
                            // A cancelled read leaves config as the empty Config created above.
                            config = _memoryMapService.Deserialize(configData, false, DeviceType.None);
                        }
                    }
                };
                ReadMemoryMap(newDevice, osmDevice, actions, connectionId);

                newDevice = _deviceService.CreateNewDevice(new CreateNewDeviceInputData()
                {
                    DeviceType = deviceType,
                    AuthorizationType = AuthorizationType.Installer,
                    SerialNumber = deviceAttributes.Value(DeviceInfo.ScmdIdSerial),
                    Firmware = deviceAttributes.Value(DeviceInfo.FirmwareVersion),
                    Hardware = deviceAttributes.Value(DeviceInfo.ScmdIdProdId),
                    Config = config
                });
            }
            catch (Exception ex)
            {
                _logger.Error("ERROR!");
                _logger.Error(ex);
                // A bare throw rethrows the original exception with its stack trace after logging.
                throw;
            }
            finally
            {
                _serviceContext.ActiveConfigTasks.Remove(connectionId);
            }

            return newDevice;
        }

        /// <summary>
        /// The step is sized by the device's receive buffer. Its result is passed to OnConfigRead
        /// as not cancelled, and Finished is invoked only if the caller set it.
        /// </summary>
        private void ReadMemoryMap(IDevice device, OsmDeviceBasicInfo osmDevice, OsmClientActions actions, Guid connectionId)
        {
            OcsStepGetConfiguration getConfiguration = new OcsStepGetConfiguration(_ocsClient, osmDevice, (int)device.Properties.Hardware.RecvBufferSize, _logger, _serviceContext, connectionId);
            actions.OnConfigRead?.Invoke(getConfiguration.Run(), false);
            actions.Finished?.Invoke(false, null);
        }

        /// <summary>
        /// Looks up the device model from four attribute strings: product id, product version, soft
        /// modules and flash size, passed in that order with a true flag.
        /// </summary>
        private IDevice GetDevice(DeviceAttributesSet attributes)
        {
            var hardware = attributes.GetStr(DeviceInfo.ScmdIdProdId);
            var hardware2 = attributes.GetStr(DeviceInfo.ScmdIdProdVer);
            var firmware = attributes.GetStr(DeviceInfo.ScmdIdSnapSoftModules);
            var moduleId = attributes.GetStr(DeviceInfo.ScmdIdFlashSize);
            return _deviceService.GetDeviceUsingBasicInfo(hardware, hardware2, firmware, moduleId, true);
        }

        /// <summary>
        /// The checks run in a fixed order: a null device raises ArgumentException, a family
        /// differing from the connected device raises WrongDeviceTypeException, and an unsupported
        /// device or a family other than LX or CP raises NotSupportedDeviceException. The id is
        /// added before these checks, so the finally block still clears it when one fails.
        /// </summary>
        public void WriteConfiguration(OsmDeviceBasicInfo osmDevice, IDevice device, Func<string> getToken, Guid connectionId)
        {
            try
            {
                _serviceContext.ActiveConfigTasks.Add(connectionId);
                _ocsClient.SetToken(getToken);
                if (device == null)
                {
                    throw new ArgumentException();
                }
                if (device.Properties.FamilyType != osmDevice.Type)
                {
                    throw new WrongDeviceTypeException();
                }
                if (!device.Supported || ((device.Properties.FamilyType != FamilyType.LX) & (device.Properties.FamilyType != FamilyType.CP)))
                {
                    throw new NotSupportedDeviceException(device.Type);
                }

                OcsStepGetAttribute getAttribute = new OcsStepGetAttribute(_ocsClient, OsmClientWorkingMode.WriteViaOcs, osmDevice, _serviceContext, connectionId);
                DeviceAttributesSet attributes = getAttribute.Run();

                OcsStepSendConfiguration sendConfiguration = new OcsStepSendConfiguration(_ocsClient, osmDevice, attributes, device, _crcService, _cryptographyService, _memoryMapService, _logger, _serviceContext, connectionId);
                sendConfiguration.Run();

                // Reset device
                _ocsClient.SendAnyCommand(osmDevice, "RESET");
            }
            catch (Exception ex)
            {
                _logger.Error("ERROR!");
                _logger.Error(ex);
                throw;
            }
            finally
            {
                _serviceContext.ActiveConfigTasks.Remove(connectionId);
            }
        }

        /// <summary>
        /// Unlike configuration, PX devices are accepted here, and the id is tracked in the
        /// firmware task set rather than the config set.
        /// </summary>
        public void WriteFirmware(OsmDeviceBasicInfo osmDevice, Func<string> getToken, Guid connectionId, byte[] firmwareData, FirmwarePack firmwarePack)
        {
            try
            {
                _ocsClient.SetToken(getToken);
                _serviceContext.ActiveFirmwareTasks.Add(connectionId);
                byte[] data = firmwareData;

                if (osmDevice.Type != FamilyType.LX && osmDevice.Type != FamilyType.PX
                                                 && osmDevice.Type != FamilyType.CP)
                {
                    throw new NotSupportedDeviceException(osmDevice.Type);
                }
                OcsStepGetAttribute getAttribute = new OcsStepGetAttribute(_ocsClient, OsmClientWorkingMode.FirmwareViaOcs, osmDevice, _serviceContext, connectionId);
                DeviceAttributesSet attributes = getAttribute.Run();

                // When a firmware pack is given, it overrides firmwareData: the image is chosen by
                // the device's firmware reference key, and a key with no image in the pack fails
                // the update.
                if (firmwarePack != null)
                {
                    var firmwareReferenceKey = attributes.GetStr(DeviceInfo.FirmwareReferenceKey);
                    data = firmwarePack.FirmwareFileDataByReferenceKey(firmwareReferenceKey);
                    if (data == null)
                    {
                        throw new FirmwareUpdateException(false, true);
                    }
                }

                OcsUploadFirmwareInputModel osmInputModel = new OcsUploadFirmwareInputModel
                {
                    Device = osmDevice,
                    FirmwareCode = null,
                    FirmwareData = data
                };

                OcsStepSendFirmware sendFirmware = new OcsStepSendFirmware(_ocsClient, osmInputModel, _serviceContext, _logger, connectionId);
                bool upgradeResult = sendFirmware.Run();
                // A false result from the upload step becomes an exception, so the reset below
                // only follows a successful upload.
                if (!upgradeResult)
                {
                    throw new FirmwareUpdateException();
                }

                // Reset device
                _ocsClient.SendAnyCommand(osmDevice, "RESET");
            }
            catch (Exception ex)
            {
                _logger.Error("ERROR!");
                _logger.Error(ex);
                throw;
            }
            finally
            {
                _serviceContext.ActiveFirmwareTasks.Remove(connectionId);
            }             
        }

        /// <summary>
        /// Returns the unlock step's own result, and this call does not register the connection id
        /// in any active task set.
        /// </summary>
        public bool UnlockDevice(OsmDeviceBasicInfo osmDevice, Func<string> getToken, Guid connectionId, string updateFirmwareCode)
        {
            try
            {
                _ocsClient.SetToken(getToken);

                OcsStepUnlockFirmwareUpdate unlockDevice = new OcsStepUnlockFirmwareUpdate(_ocsClient, osmDevice, _serviceContext, _logger, updateFirmwareCode);

                return unlockDevice.Run();
            }
            catch (Exception ex)
            {
                _logger.Error("ERROR!");
                _logger.Error(ex);
                throw;
            }
        }
    }
}
