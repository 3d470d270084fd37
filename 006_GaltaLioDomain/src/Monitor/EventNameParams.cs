/*
 * Carries what is needed to name a monitor event: its place in the history (sector and index), its
 * time, class, type, number and payload. Join merges a second part's payload into this one.
 */
using System;

namespace GaltaLio.Domain.Monitor
{
    public class EventNameParams
    {
        public DateTime DateTime { get; private set; }
        public MonitorEventClass Class { get; private set; }
        public byte Type { get; private set; }
        public byte Number { get; private set; }
        public MixedValue Data { get; set; }
        
        public int SectorNumber { get; set; }
        public int EventIndex { get; set; }

        public EventNameParams(int sectorNumber, int eventIndex, DateTime dateTime, MonitorEventClass eventClass, byte type, byte number, MixedValue data = null)
        {
            SectorNumber = sectorNumber;
            EventIndex = eventIndex;
            DateTime = dateTime;
            Class = eventClass;
            Type = type;
            Number = number;
            Data = data;
        }
        
        /// <summary>
        /// Both Data values must be non-null and hold a byte array. Normal appends the other
        /// payload after this one, and Reversed puts it in front. With {1,2} here and {3} joined,
        /// Normal gives {1,2,3} and Reversed gives {3,1,2}. The result is a new binary-string
        /// value; any other direction leaves Data unchanged.
        /// </summary>
        public void Join(EventNameParams joinParams, EventsDirection direction = EventsDirection.Normal)
        {
            var dataInitial = Data.VByteArray;
            var dataJoin = joinParams.Data.VByteArray;

            var dataInitialLength = dataInitial.Length;
            var dataJoinLength = dataJoin.Length;

            switch (direction)
            {
                case EventsDirection.Normal:
                    // Array.Resize copies into a new array, so neither event's existing byte array
                    // is modified.
                    Array.Resize(ref dataInitial, dataInitialLength + dataJoinLength);
                    Array.Copy(dataJoin, 0, dataInitial, dataInitialLength, dataJoinLength);
                    Data = new MixedValue(dataInitial, true);
                    break;
                case EventsDirection.Reversed:
                    Array.Resize(ref dataJoin, dataInitialLength + dataJoinLength);
                    Array.Copy(dataInitial, 0, dataJoin, dataJoinLength, dataInitialLength);
                    Data = new MixedValue(dataJoin, true);
                    break;
            }
        }
    }
}
