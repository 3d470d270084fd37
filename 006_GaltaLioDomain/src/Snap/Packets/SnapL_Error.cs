/*
 * SnapL error codes 0x00–0x09, each named by a letter suffix, with Unknown set at 0xFF.
 */
namespace GaltaLio.Domain.Snap.Packets
{
    public enum SnapL_Error
    {
        ERROR_F = 0x00,
        ERROR_N = 0x01,
        ERROR_I = 0x02,
        ERROR_S = 0x03,
        ERROR_T = 0x04,
        ERROR_E = 0x05,
        ERROR_C = 0x06,
        ERROR_R = 0x07,
        ERROR_D = 0x08,
        ERROR_H = 0x09,
        Unknown = 0xFF
    }
}
