/*
 * Ports compare equal when their ToString results match. Two typed ports with the same type and
 * text are therefore equal even if their names or addresses differ, and untyped ports compare by
 * name.
 */
using System;

namespace VALNOTEC.Config.Two.Desktop.Models
{
	public class SystemPort : IEquatable<SystemPort>
	{
		public string Name { get; set; }

		public string Text { get; set; }

		public string Address { get; set; }

		public PortType? PortType { get; set; }

		public override string ToString()
		{
			return PortType != null ? $"[{PortType}] {Text}" : this.Name;
		}

		public bool Equals(SystemPort other)
		{
			return ToString().Equals(other.ToString());
		}
	}
}
