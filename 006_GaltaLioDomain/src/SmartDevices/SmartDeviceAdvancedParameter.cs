using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Utils;
using System;
using System.Collections.Generic;

namespace GaltaLio.Domain.SmartDevices
{
	public class SmartDeviceAdvancedParameter : ICloneable, IEquatable<SmartDeviceAdvancedParameter>
	{
		/// <summary>
		/// Keyed by byte length 1, 2 or 4; any other Length makes MinValue and MaxValue throw
		/// KeyNotFoundException.
		/// </summary>
		private readonly Dictionary<int, uint> MinValues = new Dictionary<int, uint>
		{
			[1] = 0x00_00_00_00,
			[2] = 0x00_00_00_00,
			[4] = 0x00_00_00_00
		};

		private readonly Dictionary<int, uint> MaxValues = new Dictionary<int, uint>
		{
			[1] = 0x00_00_00_FF,
			[2] = 0x00_00_FF_FF,
			[4] = 0xFF_FF_FF_FF
		};

		public int Manufacturer { get; set; }

		public int Type { get; set; }

		public int Class { get; set; }

		/// <summary>
		/// Id indicators for the selected parameter (1 byte) from 1 - 255 (for example 012)
		/// </summary>
		public int Id { get; set; }

		/// <summary>
		/// Determines the length of the values for this specific parameter <br/> 1, 2 or 4
		/// </summary>
		public int Length { get; set; }

		/// <summary>
		/// Default value for this specific advanced parameter's ID
		/// </summary>
		public uint DefaultValue { get; set; }

		/// <summary>
		/// Value indicators for the selected parameter (1,2 or 4 bytes) for example (000) used with I and D
		/// </summary>
		public uint Value { get; set; }

		private string _name;
		public string Name
		{
			// For example, Id 12 with name "Mode" reads back as "12. Mode".
			get { return $"{Id}. {_name}"; }
			set { _name = value; }
		}

		public string Info { get; set; }

		public bool IsReadOnly { get; set; }

		public SmartDeviceKnownDevice KnownType { get; }

		public SectionValue AsSectionValue
		{
			get
			{
				return new SectionValue(SectionType.Z_WAVE_AdvancedParameter, Id, Length, Value);
			}
		}

		/// <summary>
		/// Gets the maximum value for the current length of a parameter
		/// </summary>
		public uint MaxValue
		{
			get
			{
				return MaxValues[Length];
			}
		}

		/// <summary>
		/// Gets the minimum value for the current length of a parameter
		/// </summary>
		public uint MinValue
		{
			get
			{
				return MinValues[Length];
			}
		}

		public SmartDeviceAdvancedParameter()
		{
			Name = string.Empty;
			Info = string.Empty;
			Length = 1;
			// 0xFF is the class used until a known device supplies one.
			Class = 0xFF;
		}

		public SmartDeviceAdvancedParameter(SmartDeviceKnownDevice copyInfo) : this()
		{
			Manufacturer = copyInfo.Manufacturer;
			Type = copyInfo.Type;
			Class = copyInfo.Class;

			KnownType = copyInfo;
		}

		public bool MatchesParameterWithKnownType(SmartDeviceAdvancedParameter other)
		{
			// Throws if KnownType is null, as it is after the parameterless constructor.
			return Id == other.Id && Length == other.Length && KnownType.Equals(other.KnownType);
		}

		#region IClonable

		public object Clone()
		{
			SmartDeviceAdvancedParameter clone = this.KnownType == null
				? new SmartDeviceAdvancedParameter()
				: new SmartDeviceAdvancedParameter(this.KnownType);
			clone.Class = Class;
			clone.DefaultValue = DefaultValue;
			clone.Id = Id;
			clone.Info = Functions.StringClone(Info, false);
			clone.IsReadOnly = IsReadOnly;
			clone.Length = Length;
			clone.Manufacturer = Manufacturer;
			clone.Name = Functions.StringClone(_name, false);
			clone.Type = Type;
			clone.Value = Value;
			return clone;
		}
		#endregion

		#region IEquatable

		public override bool Equals(object obj)
		{
			return Equals(obj as SmartDeviceAdvancedParameter);
		}

		public bool Equals(SmartDeviceAdvancedParameter other)
		{
			return other != null &&
				   Manufacturer == other.Manufacturer &&
				   Type == other.Type &&
				   Class == other.Class &&
				   Id == other.Id &&
				   Length == other.Length &&
				   DefaultValue == other.DefaultValue &&
				   Value == other.Value &&
				   Name == other.Name &&
				   Info == other.Info &&
				   IsReadOnly == other.IsReadOnly &&
				   EqualityComparer<SmartDeviceKnownDevice>.Default.Equals(KnownType, other.KnownType);
		}

		#endregion
	}
}
