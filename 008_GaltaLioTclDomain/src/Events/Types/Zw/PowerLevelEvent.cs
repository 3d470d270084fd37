/*
 * Power-level event for a node with upper and lower bounds; Clone copies all fields, and MatchTo
 * pulls bounds and Detail from another power-level event.
 */
using System;
using GaltaLio.Utils;

namespace GaltaLio.Tcl.Domain.Events.Types.Zw
{
    public class PowerLevelEvent : ZwEvent, ITclRangeEvent
    {
        public override string Name => "POWER_LEVEL";
        public long UpperValue { get; set; }
        public long LowerValue { get; set; }

        public PowerLevelEvent()
        {
        }

        public PowerLevelEvent(int nodeId)
        {
            Detail = nodeId.ToString();
        }

        /// <summary>
        /// Convert.ToInt32 throws on a non-numeric Detail; a null Detail becomes 0 before the
        /// copied Detail replaces it.
        /// </summary>
        public override object Clone() => new PowerLevelEvent(Convert.ToInt32(Detail))
        {
            Name = Name.StringClone(),
            Detail = Detail.StringClone(),
            Text = Text.StringClone(),
            UpperValue = UpperValue,
            LowerValue = LowerValue
        };

        public override void MatchTo(ZwEvent other)
        {
            UpperValue = ((PowerLevelEvent) other).UpperValue;
            LowerValue = ((PowerLevelEvent) other).LowerValue;
            Detail = other.Detail;
        }
    }
}
