/*
 * Temperature event for a node with upper and lower range bounds; MatchTo takes bounds and Detail
 * from another temperature event, and Clone copies all fields.
 */
using System;
using GaltaLio.Utils;

namespace GaltaLio.Tcl.Domain.Events.Types.Zw
{
    public class TemperatureEvent : ZwEvent, ITclRangeEvent
    {
        public override string Name => "TEMPERATURE";
        public long UpperValue { get; set; }
        public long LowerValue { get; set; }

        public TemperatureEvent()
        {
        }

        public TemperatureEvent(int nodeId)
        {
            Detail = nodeId.ToString();
        }

        /// <summary>
        /// The cast throws if other is null or another event class.
        /// </summary>
        public override void MatchTo(ZwEvent other)
        {
            UpperValue = ((TemperatureEvent) other).UpperValue;
            LowerValue = ((TemperatureEvent) other).LowerValue;
            Detail = other.Detail;
        }

        /// <summary>
        /// Detail must be numeric text or null for Convert.ToInt32 to succeed.
        /// </summary>
        public override object Clone() => new TemperatureEvent(Convert.ToInt32(Detail))
        {
            Name = Name.StringClone(),
            Detail = Detail.StringClone(),
            Text = Text.StringClone(),
            UpperValue = UpperValue,
            LowerValue = LowerValue
        };
    }
}
