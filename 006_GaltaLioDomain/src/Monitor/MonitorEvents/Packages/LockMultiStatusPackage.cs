/*
 * Expands the lock bit field into one flag per panel input, with the array sized by MaxInputs
 * copied from the event.
 */
using System.IO;
using System.Linq;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
	public class LockMultiStatusPackage : MultiStatusPackage
	{

		public override MultiStatusPackageType Type { get { return MultiStatusPackageType.Lock; } }

		public bool[] DevicesLocked { get; private set; }

		public LockMultiStatusPackage(MultiStatusMonitorEvent eventCaller)
			: base(eventCaller)
		{
		}

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);
			ulong inputNumber = (ulong)MaxInputs; // Max inputs is number of lines on the panel.
			ulong value = Functions.BytesToValue(Data);

			DevicesLocked = new bool[inputNumber];

			ulong i = 0;
			// Scanning starts at InputOffset, so payloads under 8 bytes skip FLAG_0 and begin at
			// FLAG_1. Each step moves the mask up one bit, and once it has shifted past the top of
			// the ulong every later entry is false.
			ulong lockBit = InputOffset;
			while (i < inputNumber)
			{
				bool lockedDevice = (value & lockBit) != 0x00;
				DevicesLocked[i] = lockedDevice;
				i++;
				lockBit <<= 1;
			}
		}

		public override string ToString()
		{
			string devicesLockedString = string.Join(" ", DevicesLocked.Select(d => d == true ? 1 : 0));
			return string.Format("{0} [{1}]", Type, devicesLockedString);
		}

	}
}
