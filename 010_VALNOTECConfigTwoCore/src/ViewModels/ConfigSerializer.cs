/*
 * Converts a binary device configuration file into a JSON file, but only when the configuration's
 * service code matches the one the caller passes in. SerializeToJson builds its services by hand,
 * reads the whole input file and deserializes it into an EMI configuration. It then turns that
 * configuration into a device object and wraps the device in one of the private DTO classes before
 * serializing. The DTOs copy the device's collections into new lists and reduce the configuration
 * to its parameter lists and header section ranges, so the JSON holds only the members these
 * classes expose.
 */
using System;
using System.Collections.Generic;
using System.IO;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Partitions;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Domain.Users;
using GaltaLio.Services;
using GaltaLio.DataContext;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class ConfigSerializer
    {
        /// <summary>
        /// The output file is created or overwritten only after the service code matches. On a
        /// mismatch the method returns with nothing written and gives the caller no signal.
        /// </summary>
        public void SerializeToJson(string serviceCode, string filePathRead, string filePathWrite)
        {
            try
            {
                var serializeService = new JsonSerializeService();
                // The same memoryMapService instance goes into both EmiService and DeviceService
                // and is used again for the service code check, so all three read the
                // configuration through one map service.
                var memoryMapService = new MemoryMapService(new BinarySerializeService(), new CryptographyService(), new CrcService());
                var parserService = new SmartDeviceService(null);
                var emiService = new EmiService(memoryMapService, null, new CryptographyService(), new WirelessDeviceService(null), new SmartDeviceService(null), new UserService(new DataContext(), new CrcService(), new CryptographyService()), new CrcService());
                var deviceService = new DeviceService(new WirelessDeviceService(null), memoryMapService, new BinarySerializeService(), parserService);
                var emiData = File.ReadAllBytes(filePathRead);
                var emiConfig = emiService.Deserialize(emiData);
                // Every device is built here with Admin authorization and the flag set to false,
                // whatever the input file holds.
                var device = deviceService.CreateNewDevice(emiConfig, AuthorizationType.Admin, false);

                // The string comparison is ordinal and case-sensitive, so "A1" and "a1" do not
                // match and the export is skipped.
                if (memoryMapService.GetParam<CpxServiceCode>(device.Config).Value != serviceCode)
                {
                    return;
                }

                object deviceDTO = null;

                // The CPX check runs first, so a device implementing both interfaces is exported
                // in the CPX shape. If neither interface matches, deviceDTO stays null and that
                // null is what gets passed to Serialize.
                if (device is ICpxDevice cpxDevice)
                {
                    deviceDTO = new CpxDeviceDTO(cpxDevice);
                }
                else if (device is ITransmitterDevice transmitterDevice)
                {
                    deviceDTO = new TranmitterDeviceDTO(transmitterDevice);
                }

                var json = serializeService.Serialize(deviceDTO);
                // The serializer's result is turned into text with ToString before it is written.
                File.WriteAllText(filePathWrite, json.ToString());
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// This is the CPX-shaped snapshot of a device. Each collection is copied into a new List,
        /// so later adds or removes on the device do not change these lists, but the elements are
        /// still the same object references. MonitoringEvents is held by reference and not copied.
        /// </summary>
        private class CpxDeviceDTO
        {

            public List<WirelessInput> WirelessInputs { get; set; }
            public List<SmartTag> SmartTags { get; set; }
            public List<RemoteController> RemoteControllers { get; set; }
            public List<WirelessOutput> WirelessOutputs { get; set; }
            public uint? SerialNumber { get; set; }
            public List<SmartDevice> SmartDevices { get; set; }
            public AuthorizationType AuthorizationType { get; set; }
            public ConfigDTO Config { get; set; }
            public CpxMonitoringEvents MonitoringEvents { get; set; }
            public List<IChannel> ChannelTypes { get; set; }
            public List<IUser> Users { get; set; }
            public List<CpxPartition> Partitions { get; set; }
            public List<IInput> WiredInputs { get; set; }
            public List<IOutput> WiredOutputs { get; set; }
            public List<DeviceModule> Modules { get; set; }

            public CpxDeviceDTO(ICpxDevice device)
            {
                WirelessInputs = new List<WirelessInput>(device.WirelessInputs);
                SmartTags = new List<SmartTag>(device.SmartTags);
                RemoteControllers = new List<RemoteController>(device.RemoteControllers);
                WirelessOutputs = new List<WirelessOutput>(device.WirelessOutputs);
                SerialNumber = device.SerialNumber;
                SmartDevices = new List<SmartDevice>(device.SmartDevices);
                AuthorizationType = device.AuthorizationType;
                Config = new ConfigDTO(device.Config);
                MonitoringEvents = device.MonitoringEvents;
                ChannelTypes = new List<IChannel>(device.ChannelTypes);
                Users = new List<IUser>(device.Users);
                Partitions = new List<CpxPartition>(device.Partitions);
                WiredInputs = new List<IInput>(device.WiredInputs);
                WiredOutputs = new List<IOutput>(device.WiredOutputs);
                Modules = new List<DeviceModule>(device.Modules);
            }
        }

        /// <summary>
        /// This is the transmitter-shaped snapshot. It has no wireless inputs or outputs, smart
        /// tags, remote controllers, smart devices, users or modules, so those never appear in a
        /// transmitter's JSON.
        /// </summary>
        private class TranmitterDeviceDTO
        {
            public uint? SerialNumber { get; set; }
            public AuthorizationType AuthorizationType { get; set; }
            public ConfigDTO Config { get; set; }
            public List<IChannel> ChannelTypes { get; set; }
            public List<TransmitterPartition> Partitions { get; set; }
            public List<IInput> WiredInputs { get; set; }
            public List<IOutput> WiredOutputs { get; set; }
            public TransmitterMonitoringEvents MonitoringEvents { get; set; }

            public TranmitterDeviceDTO(ITransmitterDevice device)
            {
                MonitoringEvents = device.MonitoringEvents;
                SerialNumber = device.SerialNumber;
                AuthorizationType = device.AuthorizationType;
                Config = new ConfigDTO(device.Config);
                ChannelTypes = new List<IChannel>(device.ChannelTypes);
                Partitions = new List<TransmitterPartition>(device.Partitions);
                WiredInputs = new List<IInput>(device.WiredInputs);
                WiredOutputs = new List<IOutput>(device.WiredOutputs);
            }
        }

        /// <summary>
        /// Flattens a Config into one list per parameter category (byte, word, dword, the sized
        /// string groups, Dta and Str) plus its header. Each list is a shallow copy.
        /// </summary>
        private class ConfigDTO
        {

            public IList<Param> ByteParams { get; set; }
            public IList<Param> WordParams { get; set; }
            public IList<Param> DwordParams { get; set; }
            public IList<Param> Str8Params { get; set; }
            public IList<Param> Str16Params { get; set; }
            public IList<Param> Str32Params { get; set; }
            public IList<Param> Str64Params { get; set; }
            public IList<Param> Str128Params { get; set; }
            public IList<Param> Str256Params { get; set; }
            public IList<Param> DtaParams { get; set; }
            public IList<Param> StrParams { get; set; }
            public ConfigHeaderDTO ConfigHeader { get; set; }

            public ConfigDTO(GaltaLio.Domain.MemoryMap.Config config)
            {
                ConfigHeader = new ConfigHeaderDTO(config.ConfigHeader);
                ByteParams = new List<Param>(config.ByteParams);
                WordParams = new List<Param>(config.WordParams);
                DwordParams = new List<Param>(config.DwordParams);
                Str8Params = new List<Param>(config.Str8Params);
                Str16Params = new List<Param>(config.Str16Params);
                Str32Params = new List<Param>(config.Str32Params);
                Str64Params = new List<Param>(config.Str64Params);
                Str128Params = new List<Param>(config.Str128Params);
                Str256Params = new List<Param>(config.Str256Params);
                DtaParams = new List<Param>(config.DtaParams);
                StrParams = new List<Param>(config.StrParams);
            }
        }

        /// <summary>
        /// Only the header's section ranges are carried into the JSON.
        /// </summary>
        private class ConfigHeaderDTO
        {
            public List<SectionRange> SectionRanges { get; set; }

            public ConfigHeaderDTO(ConfigHeader configHeader)
            {
                SectionRanges = new List<SectionRange>(configHeader.SectionRanges);
            }
        }
    }
}
