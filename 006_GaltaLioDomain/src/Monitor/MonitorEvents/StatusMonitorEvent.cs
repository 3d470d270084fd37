/*
 * Decodes a status frame into three 16-bit masks for inputs, locks and outputs, plus trailing
 * bytes. The Is methods test single bits of those masks. The event is neither logged nor saved.
 */
using System.IO;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    /// <summary>
    /// Event Frame internal
    /// Inputs(2); Locks(2); Outputs(2); OtherData(frame length);
    /// </summary>
    public class StatusMonitorEvent : MonitorEventBase
    {
        private const byte TamperCount = 1;

        private ushort _inputs;
        private ushort _locks;
        private ushort _outputs;
        private byte[] _otherData;
        private readonly byte _length;

        public StatusMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
            ShowOnLog = false;
            SaveToFile = false;
            // Kept so that Deserialize can read the trailing bytes.
            _length = eventFrame.Length; 
        }

        public override string ToDebugString()
        {
            return $"Input: {_inputs}, Locks {_locks}, Outputs: {_outputs}";
        }

        public override void Deserialize(BinaryReader reader)
        {
            // The base implementation reads nothing.
            base.Deserialize(reader);
            // Each mask is a little-endian UInt16.
            _inputs = reader.ReadUInt16();
            _locks = reader.ReadUInt16();
            _outputs = reader.ReadUInt16();
            // Reads the full frame length after the three masks.
            _otherData = reader.ReadBytes(_length);
        }

        public bool IsInputOn(int index)
        {
            // The bit is offset by one. Example: index 0 tests mask 2 (bit 1), so bit 0 is never
            // checked.
            return (_inputs & (1 << (index + 1))) != 0;
        }

        public bool IsInputLocked(int index)
        {
            return (_locks & (1 << (index + 1))) != 0;
        }

        public bool IsOutputOn(int index)
        {
            // There is no offset here. Example: index 0 tests bit 0.
            return (_outputs & (1 << index)) != 0;
        }

        public override EventNameParams GetNameParams()
        {
            return new EventNameParams(SectorNumber, EventIndex,
                DateTime, MonitorEventClass.Status, 0, 0, new MixedValue(new byte[1], true));
        }
    }
}
