/*
 * Bundles four service references into one settable object so they can be passed around together.
 */
namespace GaltaLio.Services.DeviceBuilder
{
    /// <summary>
    /// There is no constructor or validation, so any property left unset stays null.
    /// </summary>
    public class DeviceBuilderBasicInputData
    {
        public IMemoryMapService MemoryMapService { get; set; }
        public IBinarySerializeService SerializeService { get; set; }
        public IWirelessDeviceService WirelessDeviceService { get; set; }
        public ISmartDeviceService SmartDeviceService { get; set; }
    }
}
