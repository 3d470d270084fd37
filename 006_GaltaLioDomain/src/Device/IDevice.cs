using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Domain.Outputs;
using System;
using System.Collections.Generic;

namespace GaltaLio.Domain.Device
{
    /// <summary>
    /// Common shape of a configurable device.
    /// </summary>
    public interface IDevice
    {
        DeviceCounts Counts { get; }
        bool Supported { get; set; }
        AuthorizationType AuthorizationType { get; set; }
        /// <summary>
        /// Read-only here. Each implementation fixes its own model.
        /// </summary>
        DeviceType Type { get; }
        /// <summary>
        /// Nullable, so null means the value has not been read yet.
        /// </summary>
        uint? SerialNumber { get; set; }
        uint? Hardware { get; set; }
        /// <summary>
        /// Major version is in two most significant bytes and minor version is in two least significant bytes, example: 6.32
        /// </summary>
        uint? Firmware { get; set; }
        Config Config { get; set; }
        ICollection<IChannel> ChannelTypes { get; set; }
        DeviceProperties Properties { get; set; }
        DeviceModules Modules { get; set; }
        ICollection<IInput> WiredInputs { get; set; }
        ICollection<IOutput> WiredOutputs { get; set; }
    }
}
