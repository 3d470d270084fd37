/*
 * Wraps a line number that starts at 1 and names it by a letter and a position within blocks of
 * eight: A1 to A8, then B1 and onward. Index is the only real state. The letter and position are
 * derived from it, and equality, ordering and the int conversions all follow it. Most IConvertible
 * methods convert Index through Convert.
 */
namespace GaltaLio.Models
{
    using System;

    public struct NamedLine : IConvertible, IComparable<NamedLine>, IComparable<int>, IEquatable<NamedLine>, IEquatable<int>
    {
        public int Index { get; }

        public int NamedIndex { get; }

        public char LinePrefix { get; }

        /// <summary>
        /// Index 1 gives A1, 8 gives A8, 9 gives B1 and 17 gives C1. Division truncates toward
        /// zero, so index 0 gives A0 and negative indexes give characters below 'A'.
        /// </summary>
        public NamedLine(int index)
        {
            // 65 = 'A'
            // A = 1-8
            // B = 9-16
            var ch = 65 + ((index - 1) / 8);

            this.Index = index;
            this.LinePrefix = (char)ch;
            this.NamedIndex = ((this.Index - 1) % 8) + 1;
        }

        public override string ToString()
        {
            return string.Format("{0}{1}", this.LinePrefix, this.NamedIndex);
        }

        /// <summary>
        /// Mixes in all three fields; because two of them derive from Index, equal lines always
        /// hash alike.
        /// </summary>
        public override int GetHashCode()
        {
            var hashCode = 370954128;
            hashCode = (hashCode * -1521134295) + this.Index.GetHashCode();
            hashCode = (hashCode * -1521134295) + this.NamedIndex.GetHashCode();
            hashCode = (hashCode * -1521134295) + this.LinePrefix.GetHashCode();
            return hashCode;
        }

        /// <summary>
        /// The conversion to int is implicit and keeps Index; the reverse is explicit and
        /// recomputes the letter and the position.
        /// </summary>
        public static implicit operator int(NamedLine nl)
        {
            return nl.Index;
        }

        public static explicit operator NamedLine(int i)
        {
            return new NamedLine(i);
        }

        public int CompareTo(NamedLine other)
        {
            return this.Index.CompareTo(other.Index);
        }

        public int CompareTo(int other)
        {
            return this.Index.CompareTo(other);
        }

        public override bool Equals(object obj)
        {
            // A boxed int is compared with Index, so a line equals the plain number it wraps; any
            // other object is unequal.
            if (obj is int)
            {
                var p = (int)obj;
                return this.Equals(p);
            }

            if (obj is NamedLine)
            {
                var p = (NamedLine)obj;
                return this.Equals(p);
            }

            return false;
        }

        public bool Equals(NamedLine other)
        {
            return
                this.Index.Equals(other.Index) &&
                this.NamedIndex.Equals(other.NamedIndex) &&
                this.LinePrefix.Equals(other.LinePrefix);
        }

        public bool Equals(int other)
        {
            return this.Index.Equals(other);
        }

        /// <summary>
        /// Reports Int32, and ToType hands Index to Convert.ChangeType.
        /// </summary>
        public TypeCode GetTypeCode()
        {
            return TypeCode.Int32;
        }

        public object ToType(Type conversionType, IFormatProvider provider)
        {
            return Convert.ChangeType(this.Index, conversionType, provider);
        }

        public bool ToBoolean(IFormatProvider provider)
        {
            return true;
        }

        /// <summary>
        /// Convert throws OverflowException when Index does not fit, for example 300 for a byte.
        /// </summary>
        public byte ToByte(IFormatProvider provider)
        {
            return Convert.ToByte(this.Index);
        }

        /// <summary>
        /// Returns the block letter, not a character made from Index.
        /// </summary>
        public char ToChar(IFormatProvider provider)
        {
            return this.LinePrefix;
        }

        public DateTime ToDateTime(IFormatProvider provider)
        {
            return Convert.ToDateTime(this.Index);
        }

        public decimal ToDecimal(IFormatProvider provider)
        {
            return Convert.ToDecimal(this.Index);
        }

        public double ToDouble(IFormatProvider provider)
        {
            return Convert.ToSingle(this.Index);
        }

        public short ToInt16(IFormatProvider provider)
        {
            return Convert.ToInt16(this.Index);
        }

        public int ToInt32(IFormatProvider provider)
        {
            return Convert.ToInt32(this.Index);
        }

        public long ToInt64(IFormatProvider provider)
        {
            return Convert.ToInt64(this.Index);
        }

        public sbyte ToSByte(IFormatProvider provider)
        {
            return Convert.ToSByte(this.Index);
        }

        public float ToSingle(IFormatProvider provider)
        {
            return Convert.ToSingle(this.Index);
        }

        /// <summary>
        /// Ignores the provider and returns the letter-position form, such as B3.
        /// </summary>
        public string ToString(IFormatProvider provider)
        {
            return this.ToString();
        }

        public ushort ToUInt16(IFormatProvider provider)
        {
            return Convert.ToUInt16(this.Index);
        }

        public uint ToUInt32(IFormatProvider provider)
        {
            return Convert.ToUInt32(this.Index);
        }

        public ulong ToUInt64(IFormatProvider provider)
        {
            return Convert.ToUInt64(this.Index);
        }
    }
}
