namespace GaltaLio.Domain.MonitoringEvent
{
    /// <summary>
    /// Values after WdActiveOrFailure are single bits, so states can be combined; 0x040 is
    /// unassigned.
    /// </summary>
    public enum MonitoringStateInHas
    {
        /// <summary>
        /// Ready is 0, so testing it with HasFlag is always true; compare for equality instead.
        /// </summary>
        Ready,                      // 0x000
        ZoneViolated,               // 0x001
        WdActiveOrFailure,          // 0x002
        IcFailureOrTamper = 0x004,  // 0x004
        AcFailure = 0x008,          // 0x008
        BatteryFailure = 0x010,     // 0x010
        AtsFailure = 0x020,         // 0x020
        OtherFailures = 0x080,      // 0x080
        Armed = 0x100,              // 0x100
        PremisesLocked = 0x200,     // 0x200
    }
}
