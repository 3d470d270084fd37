/*
 * Expands the used-lines bit field into one flag per panel line, with the array sized by MaxInputs
 * copied from the event.
 */
using System.IO;
using System.Linq;
using GaltaLio.Domain.Monitor.MonitorEvents.Packages;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor.MonitorEvents.MultiStatus.MultiStatusPackages
{
	public class UsedLinesMultiStatusPackage : MultiStatusPackage
	{

		public override MultiStatusPackageType Type { get { return MultiStatusPackageType.UsedLines; } }

		public bool[] Lines { get; private set; }

		public UsedLinesMultiStatusPackage(MultiStatusMonitorEvent eventCaller)
			: base(eventCaller)
		{
		}

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);
			ulong inputNumber = (ulong)MaxInputs; // Max inputs is number of lines on the panel.
			ulong value = Functions.BytesToValue(Data);

			Lines = new bool[inputNumber];

			ulong i = 0;
			// This mask starts at FLAG_0 regardless of InputOffset. Once repeated shifting pushes
			// it past the top bit of the ulong it becomes zero, so any lines beyond that point
			// read as unused.
			ulong inputBit = (ulong)Functions.BitFlag.FLAG_0;
			while (i < inputNumber)
			{
				bool usedLine = (value & inputBit) != 0x00;
				Lines[i] = usedLine;
				i++;
				inputBit <<= 1;
			}
		}

		public override string ToString()
		{
			string usedLinesString = string.Join(" ", Lines.Select(o => o == true ? 1 : 0));
			return string.Format("{0} [{1}]", Type, usedLinesString);
		}

	}
}
