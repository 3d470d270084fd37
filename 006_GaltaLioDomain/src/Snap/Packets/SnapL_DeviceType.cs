/*
 * SnapL device type codes 0x00–0x05, with Unknown set at 0xFF.
 */
namespace GaltaLio.Domain.Snap.Packets
{
    public enum SnapL_DeviceType
    {
        DEVICE_o = 0x00,
        DEVICE_U = 0x01,
        DEVICE_Z = 0x02,
        DEVICE_R = 0x03,
        DEVICE_h = 0x04,
        DEVICE_A = 0x05,
        Unknown = 0xFF
    }
}
