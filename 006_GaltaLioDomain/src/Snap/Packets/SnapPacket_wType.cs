/*
 * SNAP packet operations valued by ASCII letters, for example Read = 'r' (114).
 */
namespace GaltaLio.Domain.Snap.Packets
{
    public enum SnapPacket_wType
    {
        Read = 'r',
        Write = 'w',
        Clear = 'f',
        Save = 's',
        RunScene = 'x',
        GetInfo = 'i'
    }
}
