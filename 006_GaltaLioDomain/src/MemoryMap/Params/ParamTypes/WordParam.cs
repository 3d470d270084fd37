/*
 * A two-byte unsigned parameter stored in the base ObjectValue and converted to ushort on each
 * read. It serializes as exactly two bytes through the supplied writer.
 */
using System;
using System.IO;

namespace GaltaLio.Domain.MemoryMap.Params.ParamTypes
{
    public class WordParam : Param, ISerializable, IEquatable<WordParam>
    {
        public ushort Value
        {
            // Convert.ToUInt16 accepts other boxed integer types, but it throws for values outside
            // 0 to 65535.
            get => Convert.ToUInt16(ObjectValue);
            set => ObjectValue = value;
        }

        public WordParam()
            : base()
        {
        }

        public WordParam(int index)
            : base(index)
        {
            Type = ParamType.Word;

            Length = 2;

            Value = 0;
        }

        public override void Deserialize(BinaryReader reader)
        {
            ObjectValue = reader.ReadUInt16();
        }

        public override void Serialize(BinaryWriter writer)
        {
            writer.Write(Value);
        }

        public override bool Equals(object obj)
        {
            return Equals(obj as WordParam);
        }

        /// <summary>
        /// Equal only when the base parts match and both hold the same word value.
        /// </summary>
        public bool Equals(WordParam other)
        {
            return base.Equals(other) && Value == other.Value;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
