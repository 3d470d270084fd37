/*
 * Base for PIR camera detectors that fixes their type to MotionDetectorPircam.
 */
namespace GaltaLio.Domain.WirelessDevices.MotionDetectors
{
    public abstract class MotionDetectorPircam : MotionDetector
    {
        public override WirelessDeviceType Type => WirelessDeviceType.MotionDetectorPircam;
    }
}
