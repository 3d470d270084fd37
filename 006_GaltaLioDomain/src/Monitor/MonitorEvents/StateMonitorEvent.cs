/*
 * Decodes a state event: a category byte, a state byte and a four-byte description. The values can
 * come from a stream or from the value constructor. All three go into the name parameters, with
 * the category as the type, the state as the number, and the description wrapped in a MixedValue.
 */
using System.Diagnostics.CodeAnalysis;
using System.IO;
using GaltaLio.Domain.MonitoringEvent;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    /// <summary>
    /// Event Frame internal
    /// PanelEvent(1); PanelEventInfo(1);
    /// PanelEvent => MonitoringStateCategory
    /// </summary>
    public class StateMonitorEvent : MonitorEventBase
    {
        public MonitoringStateCategory Category { get; private set; }
        public byte State { get; private set; }
        public int Description { get; private set; }
        public override string ImageResourceName => "Settings";
        public override string ImageColor => "MonitorState";

        public StateMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
            ShowOnLog = true;
            SaveToFile = true;
        }

        public StateMonitorEvent(EventFrame eventFrame, MonitoringStateCategory category, byte state, int description)
            : this(eventFrame)
        {
            Category = category;
            State = state;
            Description = description;
        }

        public override string ToDebugString()
        {
            return $"Event {{Category: {Category}, State: {State}, Description: {Description}}}";
        }

        public override void Deserialize(BinaryReader reader)
        {
            // The category is cast from the first byte without any range check.
            Category = (MonitoringStateCategory)reader.ReadByte();
            State = reader.ReadByte();
            // BinaryReader reads Int32 as four little-endian bytes.
            Description = reader.ReadInt32();
        }

        public override EventNameParams GetNameParams()
        {
            // The category takes the type slot, and the state takes the number slot.
            return new EventNameParams(SectorNumber, EventIndex,
                DateTime, MonitorEventClass.State, (byte)Category, State, new MixedValue(Description));
        }
    }
}
