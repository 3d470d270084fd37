/*
 * Pairs a phone number with the selection of device events it is notified about.
 */
using GaltaLio.Domain.Device.Events;

namespace GaltaLio.Domain.Sms
{
    public interface ISmsNotification
    {
        string PhoneNumber { get; set; }
        DeviceEventsSelectionList EventsState { get; set; }
    }
}
