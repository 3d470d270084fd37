using GaltaLio.Tcl.Domain.Events.Types;
using GaltaLio.Domain.Monitoring.MonitoringEvent;

namespace GaltaLio.Models.MonitoringEvent
{
    /// <summary>
    /// Base model of monitoring event for device
    /// </summary>
    public abstract class MonitoringEventModelBase
    {
        private string _nameGrouped;
        private MonitoringEventBase _deviceEvent;

        /// <summary>
        /// User-defined name of monitoring event
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// User-defined name of monitoring event if device event is group event
        /// </summary>
        public string NameGrouped
        {
            get
            {
                // Falls back to Name when no grouped name has been set. An empty string also falls
                // back.
                if (!string.IsNullOrEmpty(_nameGrouped))
                    return _nameGrouped;
                return Name;
            }
            set => _nameGrouped = value;
        }

        public MonitoringGroupType MonitoringGroupType { get; set; }

        /// <summary>
        /// Base model of device monitoring event
        /// </summary>
        public MonitoringEventBase DeviceEvent
        {
            get => _deviceEvent;
            // The value must not be null, because its event number is read here. Setting
            // DeviceEvent also resets VirtualNumber to that event number and overwrites any value
            // from SetVirtualNumber, so set DeviceEvent first.
            set
            {
                _deviceEvent = value;
                VirtualNumber = value.EventNumber;
            }
        }

        /// <summary>
        /// Virtual number for CPX when device event is group device event
        /// </summary>
        public byte VirtualNumber { get; private set; }

        /// <summary>
        /// Specifies whether <see cref="DeviceEvent"/> is monitoring or sms notification
        /// </summary>
        public bool IsDeviceEvent => IsMonitoringEvent || IsSmsNotificationEvent;

        /// <summary>
        /// Specifies whether <see cref="DeviceEvent"/> is monitoring event
        /// </summary>
        public bool IsMonitoringEvent { get; set; }

        /// <summary>
        /// Specifies whether <see cref="DeviceEvent"/> is sms notification event
        /// </summary>
        public bool IsSmsNotificationEvent { get; set; }

        /// <summary>
        /// Specifies that event is group event
        /// </summary>
        public bool IsGroupEvent { get; set; }

        /// <summary>
        /// Specifies whether model is smart home event
        /// </summary>
        public bool IsSmartHomeEvent => IsSmartHomeZoneEvent || IsSmartHomeCpxEvent;

        /// <summary>
        /// Specifies whether model is smart home zone event
        /// </summary>
        public bool IsSmartHomeZoneEvent => SmartHomeZoneEvent != null;

        /// <summary>
        /// Smart home zone event
        /// </summary>
        public ZoneEvent SmartHomeZoneEvent { get; set; }

        /// <summary>
        /// Specifies whether model is smart home CPX event
        /// </summary>
        public bool IsSmartHomeCpxEvent => SmartHomeCpxEvent != null;

        /// <summary>
        /// Smart home CPX event
        /// </summary>
        public CpxEvent SmartHomeCpxEvent { get; set; }

        /// <summary>
        /// <inheritdoc cref="object.ToString" />
        /// </summary>
        public override string ToString()
        {
            // DeviceEvent must be set before this is called. The event type is printed as its byte
            // value.
            return $"** {Name} (Type {(byte)DeviceEvent.EventType}, Number {DeviceEvent.EventNumber}){System.Environment.NewLine}";
        }

        /// <summary>
        /// Setting an explicit virtual number also marks the model as no longer being a group
        /// event.
        /// </summary>
        public void SetVirtualNumber(byte value)
        {
            VirtualNumber = value;
            IsGroupEvent = false;
        }
    }
}
