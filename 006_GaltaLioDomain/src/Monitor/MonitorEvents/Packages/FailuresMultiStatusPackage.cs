/*
 * Reads the failures package as a single number built from the payload bytes. The cast to uint
 * keeps only the low 32 bits, and ToString prints that number after the type.
 */
using System.IO;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
	public class FailuresMultiStatusPackage : MultiStatusPackage
	{
		public override MultiStatusPackageType Type { get { return MultiStatusPackageType.Failures; } }

		public uint Failures { get; private set; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			Failures = (uint)Functions.BytesToValue(Data);
		}

		public override string ToString()
		{
			return string.Format("{0} {1}", Type, Failures);
		}
	}
}
