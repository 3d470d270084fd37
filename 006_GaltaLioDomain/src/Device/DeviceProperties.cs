/*
 * Describes a device model: file and logo names, decoded hardware, family, import sources, feature
 * support and parameters, filled in by each model's object initializer.
 */
using System.Collections.Generic;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Device
{
    public class DeviceProperties
    {
        public List<UniversalValue> RemoteControlButtonFunctionsAvailable { get; set; }
        public string BlankFileName { get; set; }
        public string EventsFileName { get; set; }
        public string LogoImageName { get; set; }
        public DeviceHardware Hardware { get; set; }
        public FamilyType FamilyType { get; set; }
        public DeviceType[] CanImportFrom { get; set; }
        public int UserRecordSizeInNVTable { get; set; }
        public DeviceSupportedProperties Support { get; set; }
        public string MinimumRecommendedFirmwareVersion { get; set; }
        public DeviceParameters Parameters { get; set; }
        
        /// <summary>
        /// Gives the collections, hardware and parameters empty defaults, so they are not null
        /// before an initializer runs. EventsFileName and Support are not set here and stay null
        /// unless the initializer assigns them, as every Epx and Lx model does.
        /// </summary>
        public DeviceProperties()
        {
            RemoteControlButtonFunctionsAvailable = new List<UniversalValue>();
            BlankFileName = string.Empty;
            LogoImageName = string.Empty;
            Hardware = new DeviceHardware();
            FamilyType = FamilyType.None;
            CanImportFrom = new DeviceType[] { };
            UserRecordSizeInNVTable = 0;
            MinimumRecommendedFirmwareVersion = "";
            Parameters = new DeviceParameters();
        }
    }
}
