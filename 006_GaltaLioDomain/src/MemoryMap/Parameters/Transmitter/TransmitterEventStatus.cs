/*
 * Stores the EventStatus pool entry as a list of 16-bit message numbers. They are read as Length /
 * 2 values and written back in list order.
 */
using System.Collections.Generic;
using System.IO;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterEventStatus : DtaParamInPoolData
    {
        public IList<short> MessageNumbers { get; set; }

        public TransmitterEventStatus(int length)
            : base((int) TransmitterDtaParams.EventStatus, length)
        {
            MessageNumbers = new List<short>();
        }

        public override void Deserialize(BinaryReader reader)
        {
            MessageNumbers.Clear();

            // An odd Length leaves the last byte unread, and the byte order is whatever the passed
            // reader uses.
            var numOfNumbers = Length / 2;
            for (var i = 0; i < numOfNumbers; i++)
            {
                MessageNumbers.Add(reader.ReadInt16());
            }
        }

        public override void Serialize(BinaryWriter writer)
        {
            foreach (var item in MessageNumbers)
            {
                writer.Write(item);
            }
        }
    }
}
