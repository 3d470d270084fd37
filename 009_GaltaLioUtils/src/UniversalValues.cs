/*
 * UniversalValue pairs an integer with an optional display label, parameter and name, and
 * UniversalValuesList resolves an integer to an entry in a list of such values. Lookups and
 * equality match on Value alone, so the label only changes what ToString shows.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace GaltaLio.Utils
{
    public class UniversalValue : IEquatable<UniversalValue>
    {
		/// <summary>
		/// When null, ToString prints Value; otherwise it may hold a {0} slot that Param fills.
		/// </summary>
		private string _label;

		public string Name { get; }
		public int Value { get; set; }
        public object Param { get; }

        public UniversalValue()
            : this(0, null)
        {
        }

        public UniversalValue(int value, string label)
            : this(value, label, null)
        {
        }

        public UniversalValue(int value, string label, object parameter)
            : this(value, label, parameter, null)
        {
        }

        public UniversalValue(int value, string label, object parameter, string name)
        {
			Name = name ?? string.Empty;
			Value = value;
            Param = parameter;
			_label = label;
        }

		/// <summary>
		/// Changes this instance in place and returns it for chaining, so every holder of the same
		/// object sees the new label.
		/// </summary>
		public UniversalValue LabelWith(string label)
		{
			_label = label;
			return this;
		}

		public override string ToString()
        {
			if (_label == null)
			{
				return Value.ToString();
			}
			if (Param != null)
			{
				// A label "Zone {0}" with Param 3 yields "Zone 3".
				return string.Format(_label, Param.ToString());
			}
			return _label;
        }

        public bool Equals(UniversalValue other)
        {
            return other.Value == Value;
        }

        /// <summary>
        /// True only when Param holds the boolean true; any other type gives false.
        /// </summary>
        public bool ParamAsBool => Param is bool && (bool)Param;
    }

    public class UniversalValuesList
    {
        public static UniversalValue DefaultValue => null; // probably not a good options, but you shoudn't use default value without checking whether it's what you want

        public static UniversalValue FromValue(int fromValue, List<UniversalValue> allowedValues)
        {
            foreach (var value in allowedValues)
            {
                if (value.Value == fromValue)
                {
                    return value;
                }
            }
            // With no match, falls back to the first allowed value, or null for an empty list.
            return allowedValues?.FirstOrDefault() ?? DefaultValue;
        }

        public static bool ContainsValue(int fromValue, List<UniversalValue> allowedValues)
        {
            foreach (var value in allowedValues)
            {
                if (value.Value == fromValue)
                {
                    return true;
                }
            }
            return false;
        }
    }
}
