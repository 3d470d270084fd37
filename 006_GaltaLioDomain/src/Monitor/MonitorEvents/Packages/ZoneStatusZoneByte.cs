/*
 * Decodes one zone status byte into flags. The low two bits form a battery warning level from 0 to
 * 3, and bits 2 to 7 each map to one flag. IsGasDetector is set separately and is not part of
 * Value or ToString.
 */
namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
    public class ZoneStatusZoneByte
    {
        public byte Value { get; }

        public byte LowBatteryWarning
        {
            // For example, 0x2D gives LowBatteryWarning 1, with Tamper, Alarm and ServiceTime set
            // and the other flags clear.
            get { return (byte) (Value & 0x03); }
        }

        public bool Tamper
        {
            get { return ((Value & 0x04) >> 2) != 0; }
        }

        public bool Alarm
        {
            get { return ((Value & 0x08) >> 3) != 0; }
        }

        public bool Malfunction
        {
            get { return ((Value & 0x10) >> 4) != 0; }
        }

        public bool ServiceTime
        {
            get { return ((Value & 0x20) >> 5) != 0; }
        }

        public bool ReducedPower
        {
            get { return ((Value & 0x40) >> 6) != 0; }
        }

        public bool Reserved
        {
            get { return ((Value & 0x80) >> 7) != 0; }
        }

        public bool IsGasDetector { get; set; }

        public ZoneStatusZoneByte(byte value)
        {
            Value = value;
        }

        public override string ToString()
        {
            return
                $"ZoneByte: {{LowBattery: {LowBatteryWarning}, Tamper: {Tamper}, Alarm: {Alarm}, Malfunction: {Malfunction}, " +
                $"ServiceTime: {ServiceTime}, ReducedPower: {ReducedPower}, Reserved: {Reserved}}}";
        }

        /// <summary>
        /// Compares only the byte, ignoring IsGasDetector; null or any other type is unequal.
        /// </summary>
        public override bool Equals(object obj)
        {
            var b = obj as ZoneStatusZoneByte;

            return b != null && b.Value == Value;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
