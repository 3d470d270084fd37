/*
 * SnapL control panel modes, valued 0 to 5 with Normal as 0.
 */
namespace GaltaLio.Domain.Snap.Packets
{
    public enum SnapL_ControlPanelMode
    {
        Normal = 0,
        PairUnpair = 1,
        PairSmart = 2,
        UnpairSmart = 3,
        Detect = 4,
        DetectNext = 5
    }
}
