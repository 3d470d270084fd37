/*
 * Carries OSM traffic over a plain TCP socket to the address and port in the connection record.
 * Open connects and wraps the stream in a writer, Send writes and flushes text, and Read and
 * DataAvailable pass straight through to the network stream for the response parser. Close
 * releases writer, stream and client and resets each field to null.
 */
using System;
using System.IO;
using System.Net.Sockets;
using System.Net.Http;
using System.Linq;

using GaltaLio.DataContext;
using GaltaLio.Domain.Connection;
using GaltaLio.Utils;
using NLog;

namespace GaltaLio.Services.OsmCommandClient
{
    // OSM.TCP
    public class NetConnectionTcp : INetConnection
    {
        private TcpClient _client;
        private StreamWriter _writer;
        private NetworkStream _stream;
        private NLog.Logger _logger;

        public NetConnectionTcp()
        {
            _logger = LogManager.GetCurrentClassLogger();
        }

        public void Open(OsmDeviceConnection gprs)
        {
            bool success = false;
            Exception ex = null;
            try
            {
                _client = new TcpClient(gprs.IP, gprs.PortInt);
                // Sends fail after 5 s and reads after 120 s without data; NoDelay pushes small
                // commands out at once instead of batching them.
                _client.SendTimeout = 5000;
                _client.ReceiveTimeout = 120000; // 20x6000
                _client.NoDelay = true;
                _client.ReceiveBufferSize = 10;
                _stream = _client.GetStream();
                _writer = new StreamWriter(_stream);
                success = true;
            }
            catch (Exception exc)
            {
                ex = exc;
            }

            if (!success)
                throw ex;
        }

        public bool CanSend => (_writer != null);

        public bool Connected => (_client?.Connected ?? false);

        public long Length => _stream.Length;

        public void Send(string data)
        {
            _logger.Info("Send: " + data);
            _writer?.Write(data);
            _writer?.Flush();
        }

        public bool DataAvailable
        {
            get
            {
                if (_stream == null)
                    return false;
                return _stream.DataAvailable;
            }
        }

        /// <summary>
        /// Blocks until data arrives or the receive timeout passes; 0 means the peer closed, which
        /// the parser treats as a lost connection.
        /// </summary>
        public int Read(byte[] buffer, int start, int length)
        {
            int res = _stream.Read(buffer, start, length);
            _logger.Info("Read: " +
                         Utils.Converters.ToUTF8String(buffer.Skip(start).Take(res).ToArray()));
            return res;
        }

        /// <summary>
        /// Each resource is released in its own try, so a failure in one still releases the others
        /// and nulls every field.
        /// </summary>
        public void Close()
        {
            try
            {
                _writer?.Dispose();
            }
            catch (Exception) { }
            finally
            {
                _writer = null;
            }
            try
            {
                _stream?.Dispose();
            }
            catch (Exception) { }
            finally
            {
                _stream = null;
            }
            try
            {
                _client?.Close();
            }
            catch (Exception) { }
            finally
            {
                _client = null;
            }
        }
    }
}
