/*
 * Holds monitor state: raw bytes are fed in, with or without frame marks, and monitor events are
 * consumed one at a time. GetMonitorEventsFromData converts a buffer to a list directly.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitor.MonitorEvents;
using System.Collections.Generic;

namespace GaltaLio.Services.MonitorState
{
    public interface IMonitorState
    {
        void Feed(byte[] input, bool withFrameMark);

        bool LogMonitorEvents { get; set; }

        string DecryptionCode { get; set; }

        MonitorEventBase Consume();

        void Clear();

        void UpdateDeviceInfo(IDevice device);

        List<MonitorEventBase> GetMonitorEventsFromData(byte[] data);
    }
}
