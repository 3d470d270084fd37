/*
 * Partition of the alarm panel. It stores a zero-based `Id`, an optional name, entry and exit
 * timing, sound options and auto-arm and auto-disarm schedules. It derives display text from these
 * values: a blank name falls back to a numbered default taken from a resource template, and
 * `Clone` copies every setting.
 */
using System;
using GaltaLio.Resources;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Partitions
{
    public class CpxPartition : ICpxPartition
    {
        public short Id { get; set; }

        /// <summary>
        /// The displayed number is one-based. `Id` 0 is shown as 1.
        /// </summary>
        public short Number => (short)(Id + 1);

        public string Name { get; set; }

        /// <summary>
        /// A name that is null, empty or only spaces counts as unset. For example, `Id` 2 with
        /// `Name` "  " gives `GetDefaultName(2)`, which formats the template with "3".
        /// </summary>
        public string DisplayName => !string.IsNullOrEmpty(Name?.Trim()) ? Name : GetDefaultName(Id);

        /// <summary>
        /// Prefixes the display name with the one-based number. `Id` 2 named Hall gives "3. Hall".
        /// </summary>
        public string DisplayNameFull => $"{Number}. {DisplayName}";

        public bool IsDefault { get; set; }

        public short TimeForExit { get; set; }

        public short AlarmTime { get; set; }

        public bool IsSoundSignallingOfTimeForEntry { get; set; }

        public bool IsSoundSignallingOfTimeForExit { get; set; }

        public bool IsAutoArmingTime { get; set; }

        public TimeSpan AutoArmingTime { get; set; }

        public bool IsAutoDisarmingTime { get; set; }

        public TimeSpan AutoDisarmingTime { get; set; }

        /// <summary>
        /// Adds one to `id` so the default name matches `Number`. It is static so callers can build
        /// a default name without an instance.
        /// </summary>
        public static string GetDefaultName(short id)
        {
            return string.Format(Resource.PartitionDefaultNameTemplate, (id + 1).ToString());
        }

        public object Clone()
        {
            ICpxPartition item = this;
            return new CpxPartition
            {
                Id = item.Id,
                AlarmTime = item.AlarmTime,
                IsDefault = item.IsDefault,
                IsSoundSignallingOfTimeForEntry = item.IsSoundSignallingOfTimeForEntry,
                IsSoundSignallingOfTimeForExit = item.IsSoundSignallingOfTimeForExit,
                Name = item.Name.StringClone(),
                TimeForExit = item.TimeForExit,
                IsAutoArmingTime = IsAutoArmingTime,
                AutoArmingTime = item.AutoArmingTime,
                IsAutoDisarmingTime = IsAutoDisarmingTime,
                AutoDisarmingTime = item.AutoDisarmingTime
            };
        }
    }
}
