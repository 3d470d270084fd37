/*
 * Base type for every smart-home event. Each subclass fixes Source, may override Name, Detail and
 * equality, and must supply Clone. Equality here matches any ITclEvent on source plus ordinal name
 * and detail. Text is kept out of JSON and out of equality.
 */
using System;
using GaltaLio.Tcl.Domain.Events.JsonConverters;
using Newtonsoft.Json;

namespace GaltaLio.Tcl.Domain.Events
{
    [JsonConverter(typeof(SmartHomeEventConverter))]
    public abstract class TclEvent : ITclEvent, ICloneable, IEquatable<ITclEvent>
    {
        public abstract TclEventSource Source { get; }
        public virtual string Name { get; set; }
        public virtual string Detail { get; set; }

        [JsonIgnore]
        public string Text { get; set; }

        public override bool Equals(object obj)
        {
            var otherData = obj as ITclEvent;
            if (otherData == null)
            {
                return false;
            }

            return Equals(otherData);
        }

        public virtual bool Equals(ITclEvent other)
        {
            if (other == null)
            {
                return false;
            }

            // The comparison is case-sensitive and ordinal, and the & operator evaluates all three
            // tests.
            return (other.Source == Source)
                & String.Equals(other.Detail, Detail, StringComparison.Ordinal)
                & String.Equals(other.Name, Name, StringComparison.Ordinal);
        }

        public abstract object Clone();
    }
}
