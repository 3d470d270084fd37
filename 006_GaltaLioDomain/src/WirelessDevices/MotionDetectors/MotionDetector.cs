/*
 * Base for motion detectors that fixes their wireless device type to MotionDetector.
 */
namespace GaltaLio.Domain.WirelessDevices.MotionDetectors
{
    public abstract class MotionDetector : WirelessDevice
    {
        public override WirelessDeviceType Type => WirelessDeviceType.MotionDetector;
    }
}
