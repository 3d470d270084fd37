/*
 * Turns one history logical sector into monitor events and checks that sector's CRC. The device
 * whose history is being read sits in a settable property that implementations can consult.
 */
using System.Collections.Generic;
using GaltaLio.Domain.BaseModel;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.History;
using GaltaLio.Domain.Monitor.MonitorEvents;

namespace GaltaLio.Services.HistoryService
{
    public interface IHistoryService
    {
        ICollection<MonitorEventBase> ProcessHistoryPage(HistoryLogicalSector historyLogicalPage);
        void CheckPageCrc(HistoryLogicalSector historyLogicalPage);
        IDevice CurrentHistoryDevice { get; set; }
    }
}
