/*
 * Discovers connectable ports. RefreshAvaliablePorts replaces four lists and fills them in a fixed
 * order. First, WMI serial-port and PnP records go into _allSystemPorts. Next, Bluetooth discovery
 * splits devices into paired and available, and matches each paired device to a COM port from that
 * list. Last, the remaining records are classified as USB or RS232, skipping Bluetooth ports,
 * which needs the paired list to be filled already. The getters return whatever the last refresh
 * left, or null before the first refresh.
 */
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Desktop.Models;
using InTheHand.Net;
using InTheHand.Net.Bluetooth;
using InTheHand.Net.Sockets;
using NLog;
using System.Collections.Generic;
using System.Linq;
using System.Management;
using System.Threading;
using System;

namespace VALNOTEC.Config.Two.Desktop.Services
{
    public class SystemPortsService : ISystemPortsService
    {
        /// <summary>
        /// Holds the raw records from both WMI queries; the Bluetooth and USB/RS steps read this
        /// intermediate list.
        /// </summary>
        private ICollection<SystemPortModel> _allSystemPorts;
        /// <summary>
        /// Holds both USB and RS232 entries.
        /// </summary>
        private ICollection<SystemPort> _usbPorts;
        private ICollection<SystemPort> _avaliableBluetoothDevices;
        private ICollection<SystemPort> _pairedBluetoothDevices;

        public ICollection<SystemPort> GetUsbPorts()
        {
            return _usbPorts;
        } 

        public ICollection<SystemPort> GetPairedBluetoothDevices()
        {
            return _pairedBluetoothDevices;
        }

        public ICollection<SystemPort> GetAvailableBluetoothDevices()
        {
            return _avaliableBluetoothDevices;
        }

        /// <summary>
        /// A cancelled token makes the current step return early, leaving later lists partly filled
        /// or empty. The Bluetooth step never checks the token and blocks for ten seconds once
        /// discovery starts.
        /// </summary>
        public void RefreshAvaliablePorts(CancellationToken token)
        {
            _allSystemPorts = new List<SystemPortModel>();
            _usbPorts = new List<SystemPort>();
            _avaliableBluetoothDevices = new List<SystemPort>();
            _pairedBluetoothDevices = new List<SystemPort>();

            AddAllSystemPorts(token);
            AddBluetoothDevices(token);
            AddUsbAndRsPorts(token);
        }

        private void AddAllSystemPorts(CancellationToken token)
        {
            // Values are kept as untyped WMI objects and turned into text with ToString where they
            // are used.
            var manager = new ManagementObjectSearcher("root\\CIMV2", "SELECT * FROM WIN32_SerialPort");

            foreach (var entiity in manager.Get().Cast<ManagementObject>().Select(s => new SystemPortModel
                {
                    Name = s["Name"],
                    DeviceID = s["DeviceID"],
                    PNPDeviceID = s["PNPDeviceID"]
                }))
            {
                if (token.IsCancellationRequested)
                {
                    return;
                }

                _allSystemPorts.Add(entiity);
            }

            // The second query adds every PnP entity whose ClassGuid equals this class identifier.
            var managerAvailable = new ManagementObjectSearcher("root\\CIMV2",
               "SELECT * FROM Win32_PnPEntity WHERE ClassGuid=\"{4d36e978-e325-11ce-bfc1-08002be10318}\"");
            foreach (var entiity in managerAvailable.Get().Cast<ManagementObject>().Select(s => new SystemPortModel
            {
                Name = s["Name"],
                DeviceID = s["DeviceID"],
                PNPDeviceID = s["PNPDeviceID"]
            }))
            {
                if (token.IsCancellationRequested)
                {
                    return;
                }

                _allSystemPorts.Add(entiity);
            }

            _logger.Info("All RS devices: " + Environment.NewLine + string.Join(Environment.NewLine, _allSystemPorts.Select(p => p.ToString())) + ")");
        }

        public SystemPortsService()
        {
            _logger = LogManager.GetCurrentClassLogger();
        }

        private void AddBluetoothDevices(CancellationToken token)
        {
            try
            {
                var client = new BluetoothClient();
                // Starts discovery asynchronously, then blocks for a fixed ten seconds before
                // collecting the results with EndDiscoverDevices.
                var deviceAsyncResult = client.BeginDiscoverDevices(100, true, true, true, false, null, null);

                System.Threading.Thread.Sleep(TimeSpan.FromSeconds(10));

                var discoveredDevices = client.EndDiscoverDevices(deviceAsyncResult);

                for (var i = 0; i < discoveredDevices.Length; i++)
                {
                    var device = discoveredDevices[i];

                    // Authenticated devices count as paired and get a COM port name when one
                    // matches; all other devices go to the available list with no port name.
                    if (device.Authenticated)
                    {
                        // Compares the twelve characters after the last '&' in a record's
                        // PNPDeviceID with the device address text. A record with fewer than
                        // twelve characters after that '&' is skipped, and when nothing matches,
                        // Name stays null.
                        var devicePort = _allSystemPorts.FirstOrDefault(port =>
                        {
                            var str = port.PNPDeviceID.ToString();
                            var startIndex = str.LastIndexOf("&") + 1;
                            var length = 12;

                            if (startIndex + length > str.Length)
                            {
                                return false;
                            }

                            var id = str.Substring(startIndex, length);
                            return id != "000000000000" && id == device.DeviceAddress.ToString();
                        });

                        _pairedBluetoothDevices.Add(new SystemPort
                        {
                            PortType = PortType.Bluetooth,
                            Text = device.DeviceName,
                            Address = device.DeviceAddress.ToString(),
                            Name = devicePort?.DeviceID.ToString()
                        });
                    }
                    else
                    {
                        _avaliableBluetoothDevices.Add(new SystemPort
                        {
                            PortType = PortType.Bluetooth,
                            Text = device.DeviceName,
                            Address = device.DeviceAddress.ToString()
                        });
                    }
                }
            }
            catch (Exception e)
            {
                // Any Bluetooth failure is only logged, so both Bluetooth lists can stay empty
                // while USB and RS232 classification still runs.
                _logger.Error("BluetoothClient: " + e.Message);
            }

        }

        private void AddUsbAndRsPorts(CancellationToken token)
        {
            foreach (var port in _allSystemPorts)
            {
                if (token.IsCancellationRequested)
                {
                    return;
                }

                // A record counts as USB if its name contains "USB" or its PNP id contains
                // "FTDIBUS". Otherwise it counts as RS232 only if Functions.IsComPort accepts its
                // DeviceID and it is not a Bluetooth port.
                var isUsb = port.Name.ToString().Contains("USB") || port.PNPDeviceID.ToString().Contains("FTDIBUS");
                var isComPort = Functions.IsComPort(port.DeviceID.ToString());

                if (isUsb)
                {
                    var name = port.Name.ToString();

                    var usbStart = name.IndexOf("COM");
                    var usbEnd = name.IndexOf(")");

                    // Cuts the name down to its COM part: "USB Serial Port (COM5)" gives start 17
                    // and end 21, so the result is "COM5". If either marker is missing, the full
                    // name is kept.
                    if (usbStart >= 0 && usbEnd >= 0)
                    {
                        name = name.Substring(usbStart, usbEnd - usbStart);
                    }

                    var usb = new SystemPort
                    {
                        PortType = PortType.USB,
                        Name = name,
                        Text = name
                    };

                    _usbPorts.Add(usb);
                }
                else if (isComPort && !IsAddedBluetoothPort(port))
                {
                    var name = port.DeviceID.ToString();

                    var usb = new SystemPort
                    {
                        PortType = PortType.RS232,
                        Name = name,
                        Text = name
                    };

                    _usbPorts.Add(usb);
                }
            }
        }

        /// <summary>
        /// A port counts as Bluetooth when a paired device was mapped to its DeviceID, or when its
        /// PNP id contains "BTHENUM".
        /// </summary>
        private bool IsAddedBluetoothPort(SystemPortModel port)
        {
            return _pairedBluetoothDevices.Any(b => b.Name == port.DeviceID.ToString())
                   || port.PNPDeviceID.ToString().Contains("BTHENUM");
        }

        /// <summary>
        /// Parses the stored address text, sends a pairing request with a fixed PIN, and returns
        /// whether pairing succeeded.
        /// </summary>
        public bool PairDevice(SystemPort device)
        {
            BluetoothAddress address;
            BluetoothAddress.TryParse(device.Address, out address);

            return BluetoothSecurity.PairRequest(address, "1234");
        }

        /// <summary>
        /// Holds three WMI properties as untyped values; ToString formats them for the device log.
        /// </summary>
        private class SystemPortModel
        {
            public object Name { get; set; }

            public object DeviceID { get; set; }

            public object PNPDeviceID { get; set; }

            public override string ToString()
            {
                return string.Format("{0} - {1} - {2}", Name, DeviceID, PNPDeviceID);
            }
        }

        private readonly Logger _logger;
    }
}
