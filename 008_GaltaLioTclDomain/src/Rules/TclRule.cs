/*
 * Rule pairing a list of events with a list of actions under a name. The constructor starts both
 * as empty lists, so a new rule has no null collections.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Tcl.Domain.Events;
using GaltaLio.Utils;

namespace GaltaLio.Tcl.Domain.Rules
{
    public class TclRule : ITclRule, ICloneable, IEquatable<ITclRule>
    {
        public string Name { get; set; }

        public IEnumerable<TclAction> Actions { get; set; }
        public IEnumerable<TclEvent> Events { get; set; }

        public TclRule()
        {
            Actions = new List<TclAction>();
            Events = new List<TclEvent>();
        }

        public override bool Equals(object obj)
        {
            var otherData = obj as ITclRule;
            if (otherData == null)
            {
                return false;
            }

            return Equals(otherData);
        }

        public bool Equals(ITclRule other)
        {
            if (other == null)
            {
                return false;
            }


            // Any ITclRule can match. Names compare ordinally, and each list matches when
            // DifferenceWith of the other's items against these yields nothing.
            return String.Equals(other.Name, Name, StringComparison.Ordinal)
                & !other.Actions.DifferenceWith(this.Actions).Any()
                & !other.Events.DifferenceWith(this.Events).Any();
        }

        /// <summary>
        /// Each action and event is copied through its own Clone into new lists.
        /// </summary>
        public object Clone()
        {
            return new TclRule
            {
                Name = this.Name.StringClone(),
                Actions = this.Actions.Select(e=> e.Clone() as TclAction).ToList(),
                Events = this.Events.Select(e => e.Clone() as TclEvent).ToList()
            };
        }
    }
}
