// Stand-in for InTheHand.Net.Sockets.BluetoothDeviceInfo (32feet.NET): one device found by discovery.
namespace InTheHand.Net.Sockets
{
    public class BluetoothDeviceInfo
    {
        public BluetoothDeviceInfo(BluetoothAddress deviceAddress, string deviceName, bool authenticated)
        {
            DeviceAddress = deviceAddress;
            DeviceName = deviceName;
            Authenticated = authenticated;
        }

        public BluetoothAddress DeviceAddress { get; }

        public string DeviceName { get; }

        /// <summary>True for a device that is paired with this computer.</summary>
        public bool Authenticated { get; }
    }
}
