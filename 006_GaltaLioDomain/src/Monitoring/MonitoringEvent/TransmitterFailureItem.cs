namespace GaltaLio.Domain.Monitoring.MonitoringEvent
{
    // Values are not given anywhere in the sources; numbered in order of first use.
    public enum TransmitterFailureItem
    {
        PhoneLine = 0,
        Power = 1,
        Battery = 2,
        VeryLowBattery = 3
    }
}
