namespace GaltaLio.Domain.Snap.Packets
{
    /// <summary>
    /// Values 0 to 5 are explicit and are sent to the panel.
    /// </summary>
    public enum SnapL_ControlPanelMode
    {
        Normal = 0,
        PairUnpair = 1,
        PairSmart = 2,
        UnpairSmart = 3,
        Detect = 4,
        DetectNext = 5,

        // The names other parts use for the members above.
        KeeloqMaster = PairUnpair,
        Programming = PairSmart,
        Pair = PairSmart,
        PairWirelessDevice = PairSmart,
        Detection = UnpairSmart,
        UnPair = UnpairSmart,
        UnpairWirelessDevice = UnpairSmart,
        OutputTest = Detect,
        IncidentControl = DetectNext
    }
}
