/*
 * Answers remote-controller slot questions about the observed device in the data context, using
 * Counts.RemoteControllers as the number of slots and existing controller ids as the occupied
 * ones.
 */
using System.Linq;

namespace GaltaLio.Services
{
    using GaltaLio.DataContext;
    using GaltaLio.Resources;
    using System;
    using System.Collections.Generic;

    public class RemoteControllerService : IRemoteControllerService
    {
        private readonly IDataContext _context;

        public RemoteControllerService(IDataContext context)
        {
            _context = context;
        }

        /// <summary>
        /// Returns the lowest free slot, for example 1 with 3 slots and ids 0 and 2. It throws with
        /// the resource message when every slot is taken.
        /// </summary>
        public uint GetFirstIndex()
        {
            var avialableIndexes = GetAvialableIndexes();
            if(avialableIndexes.Any())
            {
                return (uint)avialableIndexes.First();
            }

            throw new MissingFieldException(Resource.AllRemoteControllersAreOccupied);
        }

        public bool CanAddRemoteController()
        {
            return GetAvialableIndexes().Any();
        }

        public int GetMaxCountRemotes()
        {
            return _context.ObservableDevice.Counts.RemoteControllers;
        }

        public int GetCurrentCountRemotes()
        {
            // A null controller list counts as zero.
            return _context.ObservableDevice.RemoteControllers?.Count ?? 0;
        }

        /// <summary>
        /// Slots are 0 up to Counts.RemoteControllers, minus the ids already present. The sequence
        /// is recomputed each time it is enumerated.
        /// </summary>
        private IEnumerable<int> GetAvialableIndexes()
        {
            return Enumerable.Range(0, _context.ObservableDevice.Counts.RemoteControllers)
                .Except(_context.ObservableDevice.RemoteControllers.Select(e => (int)e.Id));
        }
    }
}
