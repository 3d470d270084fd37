/*
 * Four dword parameters at consecutive base arguments 17 to 20. Each is a bare subclass that only
 * fixes that argument and assigns no Value or default, so any initial content comes from
 * DwordParam.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterRs232BaudRate : DwordParam
    {
        public TransmitterRs232BaudRate() : base(17)
        {
        }
    }

    public class TransmitterRs232BufferFlushingAfterTime : DwordParam
    {
        public TransmitterRs232BufferFlushingAfterTime() : base(18)
        {
        }
    }

    public class TransmitterRs232BufferFlushingAfterCharacters : DwordParam
    {
        public TransmitterRs232BufferFlushingAfterCharacters() : base(19)
        {
        }
    }

    public class TransmitterRs232TestPresenceEvery : DwordParam
    {
        public TransmitterRs232TestPresenceEvery() : base(20)
        {
        }
    }
}
