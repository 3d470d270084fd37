/*
 * Represents a ZONE-source event with no fields of its own; equality defers to the base after a
 * type check, and Clone copies Name, Detail and Text through StringClone with false.
 */
using System;
using GaltaLio.Resources;
using GaltaLio.Tcl.Domain.Commands.Cpx;
using GaltaLio.Utils;

namespace GaltaLio.Tcl.Domain.Events.Types
{
    public class ZoneEvent : TclEvent, ITclSimpleEvent
    {
        public override TclEventSource Source => TclEventSource.ZONE;

        public ZoneEvent() { }

        public override bool Equals(object obj) => obj is ZoneEvent && base.Equals(obj);

        public override object Clone() => new ZoneEvent
        {
            Name = Name.StringClone(false),
            Detail = Detail.StringClone(false),
            Text = Text.StringClone(false)
        };
    }
}
