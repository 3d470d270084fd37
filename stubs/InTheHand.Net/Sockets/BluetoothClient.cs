// Stand-in for InTheHand.Net.Sockets.BluetoothClient (32feet.NET): device discovery in the
// Begin/End pattern. This stand-in reaches no Bluetooth radio, so discovery finds no device.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace InTheHand.Net.Sockets
{
    public class BluetoothClient
    {
        /// <summary>No radio is reached by this stand-in.</summary>
        internal const bool RadioAvailable = false;

        public IAsyncResult BeginDiscoverDevices(int maxDevices, bool authenticated, bool remembered, bool unknown,
            bool discoverableOnly, AsyncCallback callback, object state)
        {
            var completion = new TaskCompletionSource<BluetoothDeviceInfo[]>(state);
            Task.Run(() =>
            {
                completion.SetResult(Discover(authenticated, remembered, unknown).Take(maxDevices).ToArray());
                callback?.Invoke(completion.Task);
            });
            return completion.Task;
        }

        public BluetoothDeviceInfo[] EndDiscoverDevices(IAsyncResult asyncResult)
        {
            return ((Task<BluetoothDeviceInfo[]>)asyncResult).GetAwaiter().GetResult();
        }

        private static IEnumerable<BluetoothDeviceInfo> Discover(bool authenticated, bool remembered, bool unknown)
        {
            // Paired, remembered and newly seen devices would all come from the radio's inquiry.
            if (!RadioAvailable)
                yield break;
        }
    }
}
