namespace GaltaLio.Domain.Monitoring.MonitoringEvent
{
    // Values are not given anywhere in the sources; numbered in order of first use.
    public enum TransmitterBearer
    {
        CellularNetwork = 0,
        Gprs = 1,
        Server = 2,
        Sms = 3
    }
}
