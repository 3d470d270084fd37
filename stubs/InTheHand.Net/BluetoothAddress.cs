// Stand-in for InTheHand.Net.BluetoothAddress (32feet.NET): a 48-bit device address, parsed from
// twelve hex digits with or without ':' or '-' between the bytes, written back as twelve hex digits.
using System.Globalization;

namespace InTheHand.Net
{
    public sealed class BluetoothAddress
    {
        private readonly ulong _value;

        private BluetoothAddress(ulong value)
        {
            _value = value;
        }

        public static bool TryParse(string s, out BluetoothAddress result)
        {
            result = null;
            if (s == null)
                return false;
            var digits = s.Trim().Replace(":", "").Replace("-", "");
            if (digits.Length != 12
                || !ulong.TryParse(digits, NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture, out var value))
                return false;
            result = new BluetoothAddress(value);
            return true;
        }

        public override string ToString() => _value.ToString("X12", CultureInfo.InvariantCulture);

        public override bool Equals(object obj) => obj is BluetoothAddress other && other._value == _value;

        public override int GetHashCode() => _value.GetHashCode();
    }
}
