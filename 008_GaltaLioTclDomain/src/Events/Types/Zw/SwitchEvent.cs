/*
 * Switch event for a node that is compared by a single Value; MatchTo copies Value and Detail from
 * another switch event, and Clone copies every field.
 */
using System;
using GaltaLio.Utils;

namespace GaltaLio.Tcl.Domain.Events.Types.Zw
{
    public class SwitchEvent : ZwEvent, ITclEqualEvent
    {
        public override string Name => "SWITCH";
        public int Value { get; set; }

        public SwitchEvent()
        {
        }

        public SwitchEvent(int nodeId)
        {
            Detail = nodeId.ToString();
        }

        /// <summary>
        /// other must be a non-null SwitchEvent, or this line throws.
        /// </summary>
        public override void MatchTo(ZwEvent other)
        {
            Value = ((SwitchEvent) other).Value;
            Detail = other.Detail;
        }

        public override object Clone() => new SwitchEvent(Convert.ToInt32(Detail))
        {
            Name = Name.StringClone(),
            Detail = Detail.StringClone(),
            Text = Text.StringClone(),
            Value = Value
        };
    }
}
