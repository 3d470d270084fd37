/*
 * A port description whose ToString gives "[Type] Text" when Type is set, and Name otherwise.
 */
using System;

namespace VALNOTEC.Config.Two.Desktop.Models
{
	public class Port
	{
		public string Name { get; set; }

		public string Text { get; set; }

		public string Address { get; set; }

		public PortType? Type { get; set; }

		public override string ToString()
		{
			if (!Type.HasValue) return Name;

			return $"[{Type}] {Text}";
		}
	}
}
