/*
 * A Param fixed at index 0 that holds a list of child Params. Equality needs the base Param fields
 * to match and DifferenceWith between the two Items lists to yield nothing.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using static GaltaLio.Utils.Functions;

namespace GaltaLio.Domain.MemoryMap.Params
{
    public abstract class GroupParam : Param, IEquatable<GroupParam>
    {
        public List<Param> Items { get; set; }

        public GroupParam() : base(0)
        {
            Items = new List<Param>();
        }

        public override bool Equals(object obj) => Equals(obj as GroupParam);

        /// <summary>
        /// A null other fails in the base comparison before other.Items is read.
        /// </summary>
        public bool Equals(GroupParam other) => base.Equals(other)
            && Items != null
            && Items.DifferenceWith(other.Items).Count() == 0;

        public override int GetHashCode() => base.GetHashCode();
    }
}
