using System;

namespace GaltaLio.Tcl.Domain.Events.Types
{
    /// <summary>
    /// Event matched by its name alone (source, name and detail), with no value to compare.
    /// </summary>
    public interface ITclSimpleEvent : ITclEvent, ICloneable
    {
    }
}
