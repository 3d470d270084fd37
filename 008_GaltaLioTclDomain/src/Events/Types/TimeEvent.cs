/*
 * Time-of-day event carrying a time and a set of weekdays. Its Name falls back to MINUTE_TICK when
 * it was never set, and its Detail is left out of JSON. Equality and copying cover name, detail,
 * time and weekdays but not Text.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Tcl.Domain.Events.JsonConverters;
using GaltaLio.Utils;
using Newtonsoft.Json;

namespace GaltaLio.Tcl.Domain.Events.Types
{

    public class TimeEvent : TclEvent, ITclTimeEvent
    {
        public override TclEventSource Source => TclEventSource.TIME;

        /// <summary>
        /// A null stored name reads as MINUTE_TICK, so an unset name equals a name set to that
        /// text.
        /// </summary>
        public override string Name { get => base.Name ?? "MINUTE_TICK"; set => base.Name = value; }

        public ICollection<TclDayOfWeek> DaysOfWeek { get; set; }
        public DateTime Time { get; set; }

        [JsonIgnore]
        public override string Detail { get; set; }

        public override bool Equals(object obj)
        {
            var otherData = obj as TimeEvent;
            if (otherData == null)
            {
                return false;
            }

            return Equals(otherData);
        }

        public bool Equals(TimeEvent other)
        {
            if (other == null)
            {
                return false;
            }


            // DateTime.Equals compares ticks only, so Kind is ignored. The days match when
            // DifferenceWith of the other's days against these yields nothing.
            return String.Equals(other.Name, Name, StringComparison.Ordinal) 
                & String.Equals(other.Detail, Detail, StringComparison.Ordinal) 
                & other.Time.Equals(Time)
                & !other.DaysOfWeek.DifferenceWith(DaysOfWeek).Any();
        }

        public override object Clone()
        {
            // A new list is made so the copy's days can change without touching the original, and
            // Text is not carried over.
            return new TimeEvent
            {
                DaysOfWeek = new List<TclDayOfWeek>(this.DaysOfWeek),
                Name = this.Name.StringClone(),
                Detail = this.Detail.StringClone(),
                Time = this.Time
            };
        }
    }
}
