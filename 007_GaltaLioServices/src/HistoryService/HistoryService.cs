/*
 * Turns one history page into monitor events and verifies its per-entry checksums.
 * ProcessHistoryPage first pushes CurrentHistoryDevice into the shared monitor state. It then asks
 * that state to decode each entry's event frame and stamps every resulting event with the page's
 * sequential number and a page-wide running index. CheckPageCrc is a separate pass that rejects a
 * page with no data or any entry whose checksum does not match.
 */
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.History;
using GaltaLio.Domain.Monitor.MonitorEvents;
using GaltaLio.Exceptions;
using GaltaLio.Services.MonitorState;
using GaltaLio.Utils;

namespace GaltaLio.Services.HistoryService
{
    public class HistoryService : IHistoryService
    {
        private readonly IMonitorState _monitorState;
        private readonly ICrcService _crcService;
        /// <summary>
        /// Set this before ProcessHistoryPage, which hands it to the monitor state on every call.
        /// </summary>
        public IDevice CurrentHistoryDevice { get; set; }

        public HistoryService(IMonitorState monitorState, ICrcService crcService)
        {
            _monitorState = monitorState;
            _crcService = crcService;
        }

        public ICollection<MonitorEventBase> ProcessHistoryPage(HistoryLogicalSector historyLogicalPage)
        {
            _monitorState.UpdateDeviceInfo(CurrentHistoryDevice);

            var events = new List<MonitorEventBase>();
            var pageNumber = historyLogicalPage.PageData.SequentialNumber;
            // The index runs across the whole page, not per entry: entries yielding 2 and 3 events
            // get indices 0 to 4.
            var index = 0;
            foreach (var pageDataHistoryEntry in historyLogicalPage.PageData.HistoryEntries)
            {
                var newEvents = _monitorState.GetMonitorEventsFromData(pageDataHistoryEntry.EventFrame);
                foreach (var monitorEventBase in newEvents)
                {
                    monitorEventBase.SectorNumber = pageNumber;
                    monitorEventBase.EventIndex = index;
                    events.Add(monitorEventBase);
                    index++;
                }
            }

            return events;
        }

        public void CheckPageCrc(HistoryLogicalSector historyLogicalPage)
        {
            if (historyLogicalPage.PageData == null)
            {
                throw new HistoryOverridenException();
            }
            foreach (var pageDataHistoryEntry in historyLogicalPage.PageData.HistoryEntries)
            {
                // The checksum covers the entry's size bytes followed by its event frame. The
                // first mismatch aborts the check, and a page with no entries passes.
                var crc = _crcService.GetCrc32(pageDataHistoryEntry.DataSize.ToBytes().Concat(pageDataHistoryEntry.EventFrame),0,-1);
                if (crc != pageDataHistoryEntry.Crc)
                {
                    throw new WrongCrcException();
                }
            }
        }
    }
}
