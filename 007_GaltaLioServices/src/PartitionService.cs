/*
 * Answers partition questions about the observed device in the data context: the lowest unused
 * partition id, and the first partition that no wireless keypad is assigned to.
 */
using System.Linq;

namespace GaltaLio.Services
{
    using GaltaLio.DataContext;
    using GaltaLio.Domain.Inputs;
    using GaltaLio.Domain.Partitions;
    using GaltaLio.Resources;
    using System;

    public class PartitionService : IPartitionService
    {
        private readonly IDataContext _context;

        public PartitionService(IDataContext context)
        {
            _context = context;
        }

        /// <summary>
        /// Returns the lowest value in 0 up to Counts.Partitions that no existing partition uses as
        /// its id. With a count of 4 and ids 0, 1 and 3 the result is 2. When none is free it
        /// throws with the resource message.
        /// </summary>
        public short GetFirstIndex()
        {
            var avialableIndexes = Enumerable.Range(0, _context.ObservableDevice.Counts.Partitions)
                .Except(_context.ObservableDevice.Partitions.Select(e => (int)e.Id));
            if (avialableIndexes.Any())
            {
                return (short)avialableIndexes.First();
            }

            throw new MissingFieldException(Resource.AllPartitionsAreOccupied);
        }

        /// <summary>
        /// With no keypads this returns the first partition, or null if there is none. Otherwise it
        /// returns the first partition whose id is a key in no keypad's Partitions, and null when
        /// keypads cover them all.
        /// </summary>
        public IPartition GetFirstEmptyPartition()
        {
            var keypads = _context.ObservableDevice.WirelessInputs.Where(e => e is IWirelessKeypad);
            if (keypads == null || !keypads.Any())
            {
                return _context.ObservableDevice.Partitions.FirstOrDefault();
            }

            return _context.ObservableDevice.Partitions.FirstOrDefault(e => keypads.Count(k => k.Partitions.ContainsKey(e.Id)) == 0);
        }
    }
}
