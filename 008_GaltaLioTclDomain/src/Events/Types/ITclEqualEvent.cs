/*
 * An event that matches only when its data value equals Value.
 */
using System;

namespace GaltaLio.Tcl.Domain.Events.Types
{
    public interface ITclEqualEvent : ITclEvent, ICloneable
    {
        int Value { get; set; }
    }
}
