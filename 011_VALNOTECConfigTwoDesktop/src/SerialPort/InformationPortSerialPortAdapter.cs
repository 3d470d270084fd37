/*
 * Opens the serial port used for information traffic. It runs the base adapter's open sequence but
 * takes the port name from GetInformationConnectionName instead of the configuration connection
 * name. Baud rate, framing, reading, writing and the pending-close flag all come from
 * SerialPortAdapter.
 */
using GaltaLio.Exceptions;
using GaltaLio.Interfaces;
using GaltaLio.Services;
using System;
using System.Threading;

namespace VALNOTEC.Config.Two.Desktop.SerialPort
{
    public class InformationPortSerialPortAdapter : SerialPortAdapter, IInformationSerialPortAdapter
    {
        public InformationPortSerialPortAdapter(IAppConfigurationService appConfigurationService) : base(appConfigurationService)
        {
        }

        public override void OpenPort()
        {
            // Only a caller that finds the port neither open nor opening runs the sequence; a
            // caller that sees IsOpening goes to the wait loop below.
            if (!IsOpen && !IsOpening)
            {
                try
                {
                    PortName = _appConfigurationService.GetInformationConnectionName();
                }
                catch (Exception e)
                {
                    throw new SerialPortException(e.Message);
                }

                IsOpening = true;

                try
                {
                    Open();
                }
                catch (Exception)
                {
                    // After a first failure it pauses for one second and retries once; if the
                    // retry fails, the exception propagates after finally clears IsOpening.
                    Thread.Sleep(1000);
                    Open();
                }
                finally
                {
                    IsOpening = false;
                }

                if (_shouldBeClosed)
                {
                    if (IsOpen)
                    {
                        Close();
                    }
                    _shouldBeClosed = false;
                }
            }

            if (IsOpening)
            {
                _shouldBeClosed = false;
                while (IsOpening)
                {
                    Thread.Sleep(100);
                }
            }
        }
    }
}
