/*
 * Extends the connection input for writing memory with the device and flags that choose which
 * parts to write. Date-time and configuration default to true; user-related data, devices and
 * smart home configuration default to false.
 */
namespace GaltaLio.Models
{
    using System;
    using GaltaLio.Domain.Device;

    public class WriteMemoryInputModel : ConnectionInputModel
    {
        public IDevice Device { get; set; }

        public bool WriteDateTime { get; set; } = true;

        public bool WriteConfig { get; set; } = true;

        public bool WriteUserRelated { get; set; }

        public bool WriteDevices { get; set; }

        public bool WriteSmartHomeConfiguration { get; set; }

        public bool ConfigurationReReadSkip { get; set; }

        public Action<DeviceBasicInfo> OnDeviceBasicInfoReceived { get; set; }

        public string ServiceCode { get; set; }
    }
}
