/*
 * Expands the malfunction bit field into one flag per panel input, with the array sized by
 * MaxInputs copied from the event.
 */
using System.IO;
using System.Linq;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
	public class MalfunctionMultiStatusPackage : MultiStatusPackage
	{

		public override MultiStatusPackageType Type { get { return MultiStatusPackageType.Malfunction; } }

		public bool[] DevicesMalfunction { get; private set; }

		public MalfunctionMultiStatusPackage(MultiStatusMonitorEvent eventCaller)
			: base(eventCaller)
		{
		}

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);
			ulong inputNumber = (ulong)MaxInputs; // Max inputs is number of lines on the panel.
			ulong value = Functions.BytesToValue(Data);

			DevicesMalfunction = new bool[inputNumber];

			ulong i = 0;
			// The first mask depends on the payload length through InputOffset: FLAG_1 under 8
			// bytes, FLAG_0 otherwise. Entry i is then tested against that mask shifted left i
			// times, so an input's bit position depends on the payload length.
			ulong inputBit = InputOffset;
			while (i < inputNumber)
			{
				bool malfunctionDevice = (value & inputBit) != 0x00;
				DevicesMalfunction[i] = malfunctionDevice;
				i++;
				inputBit <<= 1;
			}
		}

		public override string ToString()
		{
			string devicesMalfunctionString = string.Join(" ", DevicesMalfunction.Select(d => d == true ? 1 : 0));
			return string.Format("{0} [{1}]", Type, devicesMalfunctionString);
		}

	}
}
