/*
 * A byte parameter built with number 3 that presents its byte as a FlowControlType. The getter
 * casts without checking, so bytes above 3 yield unnamed enum values.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using System.ComponentModel;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterRs232FlowControl : ByteParam
    {
        public FlowControlType FlowControl
        {
            get => (FlowControlType)Value;
            set => Value = (byte)value;
        }

        public TransmitterRs232FlowControl() : base(3)
        {
        }

        /// <summary>
        /// The numbers 0 to 3 are the stored byte codes; the Description attributes carry display
        /// text.
        /// </summary>
        public enum FlowControlType
        {
            [Description("None")]
            None = 0,
            [Description("Rts")]
            Rts = 1,
            [Description("Cts")]
            Cts = 2,
            [Description("RtsCts")]
            RtsCts = 3,
        }
    }
}
