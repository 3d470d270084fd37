namespace GaltaLio.Domain.WirelessDevices
{
    /// <summary>
    /// Radio433 is 0 and Radio868 is 1 by declaration order.
    /// </summary>
    public enum RadioType
    {
        Radio433,
        Radio868,

        // Members that no name above stands for.
        R916 = 2,
        Undefined = 0xFF,
        None = 0xFF
    }
}
