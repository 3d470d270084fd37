/*
 * A four-byte unsigned parameter whose value lives in the base ObjectValue and is converted on
 * each read, so a boxed number of another integer type also works. Derived types use GetMask and
 * SetMask to treat the value as bit flags.
 */
using System;
using System.IO;

namespace GaltaLio.Domain.MemoryMap.Params.ParamTypes
{
    public class DwordParam : Param, IEquatable<DwordParam>
    {
        public uint Value
        {
            get => Convert.ToUInt32(ObjectValue);
            set => ObjectValue = value;
        }

        public DwordParam()
            : base()
        {
        }

        public DwordParam(int index)
            : base(index)
        {
            Type = ParamType.Dword;

            Length = 4;

            Value = 0;
        }

        public override void Deserialize(BinaryReader reader)
        {
            ObjectValue = reader.ReadUInt32();
        }

        public override void Serialize(BinaryWriter writer)
        {
            writer.Write(Value);
        }

        protected bool GetMask(uint mask)
        {
            return (Value & mask) != 0;
        }

        /// <summary>
        /// Sets or clears only the bits in mask. With Value 5, SetMask(4, false) gives 1.
        /// </summary>
        protected void SetMask(uint mask, bool set)
        {
            if (set)
                Value = Value | mask;
            else 
                Value = Value & ~mask;
        }

        public override bool Equals(object obj)
        {
            return Equals(obj as DwordParam);
        }

        public bool Equals(DwordParam other)
        {
            return base.Equals(other) && Value == other.Value;
        }

        /// <summary>
        /// The hash uses only the base. Equal instances still hash alike, because Equals also
        /// requires the bases to be equal.
        /// </summary>
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
