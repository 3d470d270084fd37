/*
 * Named list of actions that is compared and copied like a rule without events. The constructor
 * starts Actions as an empty list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Utils;

namespace GaltaLio.Tcl.Domain.Scenes
{
    public class TclScene : ITclScene, ICloneable, IEquatable<ITclScene>
    {
        public IEnumerable<TclAction> Actions { get; set; }

        public string Name { get; set; }

        public TclScene()
        {
            Actions = new List<TclAction>();
        }

        public override bool Equals(object obj)
        {
            var otherData = obj as ITclScene;
            if (otherData == null)
            {
                return false;
            }

            return Equals(otherData);
        }

        public bool Equals(ITclScene other)
        {
            if (other == null)
            {
                return false;
            }


            // Names compare ordinally and case-sensitively. The actions match when DifferenceWith
            // of the other's actions against these yields nothing.
            return String.Equals(other.Name, Name, StringComparison.Ordinal)
                & !other.Actions.DifferenceWith(Actions).Any();
        }

        /// <summary>
        /// Actions are copied one by one through their own Clone into a new list.
        /// </summary>
        public object Clone()
        {
            return new TclScene
            {
                Name = this.Name.StringClone(),
                Actions = this.Actions.Select(e => e.Clone() as TclAction).ToList()
            };
        }
    }
}
