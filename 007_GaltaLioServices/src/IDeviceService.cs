/*
 * Creates, identifies, clones and synchronizes device objects. A device can come from a parsed
 * Config, from an EmiConfig plus an authorization type, from an input model, from a bare
 * DeviceType, or from raw product id, version, software module and flash values. Several factory
 * and lookup methods take a flag, false by default, that admits unsupported device types.
 */
using System.Collections.Generic;
using GaltaLio.DataContext;
using GaltaLio.Domain.BaseModel;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Consts;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Models;

namespace GaltaLio.Services
{
    public interface IDeviceService
    {
        IDevice CreateNewDevice(Config config, bool allowUnsupported = false);
        IDevice CreateNewDevice(EmiConfig emiConfig, AuthorizationType authorizationType, bool allowUnsupported = false);
        IDevice CreateNewDevice(CreateNewDeviceInputData inputData);
        IDevice CreateNewDevice(DeviceType type);
        IDevice CreateNewDevice(CreateNewDeviceInputData inputModel, ICollection<DeviceSnapL> devices);
        /// <summary>
        /// Returns the device and also passes out, through the out list, the wireless devices the
        /// import could not carry over.
        /// </summary>
        IDevice CreateNewDeviceWithImport(Config config, EmiConfig emiConfigToImport, AuthorizationType authorizationType, out List<WirelessDevice> unsupportedDevices);
        DeviceType GetDeviceTypeUsingBasicInfo(string strProdId, string strProdVer, string strSoftModules, string strFlash);
        /// <summary>
        /// The numeric overload gives flash a default of 0, while the string overload requires all
        /// four values.
        /// </summary>
        DeviceType GetDeviceTypeUsingBasicInfo(uint strProdId, uint strProdVer, uint strSoftModules, uint strFlash = 0);
        DeviceType GetDeviceType(Config config);
        IDevice GetDeviceUsingBasicInfo(string strProdId, string strProdVer, string strSoftModules, string strFlash, bool alsoUnsupported = false);
        IDevice GetDeviceUsingBasicInfo(uint strProdId, uint strProdVer, uint strSoftModules, uint strFlash, bool alsoUnsupported = false);
        uint GetEfifoSyslogPageSize(int efifoVersion);
        void Synchronize(IDevice originalDevice, IObservableDevice observableDevice);
        /// <summary>
        /// Compares the modules a configuration requires with those of the connected device.
        /// GetConfigRequiredModules exposes the required set on its own.
        /// </summary>
        bool CheckConfigRequiredModules(IDevice configDevice, IDevice connectedDevice);
        DeviceModules GetConfigRequiredModules(IDevice device);
        DeviceType GetDeviceTypeFromString(string device);
        IDevice GetDeviceClone(IDevice baseDevice);
        IList<IDevice> GetAllSupportedDevices();
        /// <summary>
        /// Builds a device of the chosen type from the text in blankContent.
        /// </summary>
        IDevice DeserializeDevice(DeviceType selectedDeviceType, string blankContent);
    }
}
