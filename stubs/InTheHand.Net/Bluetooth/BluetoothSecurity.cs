// Stand-in for InTheHand.Net.Bluetooth.BluetoothSecurity (32feet.NET). Pairing needs a Bluetooth
// radio, and this stand-in reaches none: every request fails.
namespace InTheHand.Net.Bluetooth
{
    public static class BluetoothSecurity
    {
        public static bool PairRequest(BluetoothAddress device, string pin)
        {
            if (device == null || string.IsNullOrEmpty(pin))
                return false;
            return Sockets.BluetoothClient.RadioAvailable;
        }
    }
}
