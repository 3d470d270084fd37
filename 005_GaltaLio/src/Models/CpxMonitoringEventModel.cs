/*
 * Holds monitoring event settings: channel flags, an SMS text index and an SMS number.
 */
namespace GaltaLio.Models
{
    using GaltaLio.Models.MonitoringEvent;

    public class CpxMonitoringEventModel : MonitoringEventModelBase
    {
        public byte SmsTextIndex { get; set; }

        public ushort SmsNumber { get; set; }

        public bool IsGprs { get; set; }

        public bool IsSms { get; set; }

        public bool IsEthernet { get; set; }

        public bool IsWifi { get; set; }

        public bool IsUserSms { get; set; }

        /// <summary>
        /// A new instance turns on all four channels and flags itself as both an SMS notification
        /// and a monitoring event, so GetDeviceEvents picks it up; IsUserSms stays false.
        /// </summary>
        public CpxMonitoringEventModel()
        {
            IsGprs = true;
            IsSms = true;
            IsEthernet = true;
            IsWifi = true;
            IsSmsNotificationEvent = true;
            IsMonitoringEvent = true;
        }
    }
}
