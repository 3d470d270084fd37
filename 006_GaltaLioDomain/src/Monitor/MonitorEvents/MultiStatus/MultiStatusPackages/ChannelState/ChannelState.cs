/*
 * Decodes one channel's status byte into five flags and pairs them with the channel type the
 * caller supplies. Only bits 0 to 4 are tested, so higher bits are ignored.
 */
using Monitoring = GaltaLio.Domain.Monitoring;

namespace GaltaLio.Domain.Monitor.MonitorEvents.MultiStatus.MultiStatusPackages.ChannelState
{
	public class ChannelState
	{
		private const byte ENABLED_MASK = 1 << 0;
		private const byte KNOW_STATE_MASK = 1 << 1;
		private const byte IS_CONNECTED_MASK = 1 << 2;
		private const byte IS_ERRORS_MASK = 1 << 3;
		private const byte IS_ACTIVE_MASK = 1 << 4;

		public Monitoring.ChannelType Type { get; }

		public bool Enabled { get; }
		public bool KnowState { get; }
		public bool Connected { get; }
		public bool Errors { get; }
		public bool Active { get; }

		public ChannelState(Monitoring.ChannelType type, byte value)
		{
			Type = type;
			Enabled = (value & ENABLED_MASK) != 0;
			KnowState = (value & KNOW_STATE_MASK) != 0;
			Connected = (value & IS_CONNECTED_MASK) != 0;
			// Errors is true only when the know-state bit is set and the errors bit is clear, so
			// 0x03 gives Errors true and 0x0B gives false.
			Errors = ((value & KNOW_STATE_MASK) != 0) && ((value & IS_ERRORS_MASK) == 0);
			Active = (value & IS_ACTIVE_MASK) != 0;
		}
	}
}
