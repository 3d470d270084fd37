using System;

namespace GaltaLio.Domain.MemoryMap.Params
{
    /// <summary>
    /// Memory map value types. Values are implicit, so keep the order.
    /// </summary>
    public enum ParamType
    {
        Byte,
        Word,
        Dword,
        
        /// <summary>
        /// Str64 below has only a line comment, not a summary.
        /// </summary>
        Str8,
        
        /// <summary>
        /// 16Bytes
        /// </summary>
        Str16,
        
        /// <summary>
        /// 32Bytes
        /// </summary>
        Str32,
        
        //64Bytes
        Str64,

        /// <summary>
        /// 128Bytes
        /// </summary>
        Str128,

        /// <summary>
        /// 256Bytes
        /// </summary>
        Str256,

        /// <summary>
        /// 256Bytes
        /// </summary>
        Dta,

        /// <summary>
        /// Has no fixed size given.
        /// </summary>
        Str
    }
}
