/*
 * Expands the tamper bit field into one flag per panel input, with the array sized by MaxInputs
 * copied from the event.
 */
using System.IO;
using System.Linq;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
	public class TamperMultiStatusPackage : MultiStatusPackage
	{

		public override MultiStatusPackageType Type { get { return MultiStatusPackageType.Tamper; } }

		public bool[] DevicesTampered { get; private set; }

		public TamperMultiStatusPackage(MultiStatusMonitorEvent eventCaller)
			: base(eventCaller)
		{
		}

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);
			ulong inputNumber = (ulong)MaxInputs; // Max inputs is number of lines on the panel.
			ulong value = Functions.BytesToValue(Data);

			DevicesTampered = new bool[inputNumber];

			ulong i = 0;
			// Input i is tested against InputOffset shifted left i times. With MaxInputs zero the
			// array is empty and nothing is read from the value.
			ulong inputBit = InputOffset;
			while (i < inputNumber)
			{
				bool tamperedDevice = (value & inputBit) != 0x00;
				DevicesTampered[i] = tamperedDevice;
				i++;
				inputBit <<= 1;
			}
		}

		public override string ToString()
		{
			string devicesTamperedString = string.Join(" ", DevicesTampered.Select(d => d == true ? 1 : 0));
			return string.Format("{0} [{1}]", Type, devicesTamperedString);
		}

	}
}
