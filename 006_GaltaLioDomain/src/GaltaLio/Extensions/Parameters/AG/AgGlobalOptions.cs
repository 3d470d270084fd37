/*
 * Wraps a 32-bit parameter and exposes bit 7 of its value as a boolean flag, leaving the other
 * bits as they are. A new instance starts at 0, so the flag reads false.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Extensions.Parameters.AG
{
    public class AgGlobalOptions : DwordParam
    {
        #region private consts

        private const uint ConnectPrimaryServerFirstGprsMask = 0b_10000000;

        #endregion private consts

        #region public property

        public bool IsconnectPrimaryServerFirstGprs
        {
            get => (Value & ConnectPrimaryServerFirstGprsMask) != 0;
            // Setting true ORs in 0x80 and setting false ANDs with its complement. For example,
            // 0x05 becomes 0x85, then back to 0x05.
            set => Value = value ? Value | ConnectPrimaryServerFirstGprsMask : Value & ~ConnectPrimaryServerFirstGprsMask;
        }

        #endregion public property

        public AgGlobalOptions() : base((int)ParameterList.AgGlobalOptions)
        {
            Value = 0;
        }
    }
}
