/*
 * Describes a dta parameter as a 4-byte address, with the pool entry it refers to kept separately
 * in ObjectValue as a DtaParamInPool. Serialize and Deserialize read and write only the address.
 */
using System;
using System.IO;

namespace GaltaLio.Domain.MemoryMap.Params.ParamTypes
{
    public class DtaParam : Param, IEquatable<DtaParam>
    {
        public int Address { get; set; }

        public DtaParamInPool GetValue()
        {
            return (DtaParamInPool) ObjectValue;
        }

        public void SetValue(DtaParamInPool value)
        {
            ObjectValue = value;
        }

        public DtaParam()
            : base()
        {
            SetValue(new DtaParamInPool());
        }

        public DtaParam(int index)
            : base(index)
        {
            Type = ParamType.Dta;

            Length = 4;

            SetValue(new DtaParamInPool());
        }

        public override void Deserialize(BinaryReader reader)
        {
            Address = reader.ReadInt32();
        }

        public override void Serialize(BinaryWriter writer)
        {
            writer.Write(Address);
        }

        public override bool Equals(object obj)
        {
            return Equals(obj as DtaParam);
        }

        /// <summary>
        /// Equal only when the bases match and the pool values are equal. A null ObjectValue on
        /// this instance makes the result false.
        /// </summary>
        public bool Equals(DtaParam other)
        {
            return base.Equals(other) && 
                ObjectValue != null && ObjectValue.Equals(other.ObjectValue);
        }

        /// <summary>
        /// Hashing only the base keeps the hashes of equal objects equal.
        /// </summary>
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
