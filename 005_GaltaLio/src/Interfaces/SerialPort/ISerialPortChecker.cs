/*
 * Reports separately whether the monitoring port and the configuration port are in use.
 */
namespace GaltaLio.Interfaces.SerialPort
{
    public interface ISerialPortChecker
    {
        bool IsMonitoringPortInUse { get; }
        bool IsConfigurationPortInUse { get; }
    }
}
