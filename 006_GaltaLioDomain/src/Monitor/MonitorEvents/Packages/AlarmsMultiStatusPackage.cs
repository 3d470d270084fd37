/*
 * Expands the alarm bit field into one flag per panel input. It can reserve the last slot for a
 * tamper input whose bit is FLAG_0.
 */
using System.IO;
using System.Linq;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
	public class AlarmsMultiStatusPackage : MultiStatusPackage
	{

		public override MultiStatusPackageType Type { get { return MultiStatusPackageType.Alarms; } }

		public bool[] DevicesAlarmed { get; private set; }

		public AlarmsMultiStatusPackage(MultiStatusMonitorEvent eventCaller)
			: base(eventCaller)
		{
		}

		public AlarmsMultiStatusPackage(MultiStatusMonitorEvent eventCaller, bool usesTamperInput)
			: base(eventCaller, usesTamperInput)
		{
		}

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);
			// With a tamper input the loop fills one fewer entry and leaves the final slot of the
			// MaxInputs-sized array for the tamper flag. For example, 8 inputs fill indexes 0 to 6
			// from bits starting at InputOffset.
			ulong inputNumber = (ulong)(MaxInputs - (UsesTamperInput ? 1 : 0)); // Max inputs is number of lines on the panel.
			ulong value = Functions.BytesToValue(Data);

			DevicesAlarmed = new bool[MaxInputs];

			ulong i = 0;
			ulong inputBit = InputOffset;
			while (i < inputNumber)
			{
				bool alarmedDevice = (value & inputBit) != 0x00;
				DevicesAlarmed[i] = alarmedDevice;
				i++;
				inputBit <<= 1;
			}

			if (UsesTamperInput)
			{
				// The tamper flag is read from FLAG_0 regardless of InputOffset and stored at
				// index inputNumber, the last array slot.
				bool alarmedTamper = (value & (ulong)Functions.BitFlag.FLAG_0) != 0x00;
				DevicesAlarmed[inputNumber] = alarmedTamper;
			}
		}

		public override string ToString()
		{
			string devicesAlarmedString = string.Join(" ", DevicesAlarmed.Select(d => d == true ? 1 : 0));
			return string.Format("{0} [{1}]", Type, devicesAlarmedString);
		}

	}
}
