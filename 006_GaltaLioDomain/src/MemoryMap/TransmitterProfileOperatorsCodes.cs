/*
 * Numbered Str32Param whose Index is looked up in memory block 14 to 16, and whose Value holds two
 * colon-separated fields exposed as Mcc and Mnc. Each accessor splits Value on ':' afresh, so the
 * two properties share no state beyond Value itself, which must not be null.
 */
using System;
using System.Linq;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterProfileOperatorsCodes : Str32Param, IBlockedIndexesParam
    {
        private readonly char separator = ':';

        public TransmitterProfileOperatorsCodes(int number) : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
        }

        public string Mcc
        {
            // A Value without a separator yields the whole string, so "260" gives Mcc "260", and
            // "" gives "".
            get => Value.Split(separator)[0];
            set
            {
                var values = Value.Split(separator);
                values[0] = value;
                var newValue = string.Join(separator.ToString(), values);
                Value = newValue;
            }
        }

        public string Mnc
        {
            get
            {
                var values = Value.Split(separator);
                // "260" splits into one part, so Mnc reads as empty.
                if (values.Length <= 1) return string.Empty;
                return values[1];
            }
            set
            {
                var values = Value.Split(separator);
                // Pads a missing second field, so "260" with Mnc "03" becomes "260:03"; fields
                // past the second are kept by Join.
                if (values.Length < 2) values = new string[] { values[0], string.Empty };
                values[1] = value;
                var newValue = string.Join(separator.ToString(), values);
                Value = newValue;
            }
        }

        public MemoryBlock[] MemoryBlocks => new[]
        {
            new MemoryBlock {StartIndex = 14, EndIndex = 16}
        };
    }
}
