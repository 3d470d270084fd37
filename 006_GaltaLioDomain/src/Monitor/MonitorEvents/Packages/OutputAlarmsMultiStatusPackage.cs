/*
 * Expands the output alarm bit field into one flag per output, with the array sized by MaxOutputs
 * copied from the event.
 */
using System.IO;
using System.Linq;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
	public class OutputAlarmsMultiStatusPackage : MultiStatusPackage
	{

		public override MultiStatusPackageType Type { get { return MultiStatusPackageType.OutputsAlarms; } }

		public bool[] OutputsAlarmed { get; private set; }

		public OutputAlarmsMultiStatusPackage(MultiStatusMonitorEvent eventCaller)
			: base(eventCaller)
		{
		}

		public OutputAlarmsMultiStatusPackage(MultiStatusMonitorEvent eventCaller, ulong outputOffset)
			: base(eventCaller, outputOffset)
		{
		}

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);
			ulong outputNumber = (ulong)MaxOutputs;
			ulong value = Functions.BytesToValue(Data);

			OutputsAlarmed = new bool[outputNumber];

			ulong i = 0;
			// Scanning starts at OutputOffset, which is FLAG_0 shifted up one bit unless the
			// caller passed another mask. Output index i therefore maps to that offset shifted
			// left i times, and the mask becomes zero after passing the top of the ulong.
			ulong outputBit = OutputOffset;
			while (i < outputNumber)
			{
				bool alarmedOutput = (value & outputBit) != 0x00;
				OutputsAlarmed[i] = alarmedOutput;
				i++;
				outputBit <<= 1;
			}
		}

		public override string ToString()
		{
			string outputsAlarmedString = string.Join(" ", OutputsAlarmed.Select(d => d == true ? 1 : 0));
			return string.Format("{0} [{1}]", Type, outputsAlarmedString);
		}

	}
}
