using System;
using System.Collections.Generic;
using System.Threading;
using GaltaLio.Domain.Snap;
using GaltaLio.Interfaces;
using GaltaLio.Models;

namespace GaltaLio.Services.SnapPacketMediator
{
    /// <summary>
    /// Frames SNAP packets onto a serial port and reads the replies back.
    /// </summary>
    public interface ISnapPacketMediator
    {
        void OpenConnection(ISerialPortAdapter serialPort, CancellationToken token, ConnectionFeedbackModel feedback, Func<IEnumerable<byte>, byte> getCrc8, bool closePortBeforeOpen = true);

        void ResetCancellationToken();

        void CloseConnection();

        void SendPacket(SnapPacketBase packet, bool canCancelWriting = true);

        T ReceivePacket<T>(TimeSpan timeout, DateTime startTime) where T : SnapPacketBase;

        void FlushInput(TimeSpan timeout);
    }
}
