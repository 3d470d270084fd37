/*
 * Binds the inherited EPX400 event set to the EPX400XC device type.
 */
using GaltaLio.Domain.Device;

namespace GaltaLio.Services.EventsMonitoringService.Utils.Transmitter
{
    public class EPX400XCEventsFatory : EPX400EventsFactory
    {
        public override DeviceType Type => DeviceType.EPX400XC;
    }
}
