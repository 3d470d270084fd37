/*
 * Expands the used-partitions bit field into one flag per partition, with the array sized by
 * MaxPartitions copied from the event.
 */
using System.IO;
using System.Linq;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
	public class UsedPartitionsMultiStatusPackage : MultiStatusPackage
	{

		public override MultiStatusPackageType Type { get { return MultiStatusPackageType.UsedPartitions; } }

		public bool[] Partitions { get; private set; }

		public UsedPartitionsMultiStatusPackage(MultiStatusMonitorEvent eventCaller)
			: base(eventCaller)
		{
		}

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);
			ulong partitionNumber = (ulong)MaxPartitions; // Max partitions is number of partitions on the panel.
			ulong value = Functions.BytesToValue(Data);

			Partitions = new bool[partitionNumber];

			ulong i = 0;
			// Partition i uses FLAG_0 shifted left i times, with no offset applied. When
			// MaxPartitions is zero the array is empty and the loop does not run.
			ulong partitionBit = (ulong)Functions.BitFlag.FLAG_0;
			while (i < partitionNumber)
			{
				bool usedPartition = (value & partitionBit) != 0x00;
				Partitions[i] = usedPartition;
				i++;
				partitionBit <<= 1;
			}
		}

		public override string ToString()
		{
			string usedPartitionsString = string.Join(" ", Partitions.Select(p => p == true ? 1 : 0));
			return string.Format("{0} [{1}]", Type, usedPartitionsString);
		}

	}
}
