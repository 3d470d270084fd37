/*
 * Extends the connection input for reading history with callbacks for each received sector, the
 * history info and the basic device info, plus a pause flag.
 */
namespace GaltaLio.Models
{
    using System;

    using GaltaLio.Domain.Device;
    using GaltaLio.Domain.History;

    public class ReadHistoryInputModel : ConnectionInputModel
    {
        public Func<HistoryLogicalSector, bool> OnHistorySectorReceived { get; set; }
        public Action<HistoryInfo> OnHistoryInfoReceived { get; set; }
        public Action<DeviceBasicInfo> OnDeviceBasicInfoReceived { get; set; }
        public bool IsPaused { get; set; }
    }
}
