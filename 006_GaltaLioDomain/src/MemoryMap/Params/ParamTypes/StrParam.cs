using System;

namespace GaltaLio.Domain.MemoryMap.Params.ParamTypes
{
    /// <summary>
    /// Variable-length string parameter; equality uses only the base comparison, so the text is not
    /// compared.
    /// </summary>
    public class StrParam : Param, ISerializable, IEquatable<StrParam>
    {
        public StrParam()
            : base()
        {
        }

        public StrParam(int index)
            : base(index)
        {
            /* The parameters of this type can have
             * different length and it must be set
             * before serialization
             */
            Length = 0;

            Type = ParamType.Str;
        }

        public override bool Equals(object obj)
        {
            return Equals(obj as StrParam);
        }

        public bool Equals(StrParam other)
        {
            return base.Equals(other);
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
