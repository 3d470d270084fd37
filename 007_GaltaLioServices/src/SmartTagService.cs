/*
 * Tracks free smart tag slots on the observed device. Slots run from 0 up to the device's
 * SmartTags count, minus the Ids of tags already present. The lowest free slot is handed out
 * first, and a MissingFieldException is thrown when none remains.
 */
using GaltaLio.DataContext;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Resources;
using System.Linq;

namespace GaltaLio.Services
{
    public class SmartTagService : ISmartTagService
    {
        private readonly IDataContext _context;

        public SmartTagService(
            IDataContext context)
        {
            _context = context;
        }

        public uint GetFirstIndex()
        {
            var avialableIndexes = GetAvialableIndexes();

            return avialableIndexes.Any()
                ? (uint)avialableIndexes.First()
                : throw new System.MissingFieldException(Resource.AllSmartTagsAreOccupied);
        }

        public bool CanAddSmartTag()
        {
            return GetAvialableIndexes().Any();
        }

        public int GetMaxCountSmartTags()
        {
            return _context.ObservableDevice.Counts.SmartTags;
        }

        public int GetCurrentCountSmartTags()
        {
            return _context.ObservableDevice.SmartTags?.Count ?? 0;
        }

        /// <summary>
        /// Except keeps the range order, so with a count of 4 and existing Ids 0 and 2, this yields
        /// 1 and 3, and GetFirstIndex returns 1.
        /// </summary>
        private System.Collections.Generic.IEnumerable<int> GetAvialableIndexes()
        {
            return Enumerable
                .Range(0, _context.ObservableDevice.Counts.SmartTags)
                .Except(_context.ObservableDevice.SmartTags.Select(e => (int)e.Id));
        }
    }
}
