/*
 * Monitor event describing the device: a fixed record of a 2-byte part number and six 4-byte
 * identity and version values, 26 bytes in all. It is neither shown on the log nor saved, and it
 * gives no name parameters.
 */
using System.IO;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    public class DescMonitorEvent : MonitorEventBase
    {
        public ushort Part { get; private set; }
        public uint SerialNumber { get; private set; }
        public uint ProductId { get; private set; }
        public uint ProductVersion { get; private set; }
        public uint FirmwareVersion { get; private set; }
        public uint HardwareVersion { get; private set; }
        public uint SoftModules { get; private set; }

        public DescMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
            ShowOnLog = false;
            SaveToFile = false;
        }

        public override string ToDebugString()
        {
            return $"Desc {{Part: {Part}, SerialNumber: {SerialNumber}, ProductId: {ProductId}, ProductVersion: {ProductVersion}, " +
                $"FirmwareVersion: {FirmwareVersion}, HardwareVersion: {HardwareVersion}, SoftModules: {SoftModules}}}";
        }

        /// <summary>
        /// Reads a fixed layout and ignores the frame's Length byte. The read order is the stream
        /// order, so reordering these reads changes which value lands in which property.
        /// </summary>
        public override void Deserialize(BinaryReader reader)
        {
            Part = reader.ReadUInt16();
            SerialNumber = reader.ReadUInt32();
            ProductId = reader.ReadUInt32();
            ProductVersion = reader.ReadUInt32();
            FirmwareVersion = reader.ReadUInt32();
            HardwareVersion = reader.ReadUInt32();
            SoftModules = reader.ReadUInt32();
        }

        public override EventNameParams GetNameParams()
        {
            // Callers of GetNameParams must handle null, because this event has no name.
            return null;
        }
    }
}
