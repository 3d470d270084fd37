/*
 * Wraps System.IO.Ports.SerialPort with a fixed 115200 baud, no parity, 8 data bits and one stop
 * bit, and reads the port name from configuration on every OpenPort. IsOpening and _shouldBeClosed
 * let Close and OpenPort work across threads: a Close that arrives while the port is opening is
 * recorded and carried out once Open returns. Read logs each received block as hex after "Read
 * RAW: ".
 */
using GaltaLio.Exceptions;
using GaltaLio.Interfaces;
using GaltaLio.Interfaces.SerialPort;
using GaltaLio.Services;
using System;
using System.IO.Ports;
using System.Threading;
using NLog;
using GaltaLio.Utils;

namespace VALNOTEC.Config.Two.Desktop.SerialPort
{
    public class SerialPortAdapter : System.IO.Ports.SerialPort, ISerialPortAdapter
    {
        public bool IsOpening { get; protected set; }

        public SerialPortAdapter(IAppConfigurationService appConfigurationService)
        {
            _appConfigurationService = appConfigurationService;

            BaudRate = 115200;
            Parity = Parity.None;
            DataBits = 8;
            StopBits = StopBits.One;
            _logger = LogManager.GetCurrentClassLogger();
        }

        public byte[] Read()
        {
            return Read(BytesToRead);
        }

        /// <summary>
        /// Returns at most bytesToRead bytes. The buffer is shrunk to the count the base Read
        /// returned, so asking for 64 bytes when 10 arrived gives 10 bytes. With nothing waiting,
        /// it returns an empty array at once.
        /// </summary>
        public byte[] Read(int bytesToRead)
        {
            try
            {
                if (BytesToRead <= 0)
                {
                    return new byte[0];
                }
            }
            catch(TimeoutException)
            {
                // Timeouts pass through unchanged; any other failure while querying BytesToRead
                // becomes a ConnectionException.
                throw;
            }
            catch
            {
                throw new ConnectionException();
            }

            var data = new byte[bytesToRead];
            var bytesRead = Read(data, 0, bytesToRead);
            Array.Resize(ref data, bytesRead);

            _logger.Info("Read RAW: " + data.ToHexString(0, -1));

            return data;
        }

        /// <summary>
        /// Does nothing when the port is closed. A timeout leaves the port open. Any other failure
        /// closes the underlying port before rethrowing, so IsOpen becomes false and a later
        /// OpenPort reopens it.
        /// </summary>
        public void Write(byte[] buffer)
        {
            if (IsOpen)
            {
                try
                {
                    Write(buffer, 0, buffer.Length);
                }
                catch(TimeoutException)
                {
                    throw;
                }
                catch
                {
                    base.Close();
                    throw;
                }
            }
        }

        public new int WriteTimeout
        {
            get { return base.WriteTimeout; }
            set { base.WriteTimeout = value; }
        }

        public new int ReadTimeout
        {
            get { return base.ReadTimeout; }
            set { base.ReadTimeout = value; }
        }

        public virtual void OpenPort()
        {
            if (!IsOpen && !IsOpening)
            {
                try
                {
                    PortName = _appConfigurationService.GetConnectionName();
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
                    Thread.Sleep(1000);
                    Open();
                }
                finally
                {
                    IsOpening = false;
                }
                
                // A Close made while Open was running only set this flag; it is carried out here
                // and then cleared.
                if (_shouldBeClosed)
                {
                    if (IsOpen)
                    {
                        Close();
                    }
                    _shouldBeClosed = false;
                }
            }

            // Reached only while another caller is mid-open: this caller cancels any recorded
            // close request and polls every 100 ms until that open finishes.
            if (IsOpening)
            {
                _shouldBeClosed = false;
                while (IsOpening)
                {
                    Thread.Sleep(100);
                }
            }
        }

        /// <summary>
        /// While an open is in progress the port cannot be closed yet, so the request is recorded
        /// for OpenPort to act on.
        /// </summary>
        new public void Close()
        {
            if (IsOpen)
            {
                base.Close();
            }
            else
            {
                if (IsOpening)
                {
                    _shouldBeClosed = true;
                }
            }
        }

        new public bool IsOpen => base.IsOpen;

        /// <summary>
        /// Discards pending input by reading and dropping BytesToRead bytes. It returns early when
        /// the port is closed or nothing is waiting.
        /// </summary>
        public void Clear()
        {
            if (!IsOpen)
            {
                return;
            }
            try
            {
                if (BytesToRead <= 0)
                {
                    return;
                }
            }
            catch
            {
                throw new ConnectionException();
            }

            Read(new byte[BytesToRead], 0, BytesToRead);
        }

        protected readonly IAppConfigurationService _appConfigurationService;

        protected bool _shouldBeClosed;

        private readonly Logger _logger;
    }
}
