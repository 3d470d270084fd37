/*
 * Opens a connection from an OsmDeviceConnection, sends string data, reads into a byte buffer at a
 * start offset, and closes, exposing state flags and a length.
 */
using GaltaLio.Domain.Connection;
using System.Net.Sockets;

namespace GaltaLio.Services.OsmCommandClient {
    public interface INetConnection {
        bool CanSend { get; }
        bool Connected { get; }
        long Length { get; }
        bool DataAvailable { get; }

        void Open(OsmDeviceConnection gprs);
        void Send(string data);
        int Read(byte[] buffer, int start, int length);
        void Close();
    }
}
