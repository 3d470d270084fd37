/*
 * Five Str16Param parameters at base arguments 0, 1, 2, 5 and 6; only the primary server phone
 * number starts with Value set to an empty string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterCellularNetworkNetworkParametersDns1 : Str16Param
    {
        public TransmitterCellularNetworkNetworkParametersDns1() : base(0)
        {
        }
    }

    public class TransmitterCellularNetworkNetworkParametersDns2 : Str16Param
    {
        public TransmitterCellularNetworkNetworkParametersDns2() : base(1)
        {
        }
    }

    public class TransmitterPrimaryServerPhoneNumber : Str16Param
    {
        public TransmitterPrimaryServerPhoneNumber() : base(2)
        {
            Value = string.Empty;
        }
    }

    /// <summary>
    /// FirstDtmfPhoneNumber and SecondDtmfPhoneNumber lack the Transmitter prefix used elsewhere,
    /// but are built the same way, at 5 and 6.
    /// </summary>
    public class FirstDtmfPhoneNumber : Str16Param
    {
        public FirstDtmfPhoneNumber() : base(5)
        {
        }
    }

    public class SecondDtmfPhoneNumber : Str16Param
    {
        public SecondDtmfPhoneNumber() : base(6)
        {
        }
    }
}
