/*
 * Creates device models from a device type. AllDevices serves as a registry of prototype
 * instances, and GetBlankDevice looks up a type in it and returns a new, empty instance. The
 * CreateDevice overloads then send that blank device to a transmitter builder or a CPX builder
 * depending on which interface it implements. Transmitter devices only ever receive the config,
 * while CPX devices can also receive keypads, sirens, detectors, users, tags, remote controllers
 * and smart-home data, depending on the overload. Every overload returns null when no supported
 * blank device exists for the type.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.Ag.Models;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Device.CpxDevice.Models;
using GaltaLio.Domain.Device.Transmitters;
using GaltaLio.Domain.Device.Transmitters.EpxDevices.Models;
using GaltaLio.Domain.Device.Transmitters.ExDevices.Models;
using GaltaLio.Domain.Device.Transmitters.LxDevices.Models;
using GaltaLio.Domain.Device.Transmitters.PxDevices.Models;
using GaltaLio.Domain.Device.Transmitters.WxDevices.Models;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Models;
using GaltaLio.Services.DeviceBuilder;
using GaltaLio.Services;

namespace GaltaLio.Factories
{
    public static class DeviceFactory
    {
        /// <summary>
        /// The prototypes are only read, never returned; GetBlankDevice creates a fresh instance of
        /// the matching prototype's runtime type. Because the search stops at the first match, list
        /// order decides which entry wins if two share a DeviceType.
        /// </summary>
        public static readonly ICollection<IDevice> AllDevices = new List<IDevice>()
            {
                new Epx400(),
                new Epx400xC(),
                new Epx400a20cu(),
                new Lx20b(),
                new Lx2nb(),
                new Lx2M(),
                new Lx3NB(),
                new Lx400xC(),
                new LX30b(),
                
                new Px100d(),
                new Px100n(),
                new Px200n(),
                new Px200nb(),

                new Lx10(),
                new Ex10(),
                new Lx20(),
                new Lx20s(),
                new Ex20(),
                new Lx1nb(),
                new Wx2nb(),
                new Lx2n(),
                new Lx20g(),
                new Lx20gl(),

                new Cpx300w(),
                new Cpx230nwb(),
                new Cpx220nwb(),
                new Cpx200nwb(),
                new Cpx200nw(),
                new Cpx200nb(),
                new Cpx200n(),

                new ActiveTrack2(),
                new ActiveTrack(),
                new ActiveTrackBP(),
                new ActiveGuard()
            };

        /// <summary>
        /// Returns null when no prototype has the type. It also returns null when the first
        /// matching prototype is unsupported and allowUnsupported is false, because the loop breaks
        /// rather than looking for another match.
        /// </summary>
        public static IDevice GetBlankDevice(DeviceType type, bool allowUnsupported = false)
        {
            IDevice result = null;
            foreach (IDevice device in AllDevices)
            {
                if (device.Type == type)
                {
                    if (!device.Supported && !allowUnsupported)
                    {
                        break;
                    }

                    // A new instance is made with the runtime type's parameterless constructor, so
                    // callers can change it without affecting the shared prototype.
                    result = (IDevice)System.Activator.CreateInstance(device.GetType());
                    break;
                }
            }

            return result;
        }

        /// <summary>
        /// Applies only the config for both families. If the blank device is null or implements
        /// neither interface, both checks fail and the result stays null.
        /// </summary>
        public static IDevice CreateDevice(DeviceBuilderBasicInputData input, Config config, DeviceType type, bool allowUnsupported = false)
        {
            IDevice baseDevice = GetBlankDevice(type, allowUnsupported);
            IDevice result = null;

            // The transmitter check comes first, so a type implementing both interfaces would be
            // built as a transmitter.
            if (baseDevice is ITransmitterDevice transmitterDevice)
            {
                TransmitterDeviceBuilder builder = new TransmitterDeviceBuilder(input.MemoryMapService, transmitterDevice);
                result = builder.AddConfig(config).Build();
            }
            else if (baseDevice is ICpxDevice cpxDevice)
            {
                CpxDeviceBuilder builder = new CpxDeviceBuilder(input.MemoryMapService, input.SerializeService, input.WirelessDeviceService, input.SmartDeviceService, cpxDevice);
                result = builder.AddConfig(config).Build();
            }

            return result;
        }

        /// <summary>
        /// Without an allowUnsupported argument, unsupported types give a null blank device and so
        /// a null result. For transmitters the extra data is ignored entirely.
        /// </summary>
        public static IDevice CreateDevice(DeviceBuilderBasicInputData input, Config config, DeviceType type, ConfigExtraData extraData)
        {
            IDevice baseDevice = GetBlankDevice(type);
            IDevice result = null;

            if (baseDevice is ITransmitterDevice transmitterDevice)
            {
                TransmitterDeviceBuilder builder = new TransmitterDeviceBuilder(input.MemoryMapService, transmitterDevice);
                result = builder.AddConfig(config).Build();
            }
            else if (baseDevice is ICpxDevice cpxDevice)
            {
                CpxDeviceBuilder builder = new CpxDeviceBuilder(input.MemoryMapService, input.SerializeService, input.WirelessDeviceService, input.SmartDeviceService, cpxDevice);
                // The config is applied first, and the keypad, siren, detector and
                // remote-controller steps also receive it; users and smart tags are added without
                // it.
                result = builder
                    .AddConfig(config)
                    .AddKeypads(extraData.Keypads, config)
                    .AddWirelessOutputs(extraData.Sirens, config)
                    .AddWirelessDevices(extraData.Detectors, config)
                    .AddUsers(extraData.Users)
                    .AddSmartTags(extraData.SmartTags)
                    .AddRemoteControllers(extraData.RemoteControllers, config)
                    .Build();
            }

            return result;
        }

        /// <summary>
        /// Same as the previous overload, except unsupported types can be allowed. The CPX chain
        /// also appends smart devices and the smart-home configuration before Build.
        /// </summary>
        public static IDevice CreateDevice(DeviceBuilderBasicInputData input, Config config, DeviceType type, ConfigExtraData extraData, bool allowUnsupported)
        {
            IDevice baseDevice = GetBlankDevice(type, allowUnsupported);
            IDevice result = null;

            if (baseDevice is ITransmitterDevice transmitterDevice)
            {
                TransmitterDeviceBuilder builder = new TransmitterDeviceBuilder(input.MemoryMapService, transmitterDevice);
                result = builder.AddConfig(config).Build();
            }
            else if (baseDevice is ICpxDevice cpxDevice)
            {
                CpxDeviceBuilder builder = new CpxDeviceBuilder(input.MemoryMapService, input.SerializeService, input.WirelessDeviceService, input.SmartDeviceService, cpxDevice);
                result = builder
                    .AddConfig(config)
                    .AddKeypads(extraData.Keypads, config)
                    .AddWirelessOutputs(extraData.Sirens, config)
                    .AddWirelessDevices(extraData.Detectors, config)
                    .AddUsers(extraData.Users)
                    .AddSmartTags(extraData.SmartTags)
                    .AddRemoteControllers(extraData.RemoteControllers, config)
                    .AddSmartDevices(extraData.SmartDevices)
                    .AddSmartHomeConfiguration(extraData.SmartHomeConfiguration)
                    .Build();
            }

            return result;
        }

        /// <summary>
        /// Takes the type and all contents from one input model. Here the model's WirelessDevices
        /// fill the same builder step that ConfigExtraData.Detectors fill elsewhere.
        /// </summary>
        public static IDevice CreateDevice(DeviceBuilderBasicInputData input, CreateNewDeviceInputData inputModel)
        {
            IDevice baseDevice = GetBlankDevice(inputModel.DeviceType);
            IDevice result = null;

            if (baseDevice is ITransmitterDevice transmitterDevice)
            {
                TransmitterDeviceBuilder builder = new TransmitterDeviceBuilder(input.MemoryMapService, transmitterDevice);
                result = builder.AddConfig(inputModel.Config).Build();
            }
            else if (baseDevice is ICpxDevice cpxDevice)
            {
                CpxDeviceBuilder builder = new CpxDeviceBuilder(input.MemoryMapService, input.SerializeService, input.WirelessDeviceService, input.SmartDeviceService, cpxDevice);
                result = builder
                    .AddConfig(inputModel.Config)
                    .AddKeypads(inputModel.Keypads, inputModel.Config)
                    .AddWirelessOutputs(inputModel.Sirens, inputModel.Config)
                    .AddWirelessDevices(inputModel.WirelessDevices, inputModel.Config)
                    .AddUsers(inputModel.Users)
                    .AddSmartTags(inputModel.SmartTags)
                    .AddRemoteControllers(inputModel.RemoteControllers, inputModel.Config)
                    .Build();
            }

            return result;
        }

        /// <summary>
        /// For CPX devices, a single combined device collection replaces the separate keypad,
        /// siren, detector, tag and remote-controller steps; only config, users, those devices and
        /// the smart-home configuration are applied.
        /// </summary>
        public static IDevice CreateDevice(DeviceBuilderBasicInputData input, CreateNewDeviceInputData inputModel, ICollection<DeviceSnapL> devices)
        {
            IDevice baseDevice = GetBlankDevice(inputModel.DeviceType);
            IDevice result = null;

            if (baseDevice is ITransmitterDevice transmitterDevice)
            {
                TransmitterDeviceBuilder builder = new TransmitterDeviceBuilder(input.MemoryMapService, transmitterDevice);
                result = builder.AddConfig(inputModel.Config).Build();
            }
            else if (baseDevice is ICpxDevice cpxDevice)
            {
                CpxDeviceBuilder builder = new CpxDeviceBuilder(input.MemoryMapService, input.SerializeService, input.WirelessDeviceService, input.SmartDeviceService, cpxDevice);
                result = builder
                    .AddConfig(inputModel.Config)
                    .AddUsers(inputModel.Users)
                    .AddDevices(devices, inputModel.Config)
                    .AddSmartHomeConfiguration(inputModel.SmartHomeConfiguration)
                    .Build();
            }

            return result;
        }
    }
}
