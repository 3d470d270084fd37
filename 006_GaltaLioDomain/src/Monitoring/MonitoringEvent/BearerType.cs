namespace GaltaLio.Domain.Monitoring.MonitoringEvent
{
    // Values are not given anywhere in the sources; numbered in order of first use.
    public enum BearerType
    {
        CellularNetwork = 0,
        GPRS = 1,
        Server = 2,
        SMS = 3,
        GSM = 4,
        SERVER = Server
    }
}
