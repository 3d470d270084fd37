/*
 * Turns raw monitor byte streams into typed monitor events held in a first-in, first-out queue.
 * Framed input from Feed is byte-reversed, TEA-decrypted and appended to a persistent buffer.
 * DeserializeEventFrames then scans that buffer for the 5A A5 mark, cuts out each complete frame
 * and keeps partial data for the next call. Unframed input is parsed in one pass from the given
 * array alone. Each frame is deserialized into an EventFrame, CRC8-checked and dispatched on its
 * class to a specific event type. Callers pull events with Consume, and UpdateDeviceInfo should
 * run before multi-status frames arrive so their limits and device are set.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Cryptography;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitor;
using GaltaLio.Domain.Monitor.MonitorEvents;
using GaltaLio.Exceptions;
using GaltaLio.Resources;
using GaltaLio.Utils;
using NLog;

namespace GaltaLio.Services.MonitorState
{
    public class MonitorState : IMonitorState
    {
        #region Fields
        /// <summary>
        /// These two marker bytes precede each frame in the framed stream; the byte after them
        /// starts the frame, and the frame's second byte is its total length.
        /// </summary>
        private const byte FrameMarkFirst = 0x5A;
        private const byte FrameMarkSecond = 0xA5;
        /// <summary>
        /// Offset from a frame's first byte to its length byte, matching the buffer[1] read on the
        /// unframed path.
        /// </summary>
        private const byte LengthOffset = 0x01;
        /// <summary>
        /// Holds decrypted framed bytes across Feed calls so a frame split between calls can be
        /// completed later; it is replaced by new lists as frames are consumed.
        /// </summary>
        private IList<byte> _buffer;
        /// <summary>
        /// Decoded events waiting for Consume, in arrival order.
        /// </summary>
        private readonly Queue<MonitorEventBase> _monitorEvents;
        /// <summary>
        /// These limits go to the multi-status decoder; they stay zero until UpdateDeviceInfo is
        /// called.
        /// </summary>
        private int _maxInputs;
        private int _maxOutputs;
        private int _maxWiredOutputs;
        private int _maxPartitions;
        #endregion

        protected readonly ICrcService _crcService;
        private readonly IBinarySerializeService _serializeService;
        private readonly TEA _teaEncryption;
        private readonly NLog.Logger _logger;
        private IDevice _device;
        #region Properties
        /// <summary>
        /// Reads and writes the key of the TEA instance that decrypts framed input; bytes already
        /// decrypted into the buffer are not redone after a key change.
        /// </summary>
        public string DecryptionCode
        {
            get
            {
                return _teaEncryption.Key;
            }
            set
            {
                _teaEncryption.Key = value;
            }
        }
        /// <summary>
        /// When true, each queued event is logged at Info level with its debug text.
        /// </summary>
        public bool LogMonitorEvents { get; set; } = true;
        #endregion

        #region Ctor
        public MonitorState(ICrcService crcService, IBinarySerializeService serializeService)
        {
            _crcService = crcService;
            _serializeService = serializeService;
            _logger = LogManager.GetCurrentClassLogger();
            _device = null;
            _buffer = new List<byte>();
            _monitorEvents = new Queue<MonitorEventBase>();
            _teaEncryption = new TEA();
        }
        #endregion

        #region Layer flow
        /// <summary>
        /// Null input is ignored. With withFrameMark, bytes are reversed in place (the caller's
        /// array is changed), decrypted, appended and scanned. Without it, input must start at a
        /// frame boundary, and any leftover bytes are dropped rather than kept for the next call.
        /// </summary>
        public virtual void Feed(byte[] input, bool withFrameMark)
        {
            if (input == null)
            {
                return;
            }
            if (withFrameMark)
            {
                byte[] realData = GetBytesWithReverse(input);
                realData = _teaEncryption.Decrypt(realData);

                _buffer = _buffer.Concat(realData).ToList();
                DeserializeEventFrames();
            }
            else
            {
                DeserializeEventFramesWithoutMark(input);
            }
        }

        /// <summary>
        /// Returns the decoded frames without queueing or logging them. It stops when fewer than
        /// two bytes remain, the length byte is zero or the declared length exceeds what is left.
        /// Example: 20 bytes whose first frame has length 12 yield that frame, then the remaining 8
        /// bytes are tried.
        /// </summary>
        public List<MonitorEventBase> GetMonitorEventsFromData(byte[] data)
        {
            var result = new List<MonitorEventBase>();
            if (data == null) return result;
            while (true)
            {
                if (data.Length <= 1) break;
                byte length = data[1];
                // A zero length would make Skip(0) never advance, so it ends the loop instead.
                if (length == 0 || data.Length < length) break;
                MonitorEventBase monitorEvent = DeserializeEventFrame(data);
                result.Add(monitorEvent);
                data = data.Skip(length).ToArray();
            }
            return result;
        }

        /// <summary>
        /// Returns null rather than throwing when the queue is empty, so callers can poll in a
        /// loop.
        /// </summary>
        public MonitorEventBase Consume()
        {
            return _monitorEvents.Count > 0 ? _monitorEvents.Dequeue() : null;
        }

        /// <summary>
        /// Drops both partial framed bytes and undelivered events, so a later Feed scans only fresh
        /// data.
        /// </summary>
        public void Clear()
        {
            _buffer.Clear();
            _monitorEvents.Clear();
        }
        #endregion

        #region Feed methods
        /// <summary>
        /// Applies the Reverse byte extension to each element in place and returns the same array,
        /// not a copy.
        /// </summary>
        private byte[] GetBytesWithReverse(byte[] input)
        {
            for (int index = 0; index < input.Length; index++)
            {
                input[index] = input[index].Reverse();
            }
            return input;
        }

        /// <summary>
        /// index points at the second mark byte when a match is found. Example: for buffer 00 5A A5
        /// 10 09 …, the match is at index 2 and index becomes 3, the first frame byte. Length is
        /// then read from position 4 as 9, and the frame is decoded only once at least 9 bytes from
        /// position 3 onward are present.
        /// </summary>
        private void DeserializeEventFrames()
        {
            for (int index = 1; index < _buffer.Count; index++)
            {
                if (_buffer[index - 1] == FrameMarkFirst && _buffer[index] == FrameMarkSecond)
                {
                    ++index;

                    // The length byte has not arrived yet; everything, marks included, is kept so
                    // the next Feed rescans it.
                    if (_buffer.Count <= index + LengthOffset) return;
                    byte length = _buffer[index + LengthOffset];

                    // The frame is incomplete; returning without trimming lets it be retried once
                    // more bytes arrive.
                    if (_buffer.Count - index < length) return;

                    // Drops the marks and any bytes before them so the frame begins at position 0
                    // for the decoder.
                    _buffer = _buffer.Skip(index).ToList();

                    MonitorEventBase monitorEvent = DeserializeEventFrame(_buffer);
                    AddMonitorEventToQueue(monitorEvent);

                    _buffer = _buffer.Skip(length).ToList();
                    // Restarts from the front of the shortened buffer; the loop increment makes
                    // the next check compare positions 0 and 1.
                    index = 0;
                }
            }
            // No mark remains, so only the last byte can still begin one.
            if (_buffer.Count > 1)
            {
                _buffer = _buffer.Skip(_buffer.Count - 1).ToList();
            }
        }

        /// <summary>
        /// Works only on this input array and never touches the shared buffer; a frame whose
        /// declared length runs past the end is dropped.
        /// </summary>
        private void DeserializeEventFramesWithoutMark(byte[] input)
        {
            byte[] buffer = input;
            while (true)
            {
                if (buffer.Length <= 1) break;
                byte length = buffer[1];
                if (length == 0 || buffer.Length < length) break;

                MonitorEventBase monitorEvent = DeserializeEventFrame(buffer);
                AddMonitorEventToQueue(monitorEvent);

                buffer = buffer.Skip(length).ToArray();
            }
        }

        /// <summary>
        /// Returns null instead of throwing when deserialization, the CRC check or parsing fails.
        /// The error is logged with the frame as far as it was read, which is an empty EventFrame
        /// if deserialization itself failed.
        /// </summary>
        private MonitorEventBase DeserializeEventFrame(IList<byte> buffer)
        {
            var eventFrame = new EventFrame();
            try
            {
                eventFrame = _serializeService.Deserialize<EventFrame>(buffer.ToArray());
                CheckCrc(eventFrame, buffer);

                return ParseEventFrame(eventFrame);
            }
            catch (Exception exception)
            {
                _logger.Error($"Cannot deserialize frame {eventFrame}: {exception}");
            }
            return null;
        }
        #endregion

        #region Helper methods
        /// <summary>
        /// The CRC8 covers Length−1 bytes starting after the first byte; for a frame of length 9
        /// that is bytes 1 through 8. A mismatch throws WrongCrcException, which
        /// DeserializeEventFrame catches.
        /// </summary>
        private void CheckCrc(EventFrame eventFrame, IList<byte> buffer)
        {
            byte crc = _crcService.GetCrc8(buffer.Skip(1).Take(eventFrame.Length - 1));
            if (crc != eventFrame.Crc)
            {
                throw new WrongCrcException();
            }
        }

        /// <summary>
        /// Picks the event type from the frame class and deserializes its data, passing the frame
        /// along; only MultiStatus also receives the device limits and device. Unknown classes log
        /// a warning and still produce an UnknownMonitorEvent, so those frames still reach the
        /// queue.
        /// </summary>
        private MonitorEventBase ParseEventFrame(EventFrame eventFrame)
        {
            MonitorEventBase monitorEvent;
            switch (eventFrame.Class)
            {
                case MonitorEventClass.Event:
                    monitorEvent = _serializeService.Deserialize<EventMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
                case MonitorEventClass.DebugString:
                    monitorEvent = _serializeService.Deserialize<DebugStringMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
                case MonitorEventClass.String:
                    monitorEvent = _serializeService.Deserialize<StringMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
                case MonitorEventClass.ReportGprs:
                    monitorEvent = _serializeService.Deserialize<ReportGPRSMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
                case MonitorEventClass.ReportSms:
                    monitorEvent = _serializeService.Deserialize<ReportSMSMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
                case MonitorEventClass.Communication:
                    monitorEvent = _serializeService.Deserialize<CommunicationMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
                case MonitorEventClass.Sms:
                    monitorEvent = _serializeService.Deserialize<SmsMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
                case MonitorEventClass.Gprs:
                    monitorEvent = _serializeService.Deserialize<GprsMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
                case MonitorEventClass.WiFi:
                    monitorEvent = _serializeService.Deserialize<WifiMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
                case MonitorEventClass.CmdArgs:
                    monitorEvent = _serializeService.Deserialize<CmdArgsMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
                case MonitorEventClass.ModemResponse:
                    monitorEvent = _serializeService.Deserialize<ModemResponseMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
                case MonitorEventClass.State:
                    monitorEvent = _serializeService.Deserialize<StateMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
                case MonitorEventClass.Desc:
                    monitorEvent = _serializeService.Deserialize<DescMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
                case MonitorEventClass.WirelessInputEvent:
                    monitorEvent = _serializeService.Deserialize<EventWirelessInputEvent>(eventFrame.Data, true, eventFrame);
                    break;
                case MonitorEventClass.ReportEth:
                    monitorEvent = _serializeService.Deserialize<ReportETHMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
                case MonitorEventClass.Eth:
                    monitorEvent = _serializeService.Deserialize<ETHMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
                case MonitorEventClass.MultiStatus:
                    monitorEvent = _serializeService.Deserialize<MultiStatusMonitorEvent>(eventFrame.Data, true, eventFrame, _maxInputs, _maxOutputs, _maxWiredOutputs, _maxPartitions, _device);
                    break;
                case MonitorEventClass.ReportWifi:
                    monitorEvent = _serializeService.Deserialize<ReportWIFIMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
                case MonitorEventClass.Status:
                    monitorEvent = _serializeService.Deserialize<StatusMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
                default:
                    Unsupported(eventFrame.Class);
                    monitorEvent = _serializeService.Deserialize<UnknownMonitorEvent>(eventFrame.Data, true, eventFrame);
                    break;
            }
            return monitorEvent;
        }

        /// <summary>
        /// Null results from failed frames are skipped, so the queue holds only decoded events.
        /// </summary>
        private void AddMonitorEventToQueue(MonitorEventBase monitorEvent)
        {
            if (monitorEvent == null)
            {
                return;
            }

            _monitorEvents.Enqueue(monitorEvent);
            if (LogMonitorEvents)
            {
                _logger.Info(monitorEvent.EventDebugInfo + ":\t" + monitorEvent.ToDebugString());
            }
        }

        private void Unsupported(MonitorEventClass eventClass)
        {
            _logger.Warn(Resource.UnknownEventType + " [" + eventClass.ToString() + "]");
        }

        /// <summary>
        /// Derives the multi-status limits from the device counts. Example: 8 wired and 4 wireless
        /// outputs give _maxOutputs 12, and _maxWiredOutputs is 12 when WirelessSirenWithoutZones
        /// is set or 8 otherwise. A null device throws NullReferenceException on the first line,
        /// before any field changes.
        /// </summary>
        public void UpdateDeviceInfo(IDevice device)
        {
            _maxInputs = device.Counts.WiredInputs + device.Counts.WirelessInputs;
            _maxOutputs = device.Counts.WiredOutputs + device.Counts.WirelessOutputs;
            _maxWiredOutputs = device.Counts.WiredOutputs + (device.Properties.Support.WirelessSirenWithoutZones ? device.Counts.WirelessOutputs : 0);
            _maxPartitions = device.Counts.Partitions;
            _device = device;
        }
        #endregion
    }
}
