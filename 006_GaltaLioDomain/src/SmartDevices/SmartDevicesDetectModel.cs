/*
 * Holds the packet section values and the smart devices returned for one detection.
 */
using GaltaLio.Domain.Snap.Packets;
using System.Collections.Generic;

namespace GaltaLio.Domain.SmartDevices
{
	public class SmartDevicesDetectModel
	{
		public ICollection<SectionValue> PacketData { get; set; }

		public ICollection<SmartDevice> ReturnedDevices { get; set; }
	}
}
