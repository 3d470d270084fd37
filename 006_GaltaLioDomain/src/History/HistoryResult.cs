/*
 * Pairs a device type with the events read for it; both are fixed at construction.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitor.MonitorEvents;

namespace GaltaLio.Domain.History
{
    public class HistoryResult
    {
        private readonly DeviceType _deviceType;
        private readonly ICollection<MonitorEventBase> _deviceEvents;

        public HistoryResult(DeviceType deviceType, ICollection<MonitorEventBase> deviceEvents)
        {
            _deviceType = deviceType;
            _deviceEvents = deviceEvents;
        }

        public DeviceType GetDeviceType()
        {
            return _deviceType;
        }

        /// <summary>
        /// Returns the stored collection itself, so changes made through it are seen by every
        /// holder of this result.
        /// </summary>
        public ICollection<MonitorEventBase> GetDeviceEvents()
        {
            return _deviceEvents;
        }
    }
}
