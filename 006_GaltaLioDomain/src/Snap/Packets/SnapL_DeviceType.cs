namespace GaltaLio.Domain.Snap.Packets
{
    /// <summary>
    /// Unknown 0xFF marks a value outside 0 to 5.
    /// </summary>
    public enum SnapL_DeviceType
    {
        DEVICE_o = 0x00,
        DEVICE_U = 0x01,
        DEVICE_Z = 0x02,
        DEVICE_R = 0x03,
        DEVICE_h = 0x04,
        DEVICE_A = 0x05,
        Unknown = 0xFF,

        // The names other parts use for the members above.
        All = DEVICE_A,
        AR = DEVICE_R,
        SNAP_DEVICE_INPUT = DEVICE_R,
        AU = DEVICE_U,
        Keyfob = DEVICE_U,
        SNAP_DEVICE_REMOTECONTROLLER = DEVICE_U,
        SNAP_DEVICE_OUTPUT = DEVICE_o,
        LCD = DEVICE_o,
        SM = DEVICE_Z,
        Smart = DEVICE_Z,
        SNAP_DEVICE_SMART = DEVICE_Z,
        BaseModule = DEVICE_Z,
        SNAP_DEVICE_GATEWAY = DEVICE_h
    }
}
