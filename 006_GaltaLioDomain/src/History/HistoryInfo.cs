/*
 * Holds address bounds for the log area and the log-events area, plus a sector count. The values
 * are set only through the constructors.
 */
namespace GaltaLio.Domain.History
{
    public class HistoryInfo
    {
        public uint LogAddressStart { get; private set; }
        public uint LogAddressEnd { get; private set; }
        public uint LogEventsAddressStart { get; private set; }
        public uint LogEventsAddressEnd { get; private set; }
        public int SectorsCount { get; private set; }

        public HistoryInfo(uint logAddressStart, uint logAddressEnd, uint logEventsAddressStart,
            uint logEventsAddressEnd, int sectorsCount)
        {
            LogAddressStart = logAddressStart;
            LogAddressEnd = logAddressEnd;
            LogEventsAddressStart = logEventsAddressStart;
            LogEventsAddressEnd = logEventsAddressEnd;
            SectorsCount = sectorsCount;
        }

        /// <summary>
        /// Takes only the sector count and sets all four addresses to 0.
        /// </summary>
        public HistoryInfo(int sectorsCount) : this(0, 0, 0, 0, sectorsCount)
        {
        }
    }
}
