/*
 * Transmitter-side partition with a zero-based `Id`, an optional name, entry and exit times, a
 * default flag and an arming input number. It shows a blank name as a numbered default from the
 * shared resource template.
 */
using System;
using GaltaLio.Resources;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Partitions
{
    public class TransmitterPartition : ITransmitterPartition
    {
        public short Id { get; set; }

        /// <summary>
        /// One-based number for display. `Id` 0 is shown as 1.
        /// </summary>
        public short Number => (short)(Id + 1);

        public string Name { get; set; }

        /// <summary>
        /// A name that is null, empty or whitespace falls back to `GetDefaultName`. For `Id` 4 that
        /// default is formatted with "5".
        /// </summary>
        public string DisplayName => !string.IsNullOrEmpty(Name?.Trim()) ? Name : GetDefaultName(Id);

        public string DisplayNameFull => $"{Number}. {DisplayName}";

        public short TimeForExit { get; set; }

        public short TimeForEntry { get; set; }

        public bool IsDefault { get; set; }

        public int ArmingInputNumber { get; set; }

        public static string GetDefaultName(short id)
        {
            return string.Format(Resource.PartitionDefaultNameTemplate, (id + 1).ToString());
        }

        /// <summary>
        /// The copy carries `Id`, `Name`, `TimeForExit` and `TimeForEntry`. `IsDefault` and
        /// `ArmingInputNumber` start at their defaults, false and 0.
        /// </summary>
        public object Clone()
        {
            ITransmitterPartition item = this;
            return new TransmitterPartition
            {
                Id = item.Id,
                Name = item.Name.StringClone(),
                TimeForExit = item.TimeForExit,
                TimeForEntry = item.TimeForEntry
            };
        }
    }
}
