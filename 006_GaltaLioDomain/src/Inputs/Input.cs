/*
 * Abstract base for configurable inputs: it holds the properties every input carries, leaves Clone
 * to each subclass, and defines value equality over those properties. Partition membership is
 * compared only by the keys marked true, so an absent entry and a false entry count the same.
 * SnapLSections plays no part in equality.
 */
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Utils;
using System;
using System.Collections.Generic;
using System.Linq;

namespace GaltaLio.Domain.Inputs
{
    public abstract class Input : ICpxInput
    {
        #region Constructors

        public Input()
        {
            SnapLSections = new List<SectionValue>();
        }

        #endregion

        public abstract object Clone();

        /// <summary>
        /// The type test is only against Input, so instances of two different subclasses can be
        /// equal when their values match.
        /// </summary>
        public override bool Equals(object obj)
        {
            var second = obj as Input;

            if (second == null)
                return false;

            // Keeps only the partitions flagged true and sorts them by key, so insertion order
            // can't change the result. For example, {3:true, 1:true, 2:false} becomes [1, 3], and
            // null becomes an empty list.
            var sourcePartitions = (this.Partitions ?? new Dictionary<short, bool>())
                                       .Where(e => e.Value)
                                       .OrderBy(kv => kv.Key)
                                       .ToList();

            var secondPartitions = (second.Partitions ?? new Dictionary<short, bool>())
                                       .Where(e => e.Value)
                                       .OrderBy(kv => kv.Key)
                                       .ToList();

            // Once the counts match, the loop can index both sorted lists in step; a count
            // mismatch ends the comparison early.
            if (sourcePartitions.Count() != secondPartitions.Count())
                return false;

            for (int i = 0; i < sourcePartitions.Count(); i++)
            {
                if (sourcePartitions[i].Key != secondPartitions[i].Key)
                    return false;
            }

            // Name is compared with string ==, which matches by content and treats two nulls as
            // equal.
            if (this.Id != second.Id ||
                this.Name != second.Name ||
                this.Mode != second.Mode ||
                this.ResponseType != second.ResponseType ||
                this.IsInterlocking != second.IsInterlocking ||
                this.InterlockingDisruptions != second.InterlockingDisruptions ||
                this.Sensitivity != second.Sensitivity ||
                this.IsInterlockingPermanent != second.IsInterlockingPermanent ||
                this.IsInterlockingAfterTimeForExit != second.IsInterlockingAfterTimeForExit ||
                this.Delay != second.Delay ||
                this.IsAlarmAfterTimeForExit != second.IsAlarmAfterTimeForExit ||
                this.IsIgnoreDuringArming != second.IsIgnoreDuringArming||
                this.IsChime != second.IsChime)
                return false;

            return true;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        #region IInput

        public short Id { get; set; }

        public string Name { get; set; }

        public InputMode Mode { get; set; }

        public InputResponseType ResponseType { get; set; }

        public bool IsInterlocking { get; set; }

        public byte InterlockingDisruptions { get; set; }

        public uint Sensitivity { get; set; }

        public bool IsInterlockingPermanent { get; set; }

        public bool IsInterlockingAfterTimeForExit { get; set; }

        public uint Delay { get; set; }

        public bool IsAlarmAfterTimeForExit { get; set; }

        public bool IsIgnoreDuringArming { get; set; }
       
        public bool IsChime { get; set; }


        /// <summary>
        /// Maps a partition id to a flag. A null dictionary is allowed, and Equals treats it like
        /// an empty one.
        /// </summary>
        public IDictionary<short, bool> Partitions { get; set; }

        public ICollection<SectionValue> SnapLSections { get; set; } = new List<SectionValue>();
       
        #endregion
    }
}
