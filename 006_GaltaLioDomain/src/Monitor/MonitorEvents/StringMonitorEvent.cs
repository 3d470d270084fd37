/*
 * Represents a string event. It relies on the DebugStringMonitorEvent base for reading data and
 * holding Data, and adds its own debug text and name parameters. The name parameters use the
 * String class with type and number set to zero.
 */
using System.Diagnostics.CodeAnalysis;
using System.IO;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    /// <summary>
    /// Event Frame internal
    /// PanelEvent(1); PanelEventInfo(1); MixedValue(data.length - 11);
    /// PanelEvent => MonitoringEventType
    /// </summary>
    public class StringMonitorEvent : DebugStringMonitorEvent
    {
        public StringMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
        }

        public StringMonitorEvent(EventFrame eventFrame, byte[] data)
            : this(eventFrame)
        {
            // Data is set after the base constructor has run, so this value replaces anything the
            // base set there.
            Data = data;
        }

        public override string ToDebugString()
        {
            return $"String";
        }

        public override void Deserialize(BinaryReader reader)
        {
            // All reading is done by the base class.
            base.Deserialize(reader);
        }

        public override EventNameParams GetNameParams()
        {
            // No MixedValue is built when Data is null.
            return new EventNameParams(SectorNumber, EventIndex,
                DateTime, MonitorEventClass.String, 0, 0, Data != null
                    ? new MixedValue(Data, true) : null);
        }
    }
}
