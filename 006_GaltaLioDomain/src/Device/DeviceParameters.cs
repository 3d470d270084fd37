/*
 * Per-device numeric settings; MonitorOutputOffset is 2 unless a model sets it.
 */
using GaltaLio.Tcl;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Device
{
    public class DeviceParameters
    {
        public ulong MonitorOutputOffset { get; set; } = 2;
    }
}
