/*
 * Adds an int setting for an external wired detector.
 */
namespace GaltaLio.Domain.WirelessDevices
{
    public interface IDetectorWithExternalWired
    {
        int ExternalWiredDetector { get; set; }
    }
}
