/*
 * Wraps packets in a binary frame for a serial link and exchanges them with the device. SendPacket
 * serializes a packet and builds a five-byte header of sync, HDB2, HDB1 with a size code,
 * destination and source. It then pads the data to a SizeTable size and appends a CRC8 from the
 * supplied delegate. ReceivePacket reads byte by byte until HDB1's size code says the frame is
 * complete, checks header and CRC, and deserializes the payload into a new packet. OpenConnection
 * or the four-argument constructor must first set the port, token, feedback and CRC function.
 */
#pragma warning disable RECS0165 // Asynchronous methods should return a Task instead of void

using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using GaltaLio.Domain.Snap;
using GaltaLio.Exceptions;
using GaltaLio.Interfaces;
using GaltaLio.Models;
using GaltaLio.Utils;
using GaltaLio.Utils.BinaryReadersWriters;
using NLog;

namespace GaltaLio.Services.SnapPacketMediator
{
    internal class SnapPacketMediator : ISnapPacketMediator
    {
        /// <summary>
        /// Outgoing frames go to DestinationAddress when an ack is requested and to
        /// MiniprogDestinationAddress otherwise; replies must carry the addresses swapped, with
        /// DAB1 equal to SourceAddress and SAB1 equal to DestinationAddress.
        /// </summary>
        private static readonly Byte DestinationAddress = 0x03;
        private static readonly Byte MiniprogDestinationAddress = 0x04;
        private static readonly Byte SourceAddress = 0x01;
        private static readonly Byte Sync = 0x54;

        /// <summary>
        /// These are the fixed upper bits of the two header-definition bytes; HDB1's low four bits
        /// carry the data size code and HDB2's low bits the ack request.
        /// </summary>
        private static readonly Byte HDB1 = 0x30;
        private static readonly Byte HDB2 = 0x50;

        private static readonly Byte AckRequest = 0x01;
        private static readonly Byte ACKResponse = 0x02;

        /// <summary>
        /// HDB2Mask keeps the upper six bits of HDB2 for comparison with HDB2, and LenMask keeps
        /// the size code in HDB1.
        /// </summary>
        private static readonly Byte RequestMask = 0x03;
        private static readonly Byte HDB2Mask = 0xFC;
        private static readonly Byte HDB1Mask = 0xF0;
        private static readonly Byte LenMask = 0x0F;

        private static readonly Int32 MaxDataSize = 0x100;

        /// <summary>
        /// The header is the sync byte plus four bytes; MinPacketSize adds the single CRC byte,
        /// which gives the size of a frame with no data.
        /// </summary>
        private static readonly Byte HeaderSize = 0x05;
        private static readonly Byte MinPacketSize = 0x06;
        private static readonly Byte CrcSize = 0x01;

        private static readonly Byte SyncIndex = 0x00;
        private static readonly Byte HDB2Index = 0x01;
        private static readonly Byte HDB1Index = 0x02;
        private static readonly Byte Dab1Index = 0x03;
        private static readonly Byte Sab1Index = 0x04;

        private static readonly int BasicAsciiChars = 128;

        /// <summary>
        /// Maps a 4-bit size code to the number of data bytes, with codes 13 to 15 all meaning 256.
        /// Example: code 9 means 16 data bytes and a 22-byte frame.
        /// </summary>
        private static readonly Int32[] SizeTable = { 0, 1, 2, 3, 4, 5, 6, 7, 8, 16, 32, 64, 128, 256, 256, 256 };

        /// <summary>
        /// These are the port timeouts in milliseconds, applied whenever a port is attached.
        /// </summary>
        public static readonly Int32 TimeoutReading = 12500;
        public static readonly TimeSpan TimeoutReadingSpan = Functions.MilisecondsToTimeSpan(TimeoutReading);

        public static readonly Int32 TimeoutReadingDelete = 30000;
        public static readonly TimeSpan TimeoutReadingDeleteSpan = Functions.MilisecondsToTimeSpan(TimeoutReadingDelete);

        public static readonly Int32 TimeoutWriting = 13000;
        public static readonly TimeSpan TimeoutWritingSpan = Functions.MilisecondsToTimeSpan(TimeoutWriting);
        public static readonly Int32 TimeoutInfinite = -1;
        private ISerialPortAdapter _serialPort;
        private CancellationToken _token;
        /// <summary>
        /// CRC8 function supplied by the caller; GetCrc applies it to frames with the sync byte
        /// removed.
        /// </summary>
        private Func<IEnumerable<byte>, byte> GetCrc8;
        private ConnectionFeedbackModel _feedback;
        private readonly Logger _logger;

        /// <summary>
        /// Set when a write or read timed out, and reset at the start of SendPacket and
        /// ReceivePacket.
        /// </summary>
        private bool _timeoutCaughtWrite;
        private bool _timeoutCoughtRead;

        /// <summary>
        /// Only creates the logger; the port, token, feedback and CRC function stay unset until
        /// OpenConnection is called.
        /// </summary>
        public SnapPacketMediator()
        {
            _logger = LogManager.GetCurrentClassLogger();
        }

        public SnapPacketMediator(ISerialPortAdapter serialPort, CancellationToken token, ConnectionFeedbackModel feedback, Func<IEnumerable<Byte>, Byte> getCrc8) : this()
        {
            _serialPort = serialPort;
            _token = token;
            _feedback = feedback;
            _timeoutCaughtWrite = false;
            _timeoutCoughtRead = false;
            GetCrc8 = getCrc8;
            serialPort.WriteTimeout = TimeoutWriting;
            serialPort.ReadTimeout = TimeoutReading;
        }

        /// <summary>
        /// Swaps the port without opening it or resetting the token, feedback or timeout flags.
        /// </summary>
        public void ReplaceSerialPortWith(ISerialPortAdapter serialPort)
        {
            _serialPort = serialPort;
            serialPort.WriteTimeout = TimeoutWriting;
            serialPort.ReadTimeout = TimeoutReading;
        }

        /// <summary>
        /// After storing the state, the port is closed if closePortBeforeOpen is set, given its
        /// timeouts and opened only if it is not already open, with short pauses after closing and
        /// opening. A null serialPort throws NullReferenceException further down.
        /// </summary>
        public void OpenConnection(ISerialPortAdapter serialPort, CancellationToken token, ConnectionFeedbackModel feedback, Func<IEnumerable<Byte>, Byte> getCrc8, bool closePortBeforeOpen = true)
        {
            // A different port object that is already open is closed here before it is stored.
            if (_serialPort != serialPort)
            {
                if (serialPort != null && serialPort.IsOpen)
                {
                    serialPort.Close();
                }
            }

            _serialPort = serialPort;

            _token = token;
            _feedback = feedback;
            _timeoutCaughtWrite = false;
            _timeoutCoughtRead = false;
            GetCrc8 = getCrc8;

            if (closePortBeforeOpen && serialPort.IsOpen)
            {
                serialPort.Close();
                Thread.Sleep(50);
            }
            serialPort.WriteTimeout = TimeoutWriting;
            serialPort.ReadTimeout = TimeoutReading;
            if (!serialPort.IsOpen)
            {
                serialPort.OpenPort();
                Thread.Sleep(100);
            }
        }

        /// <summary>
        /// Replaces the token with a default one that can never be canceled, so later cancellation
        /// checks stop firing.
        /// </summary>
        public void ResetCancellationToken()
        {
            _token = new CancellationToken();
        }

        public void CloseConnection()
        {
            _serialPort.Close();
        }

        /// <summary>
        /// A cancellable packet fails at once with OperationCanceledException if cancellation was
        /// already requested.
        /// </summary>
        public void SendPacket(SnapPacketBase packet, bool canCancelWriting = true)
        {
            if (packet.Cancellable)
            {
                _token.ThrowIfCancellationRequested();
            }

            _timeoutCoughtRead = false;
            _timeoutCaughtWrite = false;
            byte[] buffer;
            using (MemoryStream memoryStream = new MemoryStream())
            {
                using (var writerString = new BinaryWriterString(memoryStream, false))
                {
                    packet.Serialize(writerString);
                }

                buffer = memoryStream.ToArray();
            }

            var dataToSent = new List<byte>();

            // The header is sized from the padded data, and the CRC is computed over header and
            // data before being appended. Example: 10 serialized bytes pad to 16, HDB1 becomes
            // 0x39 and the frame is 5 + 16 + 1 = 22 bytes.
            dataToSent.AddRange(GetHeader(buffer, packet.WithAck));
            dataToSent.AddRange(GetDataWithZeros(buffer));
            dataToSent.Add(GetCrc(dataToSent));
            byte[] dataToSentArray = dataToSent.ToArray();
            WritePacketOnDebug("Send", dataToSentArray);
            try
            {
                // The write runs on a task so the token can abort the wait. The token is used only
                // when both canCancelWriting and packet.Cancellable are true; otherwise a
                // never-canceled token is passed.
                Task.Run(() =>
                {
                    if (!_timeoutCaughtWrite)
                    {
                        _serialPort.Write(dataToSentArray);
                    }
                }, canCancelWriting && packet.Cancellable ? _token : new CancellationToken()).Wait();
            }
            catch (Exception e)
            {
                // Wait wraps failures in AggregateException; the inner exception is rethrown, and
                // a TimeoutException also sets the write flag.
                _timeoutCaughtWrite = e.InnerException is TimeoutException;
                throw e.InnerException;
            }
        }

        /// <summary>
        /// T needs a public parameterless constructor because Activator creates it. The deadline is
        /// measured from startTime, so time spent before this call counts against timeout.
        /// </summary>
        public T ReceivePacket<T>(TimeSpan timeout, DateTime startTime) where T : SnapPacketBase
        {
            _timeoutCoughtRead = false;
            var snapPacket = (T)Activator.CreateInstance(typeof(T));

            if (snapPacket.Cancellable)
            {
                _token.ThrowIfCancellationRequested();
            }

            byte[] readBuffer = ReadPacket(snapPacket, startTime, timeout);

            // An empty buffer means ReadPacket stopped early. Cancellation becomes
            // OperationCanceledException, and a recorded read timeout becomes a TimeoutException
            // wrapping ReadTimeoutException.
            if (readBuffer.Length == 0)
            {
                _token.ThrowIfCancellationRequested();
                if (_timeoutCoughtRead)
                {
                    string dateTimeInterval = string.Concat(startTime.LongDateTimeString(), " <-> ", DateTime.Now.LongDateTimeString());
                    _logger.Info("Timeout on packet " + snapPacket.Name + " read (" + dateTimeInterval + ")");
                    throw new TimeoutException(string.Empty, new ReadTimeoutException());
                }
            }

            // Packets with IgnoreAllErrors skip the header and CRC checks and are deserialized as
            // received.
            if (!snapPacket.IgnoreAllErrors)
            {
                CheckResponseHeader(readBuffer, snapPacket.WithAck);
                CheckCrc(readBuffer);
            }

            if (snapPacket.Cancellable)
            {
                _token.ThrowIfCancellationRequested();
            }

            // Feedback is signalled only after the checks and the last cancellation check pass.
            _feedback.ReceivedMessageFromDevice.Invoke();
            DeserializePacket(readBuffer, snapPacket);

            return snapPacket;
        }

        /// <summary>
        /// The CRC covers every byte except the last, without the sync byte that GetCrc skips; the
        /// last byte is the received CRC.
        /// </summary>
        private void CheckCrc(byte[] readBuffer)
        {
            byte generatedCrc = GetCrc(readBuffer.Take(readBuffer.Length - CrcSize));

            byte receivedCrc = readBuffer[readBuffer.Length - 1];

            if (generatedCrc != receivedCrc)
            {
                throw new WrongCrcException();
            }
        }

        /// <summary>
        /// Reads and discards single bytes until the whole timeout has elapsed, even once the line
        /// goes quiet, then logs what was dropped. The port's ReadTimeout is left at 5 ms, and
        /// ReadPacket sets it again before each read.
        /// </summary>
        public void FlushInput(TimeSpan timeout)
        {
            DateTime startTime = DateTime.Now;
            List<byte> buffer = new List<byte>();

            while (DateTime.Now - startTime < timeout)
            {
                _serialPort.ReadTimeout = 5;
                byte[] readBytes = _serialPort.Read(1);

                if (readBytes == null || readBytes.Length == 0)
                {
                    Thread.Sleep(5);
                }
                else
                {
                    buffer.Add(readBytes[0]);
                }
            }

            _logger.Debug(string.Format("{0} bytes discarded: ", buffer.Count) + Converters.ToHexString(buffer.ToArray()));
        }

        /// <summary>
        /// Reads one byte at a time, so no bytes past the frame's end are consumed. It returns an
        /// empty array when a cancellable packet is canceled. Once the deadline from startTime
        /// passes, it sets the read flag and throws TimeoutException, even if bytes are still
        /// arriving.
        /// </summary>
        private byte[] ReadPacket(SnapPacketBase packet, DateTime startTime, TimeSpan timeout)
        {
            bool cancellable = packet.Cancellable;

            var buffer = new List<byte>();

            while (!IfAllPacketWasReaded(buffer))
            {
                if (cancellable && _token.IsCancellationRequested)
                {
                    return new byte[0];
                }
                if (_timeoutCoughtRead)
                {
                    return new byte[0];
                }

                // The port timeout is the full span each time, so one blocking Read can last up to
                // timeout before the deadline check runs.
                _serialPort.ReadTimeout = (int)timeout.TotalMilliseconds;
                byte[] readBytes = _serialPort.Read(1);

                if (readBytes == null || readBytes.Length == 0)
                {
                    Thread.Sleep(5);
                }
                else
                {
                    buffer.AddRange(readBytes);
                }

                if (DateTime.Now - startTime >= timeout)
                {
                    string dateTimeInterval = string.Concat(startTime.LongDateTimeString(), " <-> ", DateTime.Now.LongDateTimeString());
                    _timeoutCoughtRead = true;
                    _logger.Info("Timeout on packet " + packet.Name + " read (" + dateTimeInterval + ")");
                    throw new TimeoutException("Recieving packet " + packet.Name + " timeout (" + dateTimeInterval + ")", new ReadTimeoutException());
                }
            }

            WritePacketOnDebug("Received", buffer.ToArray());

            return buffer.ToArray();
        }

        private List<byte> CutOverflowData(ICollection<byte> data)
        {
            int packetSize = GetPacketSize(data.ElementAt(HDB1Index));
            return data.Take(packetSize).ToList();
        }

        /// <summary>
        /// At least four bytes are required, so HDB1 at position 2 has been read; then the count is
        /// compared with the size HDB1 declares. Example: HDB1 0x33 declares 3 + 6 = 9 bytes.
        /// </summary>
        private static bool IfAllPacketWasReaded(ICollection<byte> readBuffer)
        {
            return readBuffer.Count > Dab1Index && GetPacketSize(readBuffer.ElementAt(HDB1Index)) <= readBuffer.Count;
        }

        /// <summary>
        /// Only the low four bits count; for example, 0x3D gives code 13, 256 data bytes and 262
        /// bytes in total.
        /// </summary>
        private static int GetPacketSize(Int32 HDB1)
        {
            Int32 length = HDB1 & LenMask;
            return SizeTable[length] + MinPacketSize;
        }

        /// <summary>
        /// Throws on a wrong sync byte, on addresses that are not swapped as expected, or when the
        /// upper six bits of HDB2 differ from 0x50.
        /// </summary>
        private void CheckResponseHeader(Byte[] buffer, Boolean withACK)
        {
            Boolean syncError = (buffer[SyncIndex] != Sync);
            Boolean dab1Error = (buffer[Dab1Index] != SourceAddress);
            Boolean sab1Error = (buffer[Sab1Index] != DestinationAddress);
            Boolean hdb2Error = ((buffer[HDB2Index] & HDB2Mask) != HDB2);
            Boolean hdb2ErrorOnAck = withACK ? ((buffer[HDB2Index] & RequestMask) != ACKResponse) : false;

            if (syncError | dab1Error | sab1Error | hdb2Error)
            {
                throw new Exception("Wrong header!");
            }
        }

        /// <summary>
        /// The payload is the bytes between the five-byte header and the final CRC byte, including
        /// any zero padding added by the sender.
        /// </summary>
        private void DeserializePacket<T>(Byte[] readBuffer, T snapPacket) where T : GaltaLio.Domain.ISerializable
        {
            using (MemoryStream memoryStream = new MemoryStream(readBuffer.Skip(HeaderSize).Take(readBuffer.Length - CrcSize - HeaderSize).ToArray()))
            {
                using (var binaryReader = new BinaryReader(memoryStream))
                {
                    snapPacket.Deserialize(binaryReader);
                }
            }
        }

        /// <summary>
        /// The size code is the smallest SizeTable index that fits the padded data. Because &amp;
        /// binds tighter than |, the code is masked to four bits before being ORed into 0x30. HDB2
        /// becomes 0x51 with an ack request and 0x50 without.
        /// </summary>
        private ICollection<Byte> GetHeader(Byte[] data, bool withACK)
        {
            var bytesToSend = new List<Byte>();

            Int32 dataWithZerosLength = GetDataWithZeros(data).Count;
            Int32 indexDataSize = GetMinimalIndexDataSize(dataWithZerosLength);

            bytesToSend.Add(Sync);
            bytesToSend.Add((Byte)(HDB2 | (withACK ? AckRequest : 0)));
            bytesToSend.Add((Byte)(HDB1 | indexDataSize & LenMask));
            bytesToSend.Add(withACK ? DestinationAddress : MiniprogDestinationAddress);
            bytesToSend.Add(SourceAddress);

            return bytesToSend;
        }

        /// <summary>
        /// Skips the sync byte, so the CRC covers everything from HDB2 onward.
        /// </summary>
        private Byte GetCrc(IEnumerable<byte> data)
        {
            return GetCrc8(data.Skip(1));
        }

        /// <summary>
        /// Pads with zero bytes up to the next SizeTable size; for example, 5 bytes stay 5 and 9
        /// bytes grow to 16.
        /// </summary>
        private List<byte> GetDataWithZeros(Byte[] data)
        {
            var output = new List<byte>(data);
            Int32 dataSizeWithZeros = GetMinimalDataSize(data.Length);

            while (output.Count < dataSizeWithZeros)
            {
                output.Add(0);
            }

            return output;
        }

        protected Int32 GetMinimalDataSize(Int32 size)
        {
            return SizeTable[GetMinimalIndexDataSize(size)];
        }

        /// <summary>
        /// Returns the first index whose size is at least size, with 0 giving index 0. Sizes above
        /// 256 run past the table end and throw IndexOutOfRangeException.
        /// </summary>
        private Int32 GetMinimalIndexDataSize(Int32 size)
        {
            Int32 index = 0;

            while (size > SizeTable[index])
            {
                ++index;
            }

            return index;
        }

        /// <summary>
        /// Logs the frame as hex bytes, then a line where bytes below a space or above 127 appear
        /// as '.', prefixed with any leading name found in the data.
        /// </summary>
        private void WritePacketOnDebug(string command, byte[] buffer)
        {
            if (buffer == null)
            {
                return;
            }

            var sb = new StringBuilder();
            string packetName = "[SNAP] " + command;

            if (buffer.Length == 0)
            {
                sb.Append(packetName + ": LENGTH 0");
            }
            else
            {
                string name = GetSnapName(buffer);

                string ends = Encoding.ASCII.GetString(buffer.Select(b => b < ' ' || b > 127 ? (byte)'.' : b).ToArray());
                sb.Append(packetName + " " + name + " : " + BitConverter.ToString(buffer).Replace("-", " ") + "\n\t" + ends);
            }
            _logger.Info(sb);
        }

        /// <summary>
        /// Collects ASCII letters from the first data byte until a non-letter or the CRC byte; for
        /// example, data starting "RD1" gives "RD".
        /// </summary>
        private static string GetSnapName(byte[] buffer)
        {
            var nameBuilder = new StringBuilder();
            int nameStart = HeaderSize;
            int charIndex = nameStart;
            while (charIndex < buffer.Length - CrcSize
                && buffer[charIndex] < BasicAsciiChars
                && char.IsLetter((char)buffer[charIndex]))
            {
                nameBuilder.Append((char)buffer[charIndex++]);
            }

            return nameBuilder.ToString();
        }
    }
}
