/*
 * A one-byte Param whose Value converts ObjectValue with Convert.ToByte. The index constructor
 * sets Type Byte, Length 1 and Value 0, and serialization moves exactly one byte.
 */
using System;
using System.IO;

using static System.Convert;

namespace GaltaLio.Domain.MemoryMap.Params.ParamTypes
{
    public class ByteParam : Param, IEquatable<ByteParam>
    {
        public byte Value
        {
            get { return ToByte(ObjectValue); }
            set { ObjectValue = value; }
        }

        /// <summary>
        /// Leaves Type, Length and ObjectValue unset; Convert.ToByte turns a null ObjectValue into
        /// 0.
        /// </summary>
        public ByteParam() { }

        public ByteParam(int index) : base(index)
        {
            Type = ParamType.Byte;
            Length = 1;
            Value = 0;
        }

        public override void Deserialize(BinaryReader reader)
        {
            ObjectValue = reader.ReadByte();
        }

        public override void Serialize(BinaryWriter writer)
        {
            writer.Write(Value);
        }

        public override bool Equals(object obj) => Equals(obj as ByteParam);

        public bool Equals(ByteParam other) => base.Equals(other) && Value == other.Value;

        public override int GetHashCode() => base.GetHashCode();
    }
}
