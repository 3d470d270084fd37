/*
 * Base class for the multi-status packages. Subclasses supply Type and call base Deserialize to
 * read a length byte and that many payload bytes into Data. They then decode Data using the panel
 * limits copied from the event that created them.
 */
using System;
using System.IO;
using System.Linq;
using GaltaLio.Domain.Device;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
	public abstract class MultiStatusPackage : ISerializable
	{

		public abstract MultiStatusPackageType Type { get; }

		/// <summary>
		/// Payloads shorter than 8 bytes start input bits at FLAG_1 and longer ones at FLAG_0; the
		/// value is meaningful only after Deserialize has set DataLength.
		/// </summary>
		protected ulong InputOffset { get { return DataLength < 8 ? (ulong)Functions.BitFlag.FLAG_1 : (ulong)Functions.BitFlag.FLAG_0; } }
		protected ulong OutputOffset { get; }

		protected byte DataLength { get; set; }
		protected byte[] Data { get; set; }
		protected string DataString { get { return string.Join(" ", Data.Select(b => b.ToString())); } }

		public int MaxInputs { get; private set; }
		public int MaxOutputs { get; private set; }
		public int MaxWiredOutputs { get; private set; }
		public int MaxPartitions { get; private set; }
		public DeviceSupportedProperties DeviceSupportedProperties { get; }
		public bool UsesTamperInput { get; }

		public MultiStatusPackage()
		{
			OutputOffset = (ulong)Functions.BitFlag.FLAG_0 << 1;
			UsesTamperInput = false;
		}

		public MultiStatusPackage(MultiStatusMonitorEvent eventCaller)
			: this()
		{
			MaxInputs = eventCaller.MaxInputs;
			MaxOutputs = eventCaller.MaxOutputs;
			MaxWiredOutputs = eventCaller.MaxWiredOutputs;
			MaxPartitions = eventCaller.MaxPartitions;
			DeviceSupportedProperties = eventCaller.DeviceSupportedProperties;
		}

		/// <summary>
		/// The offset constructor and the tamper constructor each chain through the event
		/// constructor, so one object can override only one of the two defaults.
		/// </summary>
		public MultiStatusPackage(MultiStatusMonitorEvent eventCaller, ulong outputOffset)
			: this(eventCaller)
		{
			OutputOffset = outputOffset;
		}

		public MultiStatusPackage(MultiStatusMonitorEvent eventCaller, bool usesTamperInput)
			: this(eventCaller)
		{
			UsesTamperInput = usesTamperInput;
		}

		public virtual void Deserialize(BinaryReader reader)
		{
			// DataLength is a byte, so a payload holds at most 255 bytes; ReadBytes returns fewer
			// bytes if the stream ends first.
			DataLength = reader.ReadByte();
			Data = reader.ReadBytes(DataLength);
		}

		public virtual void Serialize(BinaryWriter writer)
		{
			throw new NotImplementedException();
		}

		public override string ToString()
		{
			return string.Format("{0}\tData: [{1}]", Type, DataString);
		}
	}
}
