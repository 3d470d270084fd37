/*
 * Adds exit and alarm times, entry and exit sound signalling, and optional auto-arm and
 * auto-disarm times to a partition.
 */
using System;

namespace GaltaLio.Domain.Partitions
{
    public interface ICpxPartition:IPartition
    {
        short TimeForExit { get; set; }
        short AlarmTime { get; set; }
        bool IsSoundSignallingOfTimeForEntry { get; set; }
        bool IsSoundSignallingOfTimeForExit { get; set; }
        bool IsAutoArmingTime { get; set; }
        TimeSpan AutoArmingTime { get; set; }
        bool IsAutoDisarmingTime { get; set; }
        TimeSpan AutoDisarmingTime { get; set; }

        /// <summary>
        /// Redeclares IPartition.IsDefault with the same signature, so one public property in an
        /// implementing class serves both interfaces.
        /// </summary>
        bool IsDefault { get; set; }
    }
}
