/*
 * Expands the used-outputs bit field into one flag per wired output, sized by MaxWiredOutputs.
 * Whether the first output's bit is FLAG_0 or FLAG_1 depends on the device's bidirectional IO
 * support.
 */
using System.IO;
using System.Linq;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
	public class UsedOutputsMultiStatusPackage : MultiStatusPackage
	{

		public override MultiStatusPackageType Type { get { return MultiStatusPackageType.UsedOutputs; } }

		public bool[] Outputs { get; private set; }

		public UsedOutputsMultiStatusPackage(MultiStatusMonitorEvent eventCaller)
			: base(eventCaller)
		{
		}

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);
			ulong outputNumber = (ulong)MaxWiredOutputs; // Max outputs is number of outputs on the panel.
			ulong value = Functions.BytesToValue(Data);

			Outputs = new bool[outputNumber];

			// A null DeviceSupportedProperties and a false BidirectionalIO both take the
			// unidirectional branch.
			if (DeviceSupportedProperties?.BidirectionalIO == true)
			{
				ulong i = 0;
				ulong outputBit = (ulong)Functions.BitFlag.FLAG_0;
				while (i < outputNumber)
				{
					bool usedOutputs = (value & outputBit) != 0x00;
					Outputs[i] = usedOutputs;
					i++;
					outputBit <<= 1;
				}
			}
			else // Unidirectional IO
			{
				ulong i = 0;
				// Unidirectional panels skip FLAG_0 and start at FLAG_1, so output 0 comes from
				// the second mask. Neither InputOffset nor OutputOffset is used here.
				ulong outputBit = (ulong)Functions.BitFlag.FLAG_1;
				while (i < outputNumber)
				{
					bool usedOutputs = (value & outputBit) != 0x00;
					Outputs[i] = usedOutputs;
					i++;
					outputBit <<= 1;
				}
			}
		}

		public override string ToString()
		{
			string usedOutputsString = string.Join(" ", Outputs.Select(o => o == true ? 1 : 0));
			return string.Format("{0} [{1}]", Type, usedOutputsString);
		}

	}
}
