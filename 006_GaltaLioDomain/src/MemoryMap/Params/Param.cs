/*
 * Base for memory-map parameters, holding Index, Type, byte Length, Group and an untyped
 * ObjectValue that subclasses expose and serialize. Serialize and Deserialize do nothing unless
 * overridden. Equality compares Index, Type, Length and Group but not ObjectValue.
 */
using System;
using System.IO;

namespace GaltaLio.Domain.MemoryMap.Params
{
    public abstract class Param : ISerializable
    {
        public int Index { get; set; }
        public ParamType Type { get; set; }
        public int Length { get; set; }
        public object ObjectValue { get; set; }
        public virtual ParamGroup Group { get; set; }

        /// <summary>
        /// Placeholder index for parameters spread over memory blocks; their constructors set the
        /// real Index from the block table.
        /// </summary>
        protected const int HackedIndex = -1;

        protected Param() { }

        protected Param(int index)
        {
            Index = index;
        }

        public virtual void Deserialize(BinaryReader reader)
        {
        }

        public virtual void Serialize(BinaryWriter writer)
        {
        }

        public static Param GetEmpty(ParamType type, int index)
        {
            // Builds the class name from the ParamType name plus "Param", so Byte resolves to
            // ParamTypes.ByteParam, which is built with index. If no such class exists,
            // Type.GetType returns null and CreateInstance throws.
            return (Param)Activator.CreateInstance(System.Type.GetType($"GaltaLio.Domain.MemoryMap.Params.ParamTypes.{type.ToString()}Param"), index);
        }

        public override bool Equals(object obj) => Equals(obj as Param);

        public bool Equals(Param param) => param != null
            && Index == param.Index
            && Type == param.Type
            && Length == param.Length
            && Group == param.Group;

        public override int GetHashCode() => base.GetHashCode();

        public override string ToString() => $"{GetType().Name} [{Type}]: {Index}|{ObjectValue}";

        public string ToDebugString() => $"{GetType().Name} [{Type}]: {Index}|{ObjectValue}";
    }
}
