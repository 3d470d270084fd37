/*
 * Describes a device kind by manufacturer, type and class; two instances are equal when all three
 * numbers match, which is how MatchesParameterWithKnownType pairs parameters with device kinds.
 */
using System;

namespace GaltaLio.Domain.SmartDevices
{
	public class SmartDeviceKnownDevice : IEquatable<SmartDeviceKnownDevice>
	{
		public int Manufacturer { get; set; }

		public int Type { get; set; }

		public int Class { get; set; }

		public override bool Equals(object obj)
		{
			var other = obj as SmartDeviceKnownDevice;
			return other != null && Equals(other);
		}

		public bool Equals(SmartDeviceKnownDevice other)
		{
			return Manufacturer == other.Manufacturer &&
				   Type == other.Type &&
				   Class == other.Class;
		}

		public override int GetHashCode()
		{
			return base.GetHashCode();
		}
	}
}
