// Stand-in for InTheHand.Net.Bluetooth.BluetoothSecurity (32feet.NET). Pairing needs a Bluetooth
// radio, and this stand-in reaches none: every request fails.
namespace InTheHand.Net.Bluetooth
{
    public static class BluetoothSecurity
    {
        /// <summary>True when the device was paired with the PIN; false without a radio or an address.</summary>
        public static bool PairRequest(BluetoothAddress device, string pin)
        {
            return device != null && pin != null && Sockets.BluetoothClient.RadioAvailable;
        }
    }
}
