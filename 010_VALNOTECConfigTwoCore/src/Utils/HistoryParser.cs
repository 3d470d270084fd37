/*
 * Rebuilds fixed-size history pages from a raw byte stream and decodes their entries into monitor
 * events. Feed runs a byte-by-byte state machine that finds a four-byte page marker and collects
 * the following bytes into a reused buffer. Each full page goes to ParsePage, which checks the
 * page number against its complement and walks the guard-marked entries. ParseSingleEntry checks
 * each entry's length and CRC, feeds its data to the monitor state and drains the events it
 * yields. Pages with at least one event are kept in page-number order, and HistoryEvents and
 * HistoryErrors flatten them in that order.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitor.MonitorEvents;
using GaltaLio.Services;
using GaltaLio.Services.MonitorState;
using MvvmCross;
using System;
using System.Collections.Generic;
using System.Linq;

namespace VALNOTEC.Config.Two.Core.Utils
{
    using System.Collections;
    using GaltaLio.DataContext;

    public class HistoryParser
    {
        #region HistoryPage

        /// <summary>
        /// One parsed page: its number, the errors found in it, and the events decoded from it.
        /// </summary>
        private class HistoryPage
        {
            public int SQ { get; }

            public IList<string> Errors { get; }

            public IList<MonitorEventBase> Entries { get; }

            public HistoryPage(int sq)
            {
                SQ = sq;
                Errors = new List<string>();
                Entries = new List<MonitorEventBase>();
            }
        }
        #endregion

        private const byte EFIFO_PAGE_MARK_1 = 0xAA;
        private const byte EFIFO_PAGE_MARK_2 = 0x55;
        private const byte EFIFO_PAGE_MARK_3 = 0x55;
        private const byte EFIFO_PAGE_MARK_4 = 0xAA;
        private const int EFIFO_SYSLOG_PAGE_SIZE = 1024;
        private const int EFIFO_SYSLOG_PAGE_SIZE_V2 = 4096;
        private const byte EFIFO_SYSLOG_GUARD_MARK = 0xA5;
        private const byte EFIFO_SYSLOG_END_MARK = 0xF5;

        private enum ParserState
        {
            START,
            PAGE_MARK_1_FOUND,
            PAGE_MARK_2_FOUND,
            PAGE_MARK_3_FOUND,
            IN_PAGE
        }

        /// <summary>
        /// Starts at START and keeps its value between Feed calls, so a marker or page split across
        /// two calls is still joined.
        /// </summary>
        private ParserState _currentState;
        public IEnumerable<MonitorEventBase> HistoryEvents => _historyPages.SelectMany(p => p.Value.Entries);
        public IEnumerable<string> HistoryErrors => _historyPages.SelectMany(p => p.Value.Errors);
        private readonly SortedList<long, HistoryPage> _historyPages;
        private readonly ICrcService _crcService;
        private readonly IMonitorState _monitorState;


        /// <summary>
        /// Number of bytes currently held in _currentPage. It is reset to 0 after each full page.
        /// </summary>
        private int _currentPageMark;
        private readonly byte[] _currentPage;
        private readonly int _pageSize;
        private readonly int _fifoVer;

        public HistoryParser(int fifoVer, bool logEventData = true)
        {
            // The buffer leaves out the four marker bytes. Versions 0 and 1 give 1024 - 4 = 1020
            // bytes, and other versions give 4096 - 4 = 4092.
            _pageSize = GetFifoPageSize(fifoVer) - 4;
            _currentPage = new byte[_pageSize];
            _historyPages = new SortedList<long, HistoryPage>();
            _fifoVer = fifoVer;

            _crcService = Mvx.IoCProvider.Resolve<ICrcService>();
            _monitorState = Mvx.IoCProvider.Resolve<IMonitorState>();
            _monitorState.LogMonitorEvents = logEventData;
        }

        /// <summary>
        /// Bytes are taken one at a time. A page that is still incomplete at the end of data stays
        /// buffered until later calls fill it.
        /// </summary>
        public void Feed(byte[] data, int fifoVersion)
        {
            for (int i = 0; i < data.Length; i++)
            {
                Feed(data[i]);
            }
        }

        private void Feed(byte b)
        {
            switch (_currentState)
            {
                case ParserState.START:
                    {
                        if (b == EFIFO_PAGE_MARK_1)
                        {
                            _currentState = ParserState.PAGE_MARK_1_FOUND;
                        }
                        break;
                    }
                case ParserState.PAGE_MARK_1_FOUND:
                    {
                        if (b == EFIFO_PAGE_MARK_2)
                        {
                            _currentState = ParserState.PAGE_MARK_2_FOUND;
                        }
                        else if (b == EFIFO_PAGE_MARK_1)
                        {
                            // A repeated first mark keeps the match alive, so a run of first marks
                            // followed by the rest of the marker still finds a page.
                            _currentState = ParserState.PAGE_MARK_1_FOUND;
                        }
                        else
                        {
                            _currentState = ParserState.START;
                        }

                        break;
                    }
                case ParserState.PAGE_MARK_2_FOUND:
                    {
                        if (b == EFIFO_PAGE_MARK_3)
                        {
                            _currentState = ParserState.PAGE_MARK_3_FOUND;
                        }
                        else if (b == EFIFO_PAGE_MARK_1)
                        {
                            // After two marks, a first-mark byte restarts the match at its second
                            // step instead of at START.
                            _currentState = ParserState.PAGE_MARK_1_FOUND;
                        }
                        else
                        {
                            _currentState = ParserState.START;
                        }

                        break;
                    }
                case ParserState.PAGE_MARK_3_FOUND:
                    {
                        if (b == EFIFO_PAGE_MARK_4)
                        {
                            _currentState = ParserState.IN_PAGE;
                            StartNewPage();
                        }
                        else
                        {
                            // At the last step, any other byte, including a first mark, sends the
                            // search back to START.
                            _currentState = ParserState.START;
                        }

                        break;
                    }
                case ParserState.IN_PAGE:
                    {
                        // Inside a page, markers are not searched for. Bytes go straight into the
                        // buffer until it is full.
                        if (FeedPage(b))
                        {
                            _currentState = ParserState.START;
                            _currentPageMark = 0;
                        }
                        break;
                    }
                default:
                    return;
            }
        }

        private int GetFifoPageSize(int fifoVersion)
        {
            switch (fifoVersion)
            {
                case 0:
                case 1:
                    return EFIFO_SYSLOG_PAGE_SIZE;
                default:
                    return EFIFO_SYSLOG_PAGE_SIZE_V2;
            }
        }

        private int GetLEInt(byte[] dta, int offset)
        {
            // Example: bytes 01 02 00 00 from offset give 0x201 = 513. If fewer than four bytes
            // remain from offset, the result is 0.
            if (dta != null && offset + 3 < dta.Length)
            {
                return unchecked(dta[offset + 3] << 24 | dta[offset + 2] << 16 | dta[offset + 1] << 8 | dta[offset]);
            }

            return 0;
        }

        private uint GetLEUint(byte[] dta, int offset)
        {
            if (dta != null && offset + 3 < dta.Length)
            {
                // Same byte order as GetLEInt, but unsigned, so a top byte of 0x80 or more gives a
                // value above int.MaxValue, not a negative one.
                return unchecked((uint)(dta[offset + 3] << 24 | dta[offset + 2] << 16 | dta[offset + 1] << 8 | dta[offset]));
            }

            return 0;
        }

        private void StartNewPage()
        {
            if (_currentPageMark != 0)
            {
                ParsePage(_currentPage, _currentPageMark);
            }

            _currentPageMark = 0;
        }

        private bool FeedPage(byte b)
        {
            _currentPage[_currentPageMark] = b;
            _currentPageMark++;

            // Once the buffer is full (1020 bytes for versions 0 and 1), the page is parsed, and
            // true tells Feed to look for the next marker.
            if (_currentPageMark >= _pageSize)
            {
                ParsePage(_currentPage, _currentPageMark);
                return true;
            }

            return false;
        }

        private void ParsePage(byte[] page, int len)
        {
            if (len >= 8)
            {
                int currentOffset = 0;

                if (_fifoVer == 1)
                {
                    // Version 1 pages have four bytes before the page number.
                    currentOffset = 4;
                }
                var sq = GetLEInt(page, currentOffset);
                var sqCheck = GetLEInt(page, currentOffset + 4);
                var historyPage = new HistoryPage(sq);

                // The check value must be the bitwise complement of the page number, so page 5
                // expects -6. A mismatch is recorded, but parsing goes on.
                if (sq != ~sqCheck)
                {
                    historyPage.Errors.Add("Page number may be incorrect!");
                }

                var i = 1;
                var j = currentOffset + 8;

                int headerLen;
                // Header: a guard byte, a four-byte CRC and a four-byte length make 9 bytes.
                // Versions other than 0 and 2 carry five more header bytes, making 14.
                switch (_fifoVer)
                {
                    case 0:
                    case 2:
                        headerLen = 9;
                        break;
                    default:
                        headerLen = 14;
                        break;
                }



                while (j < len)
                {
                    if (page[j] == EFIFO_SYSLOG_GUARD_MARK && page.Length >= j + headerLen)
                    {
                        var dlen = (int)GetLEUint(page, j + 5);
                        if (dlen > 0)
                        {
                            var nextOffset = j + headerLen + dlen;
                            if (nextOffset < page.Length)
                            {
                                // An entry is accepted only if the byte right after its data is
                                // another guard or the end mark. Otherwise the guard byte counts
                                // as plain data and the scan moves on one byte. Example: headerLen
                                // 9, a guard at 12 and length 20 give nextOffset 41.
                                if (page[nextOffset] == EFIFO_SYSLOG_GUARD_MARK || page[nextOffset] == EFIFO_SYSLOG_END_MARK)
                                {
                                    ParseSingleEntry(historyPage, i++, page, j, nextOffset, headerLen);
                                    // One less, because the j++ below then lands exactly on
                                    // nextOffset, where the next guard sits.
                                    j = nextOffset - 1;
                                }
                            }
                        }
                    }

                    j++;
                }

                // A page without any decoded event is not stored, so its errors do not appear in
                // HistoryErrors.
                if (historyPage.Entries.Count > 0)
                {
                    AddHistoryPage(historyPage);
                }
            }
        }

        private void AddHistoryPage(HistoryPage historyPage)
        {
            // The key is the page number times 1024, so page 3 gets 3072 and a second page 3 gets
            // 3073. The SortedList then keeps pages in number order, whatever order they arrive
            // in.
            int sq = historyPage.SQ * EFIFO_SYSLOG_PAGE_SIZE;

            while (_historyPages.ContainsKey(sq))
            {
                sq++;
            }

            _historyPages.Add(sq, historyPage);
        }

        private void ParseSingleEntry(HistoryPage page, int entryNo, byte[] pageData, int start, int end, int headerLen)
        {
            // Counts from the guard byte through the closing mark, which is headerLen + len + 1.
            var entryLen = end - start + 1;

            if (entryLen > headerLen)
            {
                var entryCrc = GetLEUint(pageData, start + 1);
                var len = (int)GetLEUint(pageData, start + 5);

                // The CRC covers the length field, any later header bytes and the data. It starts
                // at start + 5 and spans len + headerLen - 5 bytes, for example 24 bytes when
                // headerLen is 9 and len is 20.
                var crc =
                    _crcService.GetCrc32(pageData, start + 5, len + (headerLen - 5));

                if (len <= 0 || entryLen - headerLen < len)
                {
                    // The error carries the 1-based entry number. This entry is skipped, and later
                    // entries on the page are still parsed.
                    page.Errors.Add($"Entry {entryNo} has too short size!");
                    return;
                }

                if (crc != entryCrc)
                {
                    page.Errors.Add($"Entry {entryNo} has checksum error!");
                    return;
                }

                var dataStart = start + headerLen;
                var data = new byte[len];
                Array.Copy(pageData, dataStart, data, 0, len);

                _monitorState.Feed(data, false);

                // One entry can yield no events or several, so Consume is called until it returns
                // null.
                var monitorEvent = _monitorState.Consume();
                while (monitorEvent != null)
                {
                    page.Entries.Add(monitorEvent);
                    monitorEvent = _monitorState.Consume();
                }

            }
        }
    }
}
