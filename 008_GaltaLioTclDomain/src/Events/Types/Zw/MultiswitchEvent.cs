/*
 * Multiswitch event for a node holding range bounds, a Value and a SwitchMode flag; MergeWith
 * combines two events according to SwitchMode.
 */
using System;
using GaltaLio.Utils;

namespace GaltaLio.Tcl.Domain.Events.Types.Zw
{
    public class MultiswitchEvent : ZwEvent, ITclRangeEvent
    {
        public override string Name => "MULTISWITCH";
        public long UpperValue { get; set; }
        public long LowerValue { get; set; }
        public int Value { get; set; }
        public bool SwitchMode { get; set; }

        public MultiswitchEvent()
        {
        }

        public MultiswitchEvent(int nodeId)
        {
            Detail = nodeId.ToString();
        }

        public override bool Equals(object obj) => obj is MultiswitchEvent @event ? Equals(@event) : base.Equals(obj);

        /// <summary>
        /// Two multiswitch events must also agree on SwitchMode; any other event falls back to the
        /// base comparison.
        /// </summary>
        public override bool Equals(ITclEvent other) =>
            other is MultiswitchEvent ? base.Equals(other) && ((MultiswitchEvent) other).SwitchMode == SwitchMode : base.Equals(other);

        public override void MatchTo(ZwEvent other)
        {
            // A null other leaves this event unchanged; an event of another class makes the casts
            // throw.
            if (other == null)
                return;
            UpperValue = ((MultiswitchEvent) other).UpperValue;
            LowerValue = ((MultiswitchEvent) other).LowerValue;
            Value = ((MultiswitchEvent) other).Value;
            SwitchMode = ((MultiswitchEvent) other).SwitchMode;
            Detail = other.Detail;
        }

        /// <summary>
        /// In switch mode this event keeps its own Value and takes the other's bounds; otherwise
        /// the reverse applies. Example: SwitchMode true and Value 1, with other bounds 10 to 90,
        /// gives Value 1 and bounds 10 to 90. The result's SwitchMode is false.
        /// </summary>
        public MultiswitchEvent MergeWith(MultiswitchEvent other) => new MultiswitchEvent
        {
            Detail = string.Copy(Detail),
            Value = SwitchMode ? Value : other.Value,
            UpperValue = SwitchMode ? other.UpperValue : UpperValue,
            LowerValue = SwitchMode ? other.LowerValue : LowerValue
        };

        public override object Clone() => new MultiswitchEvent(Convert.ToInt32(Detail))
        {
            Name = Name.StringClone(),
            Detail = Detail.StringClone(),
            Text = Text.StringClone(),
            UpperValue = UpperValue,
            LowerValue = LowerValue,
            SwitchMode = SwitchMode,
            Value = Value
        };
    }
}
