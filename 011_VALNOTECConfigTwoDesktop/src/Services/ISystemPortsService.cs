/*
 * Contract for listing USB ports and paired or discoverable Bluetooth devices as SystemPort
 * values, refreshing the available ports under a cancellation token, and pairing a device with a
 * success flag.
 */
using VALNOTEC.Config.Two.Desktop.Models;
using System.Collections.Generic;
using System.Threading;

namespace VALNOTEC.Config.Two.Desktop.Services {
    public interface ISystemPortsService {
        ICollection<SystemPort> GetUsbPorts();
        ICollection<SystemPort> GetPairedBluetoothDevices();
        ICollection<SystemPort> GetAvailableBluetoothDevices();
        void RefreshAvaliablePorts( CancellationToken token );
        bool PairDevice( SystemPort device );
    }
}
