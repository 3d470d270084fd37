/*
 * Creates CPX and transmitter partitions with starting settings from an id, or copies existing
 * ones given through their interfaces.
 */
using GaltaLio.Domain.Partitions;
using GaltaLio.Utils;

namespace GaltaLio.Factories
{
    public static class PartitionFactory
    {
        /// <summary>
        /// A new CPX partition has entry and exit sound signalling both on, TimeForExit 60 and
        /// AlarmTime 30. IsDefault keeps the type's default.
        /// </summary>
        public static CpxPartition GetPartition(short id)
        {
            return new CpxPartition
            {
                Id = id,
                Name = "",
                IsSoundSignallingOfTimeForEntry = true,
                IsSoundSignallingOfTimeForExit = true,
                TimeForExit = 60,
                AlarmTime = 30
            };
        }

        public static CpxPartition GetPartition(ICpxPartition partition)
        {
            return new CpxPartition
            {
                Id = partition.Id,
                AlarmTime = partition.AlarmTime,
                IsDefault = partition.IsDefault,
                IsSoundSignallingOfTimeForEntry = partition.IsSoundSignallingOfTimeForEntry,
                IsSoundSignallingOfTimeForExit = partition.IsSoundSignallingOfTimeForExit,
                Name = partition.Name.StringClone(false),
                TimeForExit = partition.TimeForExit
            };
        }

        /// <summary>
        /// A new transmitter partition starts with 30 for both exit and entry time.
        /// </summary>
        public static TransmitterPartition GetTransmitterPartition(short id)
        {
            return new TransmitterPartition
            {
                Id = id,
                Name = "",
                TimeForExit = 30,
                TimeForEntry = 30
            };
        }
        
        /// <summary>
        /// Makes a copy whose ArmingInputNumber is -1, by passing -1 to the two-argument overload.
        /// </summary>
        public static TransmitterPartition GetTransmitterPartition(ITransmitterPartition partition)
        {
            return GetTransmitterPartition(partition, -1);
        }

        /// <summary>
        /// The arming input number is never read from the source partition. The caller supplies it,
        /// so the copy's ArmingInputNumber is exactly armingInputId.
        /// </summary>
        public static TransmitterPartition GetTransmitterPartition(ITransmitterPartition partition, int armingInputId)
        {
            return new TransmitterPartition
            {
                Id = partition.Id,
                Name = partition.Name.StringClone(false),
                TimeForExit = partition.TimeForExit,
                TimeForEntry = partition.TimeForEntry,
                ArmingInputNumber = armingInputId
            };
        }
    }
}
