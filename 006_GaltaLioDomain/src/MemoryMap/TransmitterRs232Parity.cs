/*
 * A byte parameter built with number 2 that presents its byte as a ParityType through unchecked
 * casts.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using System.ComponentModel;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterRs232Parity : ByteParam
    {
        public ParityType Parity
        {
            get => (ParityType)Value;
            set => Value = (byte)value;
        }

        public TransmitterRs232Parity() : base(2)
        {
        }

        /// <summary>
        /// The codes 0 to 4 are the stored byte values; bytes above 4 cast to unnamed members.
        /// </summary>
        public enum ParityType
        {
            [Description("None")]
            None = 0,
            [Description("Even")]
            Even = 1,
            [Description("Odd")]
            Odd = 2,
            [Description("Mark")]
            Mark = 3,
            [Description("Space")]
            Space = 4,
        }
    }
}
