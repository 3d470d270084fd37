/*
 * Battery-level event for a node with upper and lower range bounds; the node id is kept as text in
 * Detail.
 */
using System;
using GaltaLio.Utils;

namespace GaltaLio.Tcl.Domain.Events.Types.Zw
{
    public class BatteryLevelEvent : ZwEvent, ITclRangeEvent
    {
        public override string Name => "BATTERY_LEVEL";
        public long UpperValue { get; set; }
        public long LowerValue { get; set; }

        public BatteryLevelEvent()
        {
        }

        public BatteryLevelEvent(int nodeId)
        {
            Detail = nodeId.ToString();
        }

        /// <summary>
        /// Copies the other event's bounds and Detail; other must be a BatteryLevelEvent, or the
        /// cast throws.
        /// </summary>
        public override void MatchTo(ZwEvent other)
        {
            UpperValue = ((BatteryLevelEvent) other).UpperValue;
            LowerValue = ((BatteryLevelEvent) other).LowerValue;
            Detail = other.Detail;
        }

        /// <summary>
        /// A non-numeric Detail makes Convert.ToInt32 throw; a null Detail converts to 0 and is
        /// then replaced by the copied Detail.
        /// </summary>
        public override object Clone() => new BatteryLevelEvent(Convert.ToInt32(Detail))
        {
            Name = Name.StringClone(),
            Detail = Detail.StringClone(),
            Text = Text.StringClone(),
            UpperValue = UpperValue,
            LowerValue = LowerValue
        };
    }
}
