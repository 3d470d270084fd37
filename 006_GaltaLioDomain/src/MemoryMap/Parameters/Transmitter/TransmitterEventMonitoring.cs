/*
 * Holds the EventMonitoring pool entry as one flag byte per event. Deserialize reads exactly
 * Length bytes into MonitoringEvents, and Serialize writes each Value back in list order. The
 * nested type exposes single bits of that byte as booleans without changing the other bits.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using System.Collections.Generic;
using System.IO;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterEventMonitoring : DtaParamInPoolData
    {
        public IList<TransmitterEventMonitoringEvent> MonitoringEvents { get; set; }

        public TransmitterEventMonitoring(int length)
            : base((int)TransmitterDtaParams.EventMonitoring, length)
        {
            MonitoringEvents = new List<TransmitterEventMonitoringEvent>();
        }

        public override void Deserialize(BinaryReader reader)
        {
            // Clearing first keeps a second read from appending to the events of the first.
            MonitoringEvents.Clear();

            for (var counter = 0; counter < Length; counter++)
            {
                MonitoringEvents.Add(new TransmitterEventMonitoringEvent { Value = reader.ReadByte() });
            }
        }

        public override void Serialize(BinaryWriter writer)
        {
            foreach (var item in MonitoringEvents)
            {
                writer.Write(item.Value);
            }
        }

        /// <summary>
        /// Wraps one flag byte: bit 0 is cellular network, bit 1 is SMS, bit 2 is Ethernet and bit
        /// 7 is skip initial state. For example, a Value of 0x83 reads as cellular, SMS and
        /// skip-initial set, with Ethernet clear.
        /// </summary>
        public class TransmitterEventMonitoringEvent
        {
            const byte CellularNetworkMask = 0x01;
            const byte SmsMask = 0x02;
            const byte EthernetMask = 0x04;
            const byte SkipInitialStateMask = 0x80;

            public byte Value { get; set; }

            public bool IsEthernet
            {
                get
                {
                    return (Value & EthernetMask) != 0;
                }
                set
                {
                    // Setting ORs the mask in, and clearing ANDs with its complement. The cast
                    // back to byte is needed because the bitwise result is an int.
                    Value = (byte)(value ? Value | EthernetMask : Value & ~EthernetMask);
                }
            }

            public bool IsSms
            {
                get
                {
                    return (Value & SmsMask) != 0;
                }
                set
                {
                    Value = (byte)(value ? Value | SmsMask : Value & ~SmsMask);
                }
            }

            public bool IsCellularNetwork
            {
                get
                {
                    return (Value & CellularNetworkMask) != 0;
                }
                set
                {
                    Value = (byte)(value ? Value | CellularNetworkMask : Value & ~CellularNetworkMask);
                }
            }

            public bool IsSkipInitialState
            {
                get
                {
                    return (Value & SkipInitialStateMask) != 0;
                }
                set
                {
                    Value = (byte)(value ? Value | SkipInitialStateMask : Value & ~SkipInitialStateMask);
                }
            }
        }
    }
}
