/*
 * Expands the service bit field into one flag per panel input, with the array sized by MaxInputs
 * copied from the event.
 */
using System.IO;
using System.Linq;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
	public class ServiceMultiStatusPackage : MultiStatusPackage
	{

		public override MultiStatusPackageType Type { get { return MultiStatusPackageType.Service; } }

		public bool[] DevicesService { get; private set; }

		public ServiceMultiStatusPackage(MultiStatusMonitorEvent eventCaller)
			: base(eventCaller)
		{
		}

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);
			ulong inputNumber = (ulong)MaxInputs; // Max inputs is number of lines on the panel.
			ulong value = Functions.BytesToValue(Data);

			DevicesService = new bool[inputNumber];

			ulong i = 0;
			// As in the lock and tamper packages, the first mask comes from InputOffset. A 4-byte
			// payload therefore tests FLAG_1 for input 0, while an 8-byte payload tests FLAG_0.
			ulong inputBit = InputOffset;
			while (i < inputNumber)
			{
				bool serviceDevice = (value & inputBit) != 0x00;
				DevicesService[i] = serviceDevice;
				i++;
				inputBit <<= 1;
			}
		}

		public override string ToString()
		{
			string devicesServiceString = string.Join(" ", DevicesService.Select(d => d == true ? 1 : 0));
			return string.Format("{0} [{1}]", Type, devicesServiceString);
		}

	}
}
