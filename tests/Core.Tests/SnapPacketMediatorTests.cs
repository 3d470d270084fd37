using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Exceptions;
using GaltaLio.Interfaces;
using GaltaLio.Models;
using GaltaLio.Services;
using GaltaLio.Services.SnapPacketMediator;
using Xunit;

namespace Core.Tests
{
    public class SnapPacketMediatorTests
    {
        /// <summary>A serial port that keeps what is written and hands out queued bytes.</summary>
        private class LoopPort : ISerialPortAdapter
        {
            public readonly List<byte> Written = new List<byte>();
            public readonly Queue<byte> ToRead = new Queue<byte>();
            public int WriteTimeout { get; set; }
            public int ReadTimeout { get; set; }
            public bool IsOpen { get; private set; }
            public bool IsOpening => false;
            public byte[] Read(int bytesToRead) => ToRead.Count == 0 ? new byte[0] : new[] { ToRead.Dequeue() };
            public byte[] Read() => Read(1);
            public void Write(byte[] buffer) => Written.AddRange(buffer);
            public void OpenPort() => IsOpen = true;
            public void Close() => IsOpen = false;
            public void Clear() => ToRead.Clear();
        }

        private readonly CrcService _crc = new CrcService();
        private readonly LoopPort _port = new LoopPort();
        private readonly SnapPacketMediator _mediator = new SnapPacketMediator();

        public SnapPacketMediatorTests()
        {
            _mediator.OpenConnection(_port, CancellationToken.None, new ConnectionFeedbackModel { ReceivedMessageFromDevice = () => { } }, _crc.GetCrc8);
        }

        private byte[] Frame(params byte[] afterSync) => new byte[] { 0x54 }.Concat(afterSync).Concat(new[] { _crc.GetCrc8(afterSync) }).ToArray();

        [Fact]
        public void FrameIsPaddedAndTheReplyParsed()
        {
            _mediator.SendPacket(new SnapPacket_P { Code = "12345678" });

            // "P12345678" and its zero are 10 bytes, padded to 16 (length code 9); ACK asked, to 3 from 1.
            var payload = System.Text.Encoding.ASCII.GetBytes("P12345678").Concat(new byte[7]);
            Assert.Equal(Frame(new byte[] { 0x51, 0x39, 0x03, 0x01 }.Concat(payload).ToArray()), _port.Written);

            foreach (var b in Frame(0x52, 0x32, 0x01, 0x03, (byte)'P', (byte)'2'))
                _port.ToRead.Enqueue(b);
            var reply = _mediator.ReceivePacket<SnapPacket_P>(TimeSpan.FromSeconds(5), DateTime.Now);
            Assert.Equal(AuthorizationType.Installer, reply.AuthorizationType);
        }

        [Fact]
        public void ReplyWithAWrongCrcIsRefused()
        {
            var frame = Frame(0x52, 0x32, 0x01, 0x03, (byte)'P', (byte)'2');
            frame[frame.Length - 1] ^= 0xFF;
            foreach (var b in frame)
                _port.ToRead.Enqueue(b);
            Assert.Throws<WrongCrcException>(() => _mediator.ReceivePacket<SnapPacket_P>(TimeSpan.FromSeconds(5), DateTime.Now));
        }
    }
}
