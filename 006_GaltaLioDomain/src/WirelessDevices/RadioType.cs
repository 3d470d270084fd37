namespace GaltaLio.Domain.WirelessDevices
{
    /// <summary>
    /// Radio433 is 0 and Radio868 is 1 by declaration order.
    /// </summary>
    public enum RadioType
    {
        Radio433,
        Radio868
    }
}
