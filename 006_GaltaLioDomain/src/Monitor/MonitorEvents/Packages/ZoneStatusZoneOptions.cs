/*
 * Decodes a zone options byte. Only the five high bits, 0x08 through 0x80, are read, each as one
 * flag, and equality compares the whole byte.
 */
namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
    public class ZoneStatusZoneOptions
    {
        public byte Value { get; }

        public bool Disabled
        {
            // For example, 0x98 sets Disabled, Chime and AlarmAfterTimeForExit and leaves the
            // other two flags clear.
            get { return (Value & 0x08) != 0; }
        }

        public bool Chime
        {
            get { return (Value & 0x10) != 0; }
        }

        public bool InterlockingAfterTimeForExit
        {
            get { return (Value & 0x20) != 0; }
        }

        public bool IgnoreDuringArming
        {
            get { return (Value & 0x40) != 0; }
        }

        public bool AlarmAfterTimeForExit
        {
            get { return (Value & 0x80) != 0; }
        }

        public ZoneStatusZoneOptions(byte value)
        {
            Value = value;
        }

        public override string ToString()
        {
            return
                $"ZoneOptions: {{Disabled: {Disabled}, Chime: {Chime}, InterlockingAfterTime: {InterlockingAfterTimeForExit}, " +
                $"IgnoreDuringArming: {IgnoreDuringArming}, AlarmAfterTime: {AlarmAfterTimeForExit}}}";
        }

        /// <summary>
        /// Because the whole byte is compared, two values that differ only in the three low bits
        /// are unequal even though their flags read the same.
        /// </summary>
        public override bool Equals(object obj)
        {
            var b = obj as ZoneStatusZoneOptions;

            return b != null && b.Value == Value;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
