/*
 * Setpoint event for a node with upper and lower bounds; it has no parameterless constructor, so
 * each instance starts from a node id stored as text in Detail.
 */
using System;
using GaltaLio.Utils;

namespace GaltaLio.Tcl.Domain.Events.Types.Zw
{
    public class SetpointEvent : ZwEvent, ITclRangeEvent
    {
        public override string Name => "SETPOINT";
        public long UpperValue { get; set; }
        public long LowerValue { get; set; }

        public SetpointEvent(int nodeId)
        {
            Detail = nodeId.ToString();
        }

        public override void MatchTo(ZwEvent other)
        {
            UpperValue = ((SetpointEvent) other).UpperValue;
            LowerValue = ((SetpointEvent) other).LowerValue;
            Detail = other.Detail;
        }

        /// <summary>
        /// Joins source, name and Detail with spaces, for example ZW SETPOINT 4 for node 4.
        /// </summary>
        public string ToTcl() => $"{Source} {Name} {Detail}";

        public override object Clone() => new SetpointEvent(Convert.ToInt32(Detail))
        {
            Name = Name.StringClone(),
            Detail = Detail.StringClone(),
            Text = Text.StringClone(),
            UpperValue = UpperValue,
            LowerValue = LowerValue
        };
    }
}
