/*
 * Plain settable result holding an error message and two flags about a device.
 */
namespace VALNOTEC.Config.Two.Core.Models.ZonesAndDevices
{
    public class ValidateDeviceTypeResult
    {
        public string ErrorMessage { get; set; }

        public bool DeviceIsSupported { get; set; }

        public bool DeviceAlreadyExists { get; set; }
    }
}
