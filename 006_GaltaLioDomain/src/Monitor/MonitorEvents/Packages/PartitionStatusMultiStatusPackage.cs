/*
 * Splits the partition status value into 4-bit fields, one per partition with the lowest nibble
 * first, and turns each field into a PartitionState. Transmitter devices only ever report
 * armed-away or disarmed.
 */
using System.IO;
using System.Linq;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Partitions;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
	public class PartitionStatusMultiStatusPackage : MultiStatusPackage
	{
		private readonly IDevice _device;

		public override MultiStatusPackageType Type { get { return MultiStatusPackageType.PartitionStatus; } }

		public PartitionState[] Partitions { get; private set; }

		public PartitionStatusMultiStatusPackage(MultiStatusMonitorEvent eventCaller, IDevice device)
			: base(eventCaller)
		{
			_device = device;
		}

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);
			ulong partitionsNumber = (ulong)MaxPartitions;
			ulong status = Functions.BytesToValue(Data);
			Partitions = new PartitionState[partitionsNumber];

			ulong i = 0;
			// The cast keeps the low 32 bits, so only eight nibbles carry data and any partitions
			// after the eighth read zero.
			ulong lStatus = (uint)status;
			while (i < partitionsNumber)
			{
				// For example, status 0x21 gives partition 0 the value 1 and partition 1 the value
				// 2, each cast to PartitionState; on an ITransmitterDevice both become ArmAway.
				PartitionState partitionState = _device is ITransmitterDevice ? (lStatus & 0x0F) != 0 ? PartitionState.ArmAway : PartitionState.Disarmed : (PartitionState)(lStatus & 0x0F);
				Partitions[i] = partitionState;
				i++;
				lStatus >>= 4;
			}
		}

		public override string ToString()
		{
			string partitionStatesString = string.Join(" ", Partitions.Select(p => p.ToString()));

			return string.Format("{0} [{1}]", Type, partitionStatesString);
		}
	}
}
