using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.DataContext;
using GaltaLio.Domain.Profile;
using GaltaLio.Resources;
using GaltaLio.Services;

namespace GaltaLio.Services.ConnectionChannelService
{
    /// <summary>
    /// Picks free indexes for custom connection channel profiles.
    /// </summary>
    public class ConnectionChannelProfileService : IConnectionChannelProfileService
    {
        private readonly IDataContext _context;
        /// <summary>
        /// Not used by GetFirstIndex.
        /// </summary>
        private readonly int DefaultProfilesCount = 1;

        public ConnectionChannelProfileService(IDataContext context)
        {
            _context = context;
        }

        /// <summary>
        /// Returns the lowest index in 0..Count-1 not taken by an existing profile; with a count of
        /// 4 and used indexes 0 and 2 it returns 1. It throws when all are taken or the count is
        /// zero.
        /// </summary>
        public byte GetFirstIndex()
        {
            IEnumerable<int> availableIndexes = Enumerable.Range(0, _context.ObservableDevice.Counts.ConnectionChannelCustomProfiles)
                .Except(_context.ObservableDevice.ConnectionChannelProfiles.Select(e => e.Index));
            if (!availableIndexes.Any())
            {
                throw new MissingFieldException(Resource.MaximumNumberOfProfiles);
            }

            // The cast to byte wraps if the count goes above 256.
            return (byte)availableIndexes.First();
        }
    }
}
