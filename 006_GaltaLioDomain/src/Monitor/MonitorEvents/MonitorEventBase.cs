/*
 * Common base for all monitor events. Its constructor turns the frame's seconds and hundredths
 * into a timestamp, clamps the signal byte, and copies the bit error rate. Subclasses set the log
 * and file flags, read their own body in Deserialize, and describe themselves through
 * GetNameParams. SignalToPercentage converts a signal byte to a percentage for display.
 */
using System;
using System.IO;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    public abstract class MonitorEventBase : ISerializable
    {
        /// <summary>
        /// Epoch for the frame's seconds counter.
        /// </summary>
        public static readonly DateTime BeginDate = new DateTime(2000, 1, 2);
        public static readonly double SignalModifier = 3.125;

        public DateTime DateTime { get; set; }
        public byte Signal { get; set; }
        public byte Ber { get; set; }
        public virtual string ImageColor => "None";
        public virtual string ImageResourceName => "NoneImage";
        public abstract EventNameParams GetNameParams();
        public bool SaveToFile { get; set; }
        public bool ShowOnLog { get; set; }
        public string EventDebugInfo => $"DateTime: {DateTime}, Signal: {Signal}, BER: {Ber}";
        public int SectorNumber { get; set; }
        public int EventIndex { get; set; }

        /// <summary>
        /// Example of the signal clamp: 99 becomes 0, 40 becomes 32 and 20 stays 20.
        /// </summary>
        protected MonitorEventBase(EventFrame eventFrame)
        {
            // Example: Seconds 86400 and Hundreth 50 give one day and 500 ms after BeginDate.
            DateTime = BeginDate.AddSeconds(eventFrame.Seconds).AddMilliseconds(eventFrame.Hundreth * 10);
            //Signal:
            //Signal = 99 - not definite value => 0
            //Signal range 0-31(0x1f) more than 31 => 32
            Signal = eventFrame.Signal == 99 ? (byte)0 : eventFrame.Signal > 32 ? (byte)32 : eventFrame.Signal;
            Ber = eventFrame.Ber;
        }

        public virtual string ToDebugString()
        {
            return EventDebugInfo;
        }

        /// <summary>
        /// Does nothing by default, so subclasses that call base.Deserialize consume no bytes
        /// through it.
        /// </summary>
        public virtual void Deserialize(BinaryReader reader) { }

        public virtual void Serialize(BinaryWriter writer) { }

        /// <summary>
        /// Example: 10 gives 31.25, 32 gives exactly 100, and 40 gives 125, which is capped at 100.
        /// The value 99 returns 0 before any multiplication.
        /// </summary>
        public static double SignalToPercentage(byte signal)
        {
            //Avoid double float calculations
            if (signal == 99)
                return 0;

            var result = signal * SignalModifier;

            return (result > 100) ? 100 : result;
        }
    }
}
