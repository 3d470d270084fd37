/*
 * Three monitoring state categories, with implicit values General 0, PSTN 1, InHas 2.
 */
namespace GaltaLio.Domain.MonitoringEvent
{
    public enum MonitoringStateCategory
    {
        General,
        PSTN,
        InHas,
    }
}
