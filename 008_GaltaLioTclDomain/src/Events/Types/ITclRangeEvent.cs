/*
 * An event matching a value that enters the inclusive LowerValue–UpperValue range.
 */
using System;

namespace GaltaLio.Tcl.Domain.Events.Types
{
    public interface ITclRangeEvent : ITclEvent, ICloneable
    {
        long UpperValue { get; set; }
        
        long LowerValue { get; set; }
    }
}
