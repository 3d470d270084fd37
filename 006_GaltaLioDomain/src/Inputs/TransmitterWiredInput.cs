/*
 * Input type kept outside the Input base class: it implements ITransmitterWiredInput directly,
 * with its own interlocking counters and an IsLocked flag. Equals first compares the partition
 * keys flagged true and then each scalar property. Clone gives a copy that owns a separate
 * Partitions dictionary.
 */
using GaltaLio.Utils;
using System;
using System.Collections.Generic;
using System.Linq;

namespace GaltaLio.Domain.Inputs
{
    public class TransmitterWiredInput : ITransmitterWiredInput
    {
        #region IInput

        public short Id { get; set; }

        public string Name { get; set; }

        public InputMode Mode { get; set; }

        public InputResponseType ResponseType { get; set; }

        public IDictionary<short, bool> Partitions { get; set; }

        #endregion

        #region ITransmitterWiredInput

        public uint Sensitivity { get; set; }

        public bool IsInterlocking { get; set; }

        public uint InterlockingViolations { get; set; }

        public uint InterlockingDuration { get; set; }

        public bool IsLocked { get; set; }

        #endregion

        /// <summary>
        /// Accepts only a TransmitterWiredInput or a subclass; null or any other type returns
        /// false.
        /// </summary>
        public override bool Equals(object obj)
        {
            var second = obj as TransmitterWiredInput;

            if (second == null)
                return false;

            // Filters to the partitions flagged true but, unlike Input.Equals, does not sort them.
            // Keys are therefore matched position by position in each dictionary's enumeration
            // order, so {1:true, 2:true} and {2:true, 1:true} agree only if both enumerate the
            // same way.
            var sourcePartitions = (this.Partitions ?? new Dictionary<short, bool>())
                    .Where(e => e.Value).ToList();

            var secondPartitions = (second.Partitions ?? new Dictionary<short, bool>())
                    .Where(e => e.Value).ToList();

            if (sourcePartitions.Count() != secondPartitions.Count())
                return false;

            for (int i = 0; i < sourcePartitions.Count(); i++)
            {
                if (sourcePartitions.ElementAt(i).Key != secondPartitions.ElementAt(i).Key)
                    return false;
            }

            // Name uses string ==, a content match in which two nulls count as equal; Partitions
            // was handled above.
            if (this.Id != second.Id ||
                this.Name != second.Name ||
                this.Sensitivity != second.Sensitivity ||
                this.IsInterlocking != second.IsInterlocking ||
                this.InterlockingViolations != second.InterlockingViolations ||
                this.InterlockingDuration != second.InterlockingDuration ||
                this.IsLocked != second.IsLocked ||
                this.ResponseType != second.ResponseType ||
                this.Mode != second.Mode)
                return false;

            return true;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        /// <summary>
        /// The clone copies Id, Mode, ResponseType, IsLocked, Name, Partitions,
        /// Sensitivity, IsInterlocking, InterlockingViolations and InterlockingDuration.
        /// </summary>
        public object Clone()
        {
            var source = (ITransmitterWiredInput) this;

            // Only Partitions needs a new object. The copy gets a fresh dictionary with the same
            // entries, or null when the source has none, so changing one input's partitions leaves
            // the other as it was.
            return new TransmitterWiredInput()
            {
                Id = source.Id,
                Mode = source.Mode,
                ResponseType = source.ResponseType,
                IsLocked = source.IsLocked,
                Sensitivity = source.Sensitivity,
                IsInterlocking = source.IsInterlocking,
                InterlockingViolations = source.InterlockingViolations,
                InterlockingDuration = source.InterlockingDuration,
                Name = source.Name.StringClone(), //свойства - типа значения, клонировать не нужно
                Partitions = source.Partitions == null ? null : new Dictionary<short, bool>(source.Partitions),
            };
        }
    }
}
