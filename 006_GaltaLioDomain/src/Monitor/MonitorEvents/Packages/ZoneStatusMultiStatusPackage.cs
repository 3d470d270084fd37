/*
 * Decodes one zone status package field by field from the reader, without going through Data. The
 * package is a length byte, sixteen fixed bytes of zone fields, then a UTF-8 tail. The package
 * index can replace the zone number, and the supported properties decide how that number is
 * displayed.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Inputs;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
	public class ZoneStatusMultiStatusPackage : MultiStatusPackage
	{
		private int _extraDataLength;
		private readonly int _packageIndex;

		public override MultiStatusPackageType Type { get { return MultiStatusPackageType.ZoneStatus; } }

		public byte ZoneNumber { get; set; }
		public ZoneStatusZoneMode ZoneMode { get; private set; }
		public InputResponseType ZoneType { get; private set; }
		public bool[] ZonePartitions { get; private set; }
		public ZoneStatusZoneOptions ZoneOptions { get; private set; }
		public byte DatabaseIndex { get; private set; }
		public byte SignalStrength { get; private set; }
		public ZoneStatusZoneByte Status { get; private set; }
		public uint SerialNumber { get; private set; }
		public string SerialToString { get { return Functions.WirelessDeviceSerialNumberToString(SerialNumber, false); } }
		public uint SecondsFromLastUpdate { get; private set; }
		public string ExtraData { get; private set; }

		/// <summary>
		/// A1D8 panels get their label from Converters; others, including a null Support, show the
		/// stored zero-based number plus one.
		/// </summary>
		public string ZoneDisplayNumber { get { return Support != null && Support.A1D8LineNumbers ? Converters.ToA1A8Standard(ZoneNumber) : (ZoneNumber + 1).ToString(); } }
		public DeviceSupportedProperties Support { get; set; }

		public ZoneStatusMultiStatusPackage(MultiStatusMonitorEvent eventCaller, DeviceSupportedProperties support, int packageIndex)
			: base(eventCaller)
		{
			Support = support;
			_packageIndex = packageIndex;
		}

		public override void Deserialize(BinaryReader reader)
		{
			DataLength = reader.ReadByte();
			// The fixed fields take 16 bytes, eight single bytes plus two 4-byte integers, so a
			// length of 20 leaves 4 bytes of extra data. A length under 16 passes a negative count
			// to ReadBytes, which throws.
			_extraDataLength = DataLength - 16;

			ZoneNumber = reader.ReadByte();
			if (Support != null && Support.ZoneStatusUseIndexAsZoneNumber)
			{
				// The cast keeps only the low 8 bits of the index, so index 256 becomes zone 0.
				ZoneNumber = (byte)_packageIndex;
			}

			ZoneMode = (ZoneStatusZoneMode)reader.ReadByte();
			ZoneType = (InputResponseType)reader.ReadByte();

			byte zonePartitionsByte = reader.ReadByte();

			int maxPartitions = MaxPartitions;
			ZonePartitions = new bool[maxPartitions];
			// Partition i is bit i of a single byte, so entries past the eighth are always false.
			for (int i = 0; i < maxPartitions; i++)
			{
				int bkPoints = (int)Math.Pow(2, i);
				ZonePartitions[i] = (zonePartitionsByte & bkPoints) != 0;
			}

			byte zoneOptionsByte = reader.ReadByte();
			ZoneOptions = new ZoneStatusZoneOptions(zoneOptionsByte);

			DatabaseIndex = reader.ReadByte();
			SignalStrength = reader.ReadByte();

			byte zoneByte = reader.ReadByte();
			Status = new ZoneStatusZoneByte(zoneByte);

			// BinaryReader reads both values as little-endian 32-bit integers.
			SerialNumber = reader.ReadUInt32();
			SecondsFromLastUpdate = reader.ReadUInt32();

			byte[] extraDataArray = reader.ReadBytes(_extraDataLength);
			ExtraData = Encoding.UTF8.GetString(extraDataArray);
		}

		public override string ToString()
		{
			string zp = string.Join(" ", ZonePartitions.Select(p => p ? "1" : "0"));

			// Zone numbers print one-based and zero-padded, so a stored 4 prints as 05. The mode
			// is right-aligned in 10 characters and the type left-aligned in 18.
			return string.Format("{0} Zone {1:D2} {2,10}, {3,-18} Partitions: [{4}], Serial: {5}\t{6}\t{7}, ExtraData: {8}",
				Type, ZoneNumber + 1, ZoneMode, ZoneType, zp, SerialToString, ZoneOptions, Status, ExtraData);
		}
	}
}
