/*
 * Reads the AC voltage package: Functions.BytesToValue combines the payload bytes into one number,
 * which is divided by 1000, so 230000 reads as 230.
 */
using System.IO;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
	public class ACVoltageMultiStatusPackage : MultiStatusPackage
	{
		public override MultiStatusPackageType Type { get { return MultiStatusPackageType.ACVoltage; } }

		public double Value { get; private set; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			Value = Functions.BytesToValue(Data);
			Value = Value / 1000; // Transforms value units from millivolts to volts.
		}

		public override string ToString()
		{
			return string.Format("{0} {1}", Type, Value);
		}
	}
}
