/*
 * Exception that records either a device type or a family type. Each constructor sets one field
 * and leaves the other at its enum default.
 */
using GaltaLio.Domain.Device;

namespace GaltaLio.Exceptions
{
    public class NotSupportedDeviceException : System.Exception
    {
        private readonly DeviceType _deviceType;
        private readonly FamilyType _deviceFamily;

        public NotSupportedDeviceException(DeviceType deviceType)
        {
            _deviceType = deviceType;
        }

        public NotSupportedDeviceException(FamilyType deviceFamily)
        {
            _deviceFamily = deviceFamily;
        }
    }
}
