/*
 * Reads the battery voltage package: the payload bytes become one number through
 * Functions.BytesToValue, which is divided by 1000 as a double, so 13800 reads as 13.8.
 */
using System.IO;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
	public class BatteryVoltageMultiStatusPackage : MultiStatusPackage
	{
		public override MultiStatusPackageType Type { get { return MultiStatusPackageType.BatteryVoltage; } }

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
