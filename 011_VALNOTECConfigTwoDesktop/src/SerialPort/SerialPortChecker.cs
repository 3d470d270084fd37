/*
 * Reports whether the configuration port or the monitoring port is busy, allowing for both
 * adapters being configured with the same port name. Each property reads live adapter state and
 * re-reads both connection names on every access.
 */
using GaltaLio.Interfaces;
using GaltaLio.Interfaces.SerialPort;
using GaltaLio.Services;

namespace VALNOTEC.Config.Two.Desktop.SerialPort
{
    public class SerialPortChecker : ISerialPortChecker
    {
        /// <summary>
        /// &amp;&amp; binds tighter than ||, so this is true when the information adapter is open,
        /// or when both names are equal and the main adapter is open. With both names set to COM3
        /// and only the main adapter open, it gives true.
        /// </summary>
        public bool IsMonitoringPortInUse => _informationSerialPortAdapter.IsOpen ||
                                             _appConfigurationService.GetInformationConnectionName() ==
                                             _appConfigurationService.GetConnectionName() && _serialPortAdapter.IsOpen;

        public bool IsConfigurationPortInUse => _serialPortAdapter.IsOpen ||
                                                _appConfigurationService.GetInformationConnectionName() ==
                                                _appConfigurationService.GetConnectionName() &&
                                                _informationSerialPortAdapter.IsOpen;

        public SerialPortChecker(
            IAppConfigurationService appConfigurationService,
            ISerialPortAdapter serialPortAdapter,
            IInformationSerialPortAdapter informationSerialPortAdapter
            )
        {
            _appConfigurationService = appConfigurationService;
            _serialPortAdapter = serialPortAdapter;
            _informationSerialPortAdapter = informationSerialPortAdapter;
        }

        private readonly IAppConfigurationService _appConfigurationService;
        private readonly ISerialPortAdapter _serialPortAdapter;
        private readonly IInformationSerialPortAdapter _informationSerialPortAdapter;
    }
}
