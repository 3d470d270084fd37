/*
 * Five Str16Param parameters at consecutive base arguments 13 to 17. The address, mask and gate
 * parameters set Value to an empty string in their constructors, while the two DNS parameters keep
 * whatever the base leaves.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterEthernetNetworkParametersDns1 : Str16Param
    {
        public TransmitterEthernetNetworkParametersDns1() : base(13)
        {
        }
    }

    public class TransmitterEthernetNetworkParametersDns2 : Str16Param
    {
        public TransmitterEthernetNetworkParametersDns2() : base(14)
        {
        }
    }

    public class TransmitterEthernetNetworkParametersAddress : Str16Param
    {
        public TransmitterEthernetNetworkParametersAddress() : base(15)
        {
            // Assigned after the base constructor has run, so this empty string overrides anything
            // it stored.
            Value = string.Empty;
        }
    }

    public class TransmitterEthernetNetworkParametersMask : Str16Param
    {
        public TransmitterEthernetNetworkParametersMask() : base(16)
        {
            Value = string.Empty;
        }
    }

    public class TransmitterEthernetNetworkParametersGate : Str16Param
    {
        public TransmitterEthernetNetworkParametersGate() : base(17)
        {
            Value = string.Empty;
        }
    }
}
