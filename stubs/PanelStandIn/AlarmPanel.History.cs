// Stands in for the alarm control panel's event history and its self-description on the information port
// (the rest of the panel stand-in is AlarmPanel.cs). Events the panel logs go into a ring of history pages
// (FIFO version 2) at the end of its memory image, read back with "G" at the addresses its "C" device info then
// gives; the firmware reference key's length is given there too.
using System;
using System.Collections.Generic;
using System.Linq;

namespace PanelStandIn
{
    public partial class AlarmPanel
    {
        /// <summary>Device info numbers of the history ring and the reference key (SNAP "C" request).</summary>
        public const int EfifoBeginInfo = 27, EfifoEndInfo = 28, CurrentPageInfo = 100, PagesEndInfo = 101, KeyLengthInfo = 102;
        /// <summary>A page (FIFO version 2): mark 0xAA5555AA, sequential number, its complement, then entries.</summary>
        public const int HistoryPageSize = 4096, HistoryHeaderSize = 12;
        private int _historySequence = -1, _historyWrite;

        /// <summary>Pages in the history ring; the page after the newest is kept erased, so at most all but one hold events.</summary>
        public int HistoryPages { get; set; } = 8;
        public int HistoryStart => Memory.Length - HistoryPages * HistoryPageSize;

        /// <summary>
        /// The panel logs an event: its frame (as on the information port) becomes a history entry: guard 0xA5,
        /// CRC-32 of the size and the frame, size, frame; then the end mark 0xF5. A full page is closed and the
        /// next one begun, erasing the one after it (the oldest is overwritten once the ring is full).
        /// </summary>
        public void Log(byte eventClass, byte[] data)
        {
            var frame = Frame(eventClass, data, 0, 0);
            var size = BitConverter.GetBytes(frame.Length);
            var entry = new[] { new byte[] { 0xA5 }, U32Le(Crc32(size.Concat(frame))), size, frame, new byte[] { 0xF5 } }.SelectMany(b => b).ToArray();
            if (_historySequence < 0 || _historyWrite + entry.Length > HistoryPageSize)
            {
                _historySequence++;
                _historyWrite = HistoryHeaderSize;
                Erase(_historySequence + 1);
                Erase(_historySequence);
                var header = new[] { U32Le(0xAA5555AA), BitConverter.GetBytes(_historySequence), BitConverter.GetBytes(~_historySequence) }.SelectMany(b => b).ToArray();
                header.CopyTo(Memory, PageAddress(_historySequence));
            }
            entry.CopyTo(Memory, PageAddress(_historySequence) + _historyWrite);
            _historyWrite += entry.Length - 1;
            // The device info follows: the ring's bounds, the oldest page and the end of the newest one
            // (each past the page header).
            var oldest = Math.Max(0, _historySequence - HistoryPages + 2);
            Info[EfifoBeginInfo] = HistoryStart.ToString("X8");
            Info[EfifoEndInfo] = Memory.Length.ToString("X8");
            Info[FifoVersionInfo] = "00000002";
            Info[CurrentPageInfo] = (PageAddress(oldest) + HistoryHeaderSize).ToString("X8");
            Info[PagesEndInfo] = (PageAddress(_historySequence) + HistoryPageSize + HistoryHeaderSize).ToString("X8");
        }

        /// <summary>
        /// The panel describes itself on the information port (event class Desc): part, serial number, product
        /// id and version, firmware, hardware and soft modules from its device info.
        /// </summary>
        public void Describe()
        {
            var words = new[] { SerialInfo, ProdIdInfo, ProdVerInfo, FirmwareInfo, 11, SoftModulesInfo }
                .Select(i => U32Le(Info.TryGetValue(i, out var v) ? Convert.ToUInt32(v, 16) : 0));
            Report(14, new byte[2].Concat(words.SelectMany(w => w)).ToArray());
        }

        /// <summary>The device info that follows the panel's state: the reference key's length.</summary>
        private void RefreshInfo() => Info[KeyLengthInfo] = ReferenceKey.Length.ToString("X8");

        private int PageAddress(int sequence) => HistoryStart + sequence % HistoryPages * HistoryPageSize;

        private void Erase(int sequence) => Array.Copy(Enumerable.Repeat((byte)0xFF, HistoryPageSize).ToArray(), 0, Memory, PageAddress(sequence), HistoryPageSize);

        /// <summary>An event frame: CRC8 of the bytes after it, length, seconds since 2000-01-02 and hundredths by the panel's clock, signal, BER, class, data.</summary>
        private byte[] Frame(byte eventClass, byte[] data, byte signal, byte ber)
        {
            var time = Time - new DateTime(2000, 1, 2);
            var frame = new List<byte> { 0, (byte)(10 + data.Length) };
            frame.AddRange(BitConverter.GetBytes((uint)time.TotalSeconds));
            frame.AddRange(new[] { (byte)(time.Milliseconds / 10), signal, ber, eventClass });
            frame.AddRange(data);
            frame[0] = Crc8(frame.Skip(1));
            return frame.ToArray();
        }
    }
}
