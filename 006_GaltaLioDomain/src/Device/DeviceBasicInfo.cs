/*
 * Holds a device's identity as text (serial, hardware and firmware versions), plus its type and
 * FifoVersion.
 */
namespace GaltaLio.Domain.Device
{
  public class DeviceBasicInfo
  {
    public string SerialNumber { get; set; }

    public string HardwareVersion { get; set; }

    public string FirmwareVersion { get; set; }

    public DeviceType Type { get; set; }

    public int FifoVersion { get; set; }
  }
}
