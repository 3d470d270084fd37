/*
 * Represents a duration as a number plus a unit from milliseconds to days. Two values are equal
 * when they come to the same number of milliseconds, so 1 MIN equals 60 SEC. Unit changes step one
 * unit at a time through ToUpperTimeType and ToLowerTimeType, either in place or on a copy via
 * AsTimeType. Comparison with a TimeElement first converts to the unit named by the element's
 * prefix, then maps the result through TimeElementFactory.
 */
using GaltaLio.Factories;
using GaltaLio.Utils;
using System;
using System.ComponentModel;

namespace GaltaLio.Models
{
	public class TimeValue : IEquatable<TimeValue>, IEquatable<TimeElement>
	{
		public enum TimeType
		{
			[Description("UnitMilisecond")]
			MS = 0,
			[Description("UnitSecond")]
			SEC = 1,
			[Description("UnitMinute")]
			MIN = 2,
			[Description("UnitHours")]
			HOUR = 3,
			[Description("UnitDays")]
			DAY = 4,
		}

		public double Value { get; set; }
		public TimeType Type { get; set; }

		public double ValueInMS
		{
			get
			{
				double res = Value;
				// The checks are cumulative because the units are ordered. For example, 2 HOUR
				// passes three of them: 2 × 1000 × 60 × 60 = 7,200,000.
				if (Type >= TimeType.SEC) res *= 1000;
				if (Type >= TimeType.MIN) res *= 60;
				if (Type >= TimeType.HOUR) res *= 60;
				if (Type >= TimeType.DAY) res *= 24;
				return res;
			}
		}
		public TimeValue(TimeType type, double value)
		{
			Type = type;
			Value = value;
		}

		public override int GetHashCode()
		{
			// Hashing the millisecond total keeps equal values such as 1000 MS and 1 SEC
			// consistent with Equals.
			return ValueInMS.GetHashCode();
		}

		public override string ToString()
		{
			return $"{Value} {Functions.EnumDescriptionToString(Type)}";
		}

		public override bool Equals(object other)
		{
			TimeValue timeValue = other as TimeValue;
			if (!ReferenceEquals(timeValue, null))
				return Equals(timeValue);
			// Null or a non-TimeValue falls back to reference equality, which gives false for
			// them.
			return base.Equals(other);
		}

		public bool Equals(TimeValue other)
		{
			return !ReferenceEquals(other, null) && ValueInMS.Equals(other.ValueInMS);
		}

		public bool Equals(TimeElement other)
		{
			// The unit is read from the enum member's name prefix, so other must be a defined
			// member; a name with none of the five prefixes leaves this value in its own unit.
			string otherName = Enum.GetName(typeof(TimeElement), other);

			TimeValue toComp = this;
			if (otherName.StartsWith("MS_"))
				toComp = this.AsTimeType(TimeType.MS);
			else if (otherName.StartsWith("SEC_"))
				toComp = this.AsTimeType(TimeType.SEC);
			else if (otherName.StartsWith("MIN_"))
				toComp = this.AsTimeType(TimeType.MIN);
			else if (otherName.StartsWith("HOUR_"))
				toComp = this.AsTimeType(TimeType.HOUR);
			else if (otherName.StartsWith("DAY_"))
				toComp = this.AsTimeType(TimeType.DAY);

			// Example: 120 SEC compared with a MIN_ member is converted to 2 MIN first, so the
			// factory lookup sees the unit that member uses.
			TimeElement toCompEnum = TimeElementFactory.GetTimeElement(toComp);
			return toCompEnum == other;
		}

		public static bool operator ==(TimeValue elem1, TimeValue elem2)
		{
			// Two nulls are equal and one null is not; otherwise the millisecond totals are
			// compared exactly as doubles.
			if (ReferenceEquals(elem1, null) || ReferenceEquals(elem2, null))
				return ReferenceEquals(elem1, elem2);
			double elem1Val = elem1.ValueInMS;
			double elem2Val = elem2.ValueInMS;
			return elem1Val == elem2Val;
		}

		public static bool operator !=(TimeValue elem1, TimeValue elem2)
		{
			if (ReferenceEquals(elem1, null) || ReferenceEquals(elem2, null))
				return !ReferenceEquals(elem1, elem2);
			double elem1Val = elem1.ValueInMS;
			double elem2Val = elem2.ValueInMS;
			return elem1Val != elem2Val;
		}

		public static bool operator >(TimeValue elem1, TimeValue elem2)
		{
			// Unlike ==, these operators read ValueInMS directly, so both operands must be
			// non-null.
			double elem1Val = elem1.ValueInMS;
			double elem2Val = elem2.ValueInMS;
			return elem1Val > elem2Val;
		}

		public static bool operator <(TimeValue elem1, TimeValue elem2)
		{
			double elem1Val = elem1.ValueInMS;
			double elem2Val = elem2.ValueInMS;
			return elem1Val < elem2Val;
		}

		public TimeValue AsTimeType(TimeType newTimeType)
		{
			// For the same unit this returns the instance itself, so changing the result changes
			// the original; for other units the conversion runs on a copy.
			if (newTimeType == Type)
				return this;
			TimeValue toCompTime = new TimeValue(Type, Value);
			toCompTime.ToTimeType(newTimeType);
			return toCompTime;
		}

		public void ToTimeType(TimeType newTimeType)
		{
			// newTimeType must be one of the five defined units, because the loops stop only when
			// Type reaches it. Example: 1 DAY to MIN becomes 24 HOUR, then 1440 MIN.
			if (newTimeType > Type)
			{
				while (Type != newTimeType)
					ToUpperTimeType();
			}
			else if (newTimeType < Type)
			{
				while (Type != newTimeType)
					ToLowerTimeType();
			}
		}

		/// <summary>
		/// Steps down to the next smaller unit and multiplies by that step's factor; MS is the
		/// floor and stays unchanged.
		/// </summary>
		public void ToLowerTimeType()
		{
			switch (Type)
			{
				case TimeType.MS:
					return;
				case TimeType.SEC:
					Type = TimeType.MS;
					Value *= 1000;
					break;
				case TimeType.MIN:
					Type = TimeType.SEC;
					Value *= 60;
					break;
				case TimeType.HOUR:
					Type = TimeType.MIN;
					Value *= 60;
					break;
				case TimeType.DAY:
					Type = TimeType.HOUR;
					Value *= 24;
					break;
				default:
					break;
			}
		}

		/// <summary>
		/// Value is a double, so moving to a larger unit keeps fractions: 90 SEC becomes 1.5 MIN.
		/// DAY is the ceiling.
		/// </summary>
		public void ToUpperTimeType()
		{
			switch (Type)
			{
				case TimeType.MS:
					Type = TimeType.SEC;
					Value /= 1000;
					break;
				case TimeType.SEC:
					Type = TimeType.MIN;
					Value /= 60;
					break;
				case TimeType.MIN:
					Type = TimeType.HOUR;
					Value /= 60;
					break;
				case TimeType.HOUR:
					Type = TimeType.DAY;
					Value /= 24;
					break;
				case TimeType.DAY:
					return;
				default:
					break;
			}
		}
	}
}
